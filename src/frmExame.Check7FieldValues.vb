' Checks coded and text fields in selected drainage tables of an Access database against fixed
' lists of allowed values, and writes a dated text report of the rows that fail. The database is
' opened once into the shared Conn, and the report is opened as file number 1. Each table chosen
' in ListBoxSelect is then handled in turn: its row count is read, its name picks the
' field/allowed-value pairs to check, and every row is tested through FieldValueAllowed. A
' per-table block is written before the next table starts. The file and the connection are closed
' only after all tables are done.
Imports System.Data.OleDb


Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

#Region "7.检查表【PIPE】中排水字段填写不规范的记录是否存在！"

    '检查表【PIPE】中排水字段填写不规范的记录是否存在！'
    Public Function ExamePipePSFieldTxt(ByVal NewFileStr As String) As Boolean
        Dim FileNameStr As String = ""
        Dim FilePathStr As String = ""
        Dim RecNumMax As Long = 0
        Dim ErrInfo As String = ""
        Dim WrongNum As Long = 0
        Dim TabField As String = ""
        Dim TabFieldNum As Integer = 0
        ' Both arrays have 31 slots and are reused for every table. Only indexes 0 to TabFieldNum
        ' are read, so entries left over from a table with more fields are never checked.
        Dim FieldName() As Object = New Object(30) {}
        Dim FieldValue() As Object = New Object(30) {}
        Dim i As Integer = 0, j As Integer = 0


        ' The report folder tree is built under the database's own folder and named after the
        ' database file.
        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)

        '新建目标MDB类'
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        Conn = New OleDbConnection()
        '连接到要打开的MDB数据库文件'
        Try
            ' Jet 4.0 is tried first. If it fails, ACE 12.0 is tried, which can also open the
            ' newer Access formats. If both fail, the function returns False before any folder or
            ' report is created.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                Return False
            End Try
        End Try

        '生成结果文件夹'
        Try
            ' MkDir throws when a folder already exists, so each fallback starts one level deeper.
            ' On a second run on the same day, all three levels throw and the error is swallowed.
            ' On a new day, only the date folder is created.
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & FileNameStr & "\")
            MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePathStr & "检查结果\" & FileNameStr & "\")
                MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
                Catch

                End Try
            End Try
        End Try

        '新建结果TXT文件'
        WrongFileNameStr = FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\" & "【7.检查排水字段填写不规范的记录-" & ExameTimeStr & "】.TXT"
        ' Output mode creates or truncates the file. Every Print below writes to this file number
        ' 1. ExameTimeStr puts the time in the name, using full-width colons because Windows file
        ' names cannot contain ':'. Each run therefore writes a new report.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now().ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水字段填写不规范的记录如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)

        '开始检查'
        For i = 0 To ListBoxSelect.Items.Count - 1
            ' Upper-casing lets the Select Case below match its upper-case table keywords.
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper

            ' Mid is 1-based, so this drops the first three characters. For example, "ABCPIPE"
            ' becomes "PIPE".
            TabField = Mid(TabNameStr, 4)

            '查询所有记录数'
            Try
                ' This count is used only in the summary line and as the denominator of the
                ' percentage.
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader()
                If objRd.Read() Then RecNumMax = objRd.Item("RecNumMax")
                objRd.Close()
            Catch
            End Try
            ' Every point table shares indexes 0 to 4. Table-specific fields follow from index 5,
            ' and TabFieldNum holds the last index to check, inclusive.
            Select Case TabField
                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE"
                    FieldName(0) = "Type"
                    FieldValue(0) = "HS (雨污合流)，YS（雨水），WS（污水）"
                    FieldName(1) = "PointPosition"
                    FieldValue(1) = "1,2,3,4,5"
                    FieldName(2) = "DataSource"
                    FieldValue(2) = "1,2,3,4"
                    FieldName(3) = "Visibility"
                    FieldValue(3) = "明显,隐蔽"
                    FieldName(4) = "status"
                    FieldValue(4) = "0,1,2,3,4"

                    ' Only WEIR reaches Case Else here, so it is checked on the five shared point
                    ' fields alone.
                    Select Case TabField
                        Case "MANHOLE"
                            FieldName(5) = "Model"
                            FieldValue(5) = "普通闸阀,控制柜,控制箱"
                            FieldName(6) = "WellShape"
                            FieldValue(6) = "圆形,矩形"
                            FieldName(7) = "WellMaterial"
                            FieldValue(7) = "铸铁,钢砼,复合材料,砼"
                            FieldName(8) = "Manhole_Type"
                            FieldValue(8) = "1,2,3,4"
                            TabFieldNum = 8
                        Case "COMB"
                            FieldName(5) = "Inlet_Type"
                            FieldValue(5) = "1,2,3,4,5"
                            FieldName(6) = "WellShape"
                            FieldValue(6) = "圆形,矩形"
                            FieldName(7) = "WellMaterial"
                            FieldValue(7) = "铸铁,钢筋混凝土,复合材料,砼"
                            FieldName(8) = "Model"
                            FieldValue(8) = "垃圾拦截装置,防臭装置,初期雨水截流装置"
                            FieldName(9) = "Comb_Type"
                            FieldValue(9) = "1,2,3,4"
                            TabFieldNum = 9
                        Case "OUTFALL"
                            FieldName(5) = "OutfallShape"
                            FieldValue(5) = "1-圆形,2-矩形,3-梯形,4-其他"
                            FieldName(6) = "OutfallType"
                            FieldValue(6) = "1,2,3"
                            FieldName(7) = "Flap"
                            FieldValue(7) = "0,1"
                            FieldName(8) = "Flap_Materail"
                            FieldValue(8) = "1-铸铁,2-钢,3-不锈钢,4-塑料,5-复合材料,6-其他"
                            FieldName(9) = "Outfall_Type"
                            FieldValue(9) = "1,2,3,4"
                            TabFieldNum = 9
                        Case "GATE"
                            FieldName(5) = "Control_Type"
                            FieldValue(5) = "1,2,3,4"
                            FieldName(6) = "Switch_Style"
                            FieldValue(6) = "1,2,3,4,5,6"
                            FieldName(7) = "Pressure_Type"
                            FieldValue(7) = "1,2,3"
                            TabFieldNum = 7
                        Case "VALVE"
                            FieldName(5) = "Valve_Type"
                            FieldValue(5) = "1,2,3,4"
                            FieldName(6) = "Model"
                            FieldValue(6) = "控制柜,控制箱"
                            FieldName(7) = "Pressure_Type"
                            FieldValue(7) = "1,2,3"
                            TabFieldNum = 7
                        Case "POINT"
                            FieldName(5) = "Point_Type"
                            FieldValue(5) = "1,2,3,4"
                            TabFieldNum = 5
                        Case Else
                            TabFieldNum = 4
                    End Select
                ' DETECT_ZY shares no fields with the point or line tables and has its own six
                ' fields.
                Case "DETECT_ZY"
                    FieldName(0) = "Detect_Method"
                    FieldValue(0) = "1-CCTV,2-声纳、声呐,3-潜望镜,4-其他"
                    FieldName(1) = "Detect_Dir"
                    FieldValue(1) = "1-与流向一致,2-与流向不一致"
                    FieldName(2) = "Func_Defect"
                    FieldValue(2) = "0-无缺陷,1-沉积,2-结垢,3-障碍物,4-(残墙、坝根、残墙/坝根、残墙、坝根),5-树根,6-浮渣,7-封堵,8-其他"
                    FieldName(3) = "Func_Class"
                    FieldValue(3) = "0,1,2,3,4"
                    FieldName(4) = "Struct_Defect"
                    FieldValue(4) = "0-无缺陷,1-破裂,2-变形,3-腐蚀,4-错口,5-起伏,6-脱节,7-接口材料脱落,8-支管暗接,9-异物穿入,10-渗漏,11-其他"
                    FieldName(5) = "Struct_Class"
                    FieldValue(5) = "0,1,2,3,4"
                    TabFieldNum = 5
                ' RIVER is checked on the seven shared line fields at indexes 0 to 6.
                Case "PIPE", "CONDUIT", "RIVER"
                    FieldName(0) = "Grade"
                    FieldValue(0) = "1,2,3"
                    FieldName(1) = "Type"
                    FieldValue(1) = "HS1,HS2,YS,WS,合流制,截流式合流制,雨水,污水"
                    FieldName(2) = "FlowDir"
                    FieldValue(2) = "＋/+,-"
                    FieldName(3) = "Interface"
                    FieldValue(3) = "1、柔性接口；2、刚性接口；3、其它"
                    FieldName(4) = "DataSource"
                    FieldValue(4) = "1,2,3,4"
                    FieldName(5) = "Plan"
                    FieldValue(5) = "0,1"
                    FieldName(6) = "Status"
                    FieldValue(6) = "0,1,2,3,4"
                    ' PIPE and CONDUIT add their own fields after the shared line fields, from
                    ' index 7 on.
                    Select Case TabField
                        Case "PIPE"
                            FieldName(7) = "Pressure_Type"
                            FieldValue(7) = "1,2,3"
                            FieldName(8) = "Invert_Silphon"
                            FieldValue(8) = "0,1"

                            FieldName(9) = "Material"
                            FieldValue(9) = "1-混凝土管；2-钢筋混凝土管；3-陶土管；4-PE（聚乙烯）管；5-HDPE（高密度聚乙烯）管；6-UPVC管；7-铸铁管；8-玻璃钢夹砂管；9-钢管；10-石棉水泥管；11-其他"

                            FieldName(10) = "ShapeType"
                            FieldValue(10) = "1-圆形；2-其他"
                            FieldName(11) = "EmBed"
                            FieldValue(11) = "开槽埋管，顶管，盾构，拖拉管，其他"
                            FieldName(12) = "Pipe_Type"
                            FieldValue(12) = "1,2,3,4"
                            TabFieldNum = 12
                        Case "CONDUIT"
                            FieldName(7) = "Conduit_Style1"
                            FieldValue(7) = "1-明渠；2-暗渠；3-盖板渠"
                            FieldName(8) = "Conduit_Style2"
                            FieldValue(8) = "1-植草沟；2-渗渠；3-其他"
                            FieldName(9) = "Material"
                            FieldValue(9) = "1-土渠；2-砖砌渠；3-石砌渠；4-混凝土块砌渠；5-钢筋混凝土块砌渠；6-混凝土渠；7-钢筋混凝土渠；8-其他"
                            FieldName(10) = "ShapeType"
                            FieldValue(10) = "1-矩形；2-梯形；3-其他"
                            FieldName(11) = "Conduit_Type"
                            FieldValue(11) = "1,2,3,4"
                            TabFieldNum = 11
                        Case Else
                            TabFieldNum = 6
                    End Select
            End Select

            Try
                ' All columns are read. If a listed field is missing from the table, objRd.Item
                ' throws, and the whole table falls to the Catch branch.
                objCmd = New OleDbCommand("Select *  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader()
                ' The count starts again for each table, so numbering and the header logic below
                ' are per table.
                WrongNum = 0
                Do While (objRd.Read())
                    ' DoEvents lets the status label repaint and keeps the form responsive during
                    ' long tables.
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查表【" & TabNameStr & "】字段内容不规范的记录，请稍候...<" & WrongNum.ToString & ">"
                    ' Line tables are keyed by Lno, point tables by Exp_No. Without that column the
                    ' read fails and the Catch branch below runs.
                    PDH = objRd.Item(IIf(TabField = "PIPE" Or TabField = "CONDUIT" Or TabField = "RIVER", "Lno", "Exp_No"))
                    ErrInfo = ""

                    ' The loop bound is inclusive. For example, PIPE has TabFieldNum = 12 and so
                    ' checks 13 fields.
                    For j = 0 To TabFieldNum
                        ' A value passes when it is a whole entry of the allowed-value string,
                        ' and an empty or DBNull value always passes. Where labels are listed
                        ' with codes, the code, the label or both pass. For OutfallShape, "2",
                        ' "矩形" and "2-矩形" all pass.
                        If Not FieldValueAllowed(FieldValue(j).ToString, objRd.Item(FieldName(j)).ToString) Then
                            ' Failures collect as tab-separated "field:value" pairs. For example,
                            ' a row failing Grade and Plan gives "Grade:5<Tab>Plan:9".
                            ErrInfo = ErrInfo & IIf(ErrInfo = "", "", vbTab) & FieldName(j) & ":" & objRd.Item(FieldName(j)).ToString
                        End If
                    Next

                    If Not ErrInfo = "" Then
                        WrongNum += 1
                        '打印表名标题'
                        If WrongNum = 1 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】" & "排水字段填写不规范的记录如下：" & vbCrLf)
                        End If
                        '输出错误信息'
                        Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "字段内容错误" & vbTab & ErrInfo & vbCrLf)
                    End If
                Loop
                objRd.Close()
                Print(1, vbCrLf)
                '如果没有错误记录，产生一条表示没有错误的记录'
                If WrongNum <= 0 Then
                    Print(1, "----------------------------------------------------------------------" & vbCrLf)
                    Print(1, "【" & TabNameStr & "】" & "排水字段填写不规范的记录如下：" & vbCrLf & vbCrLf)
                    Print(1, "检查" & RecNumMax.ToString() & "条记录，没有发现排水字段填写不规范的记录！" & vbCrLf)
                Else
                    ' The percentage is computed from the earlier count. For example, 3 bad rows
                    ' out of 120 gives 100*3/120 = 2.5, which prints as "2.50%".
                    Print(1, "检查" & RecNumMax.ToString() & "条记录，一共发现" & WrongNum.ToString() & "条记录字段填写不规范，占" & Format(100 * WrongNum / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' Lines already written for this table before the exception stay in the report.
                ' The header and the error detail follow them.
                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                Print(1, "【" & TabNameStr & "】" & "排水字段填写不规范的记录如下：" & vbCrLf & vbCrLf)
                ' The error detail is written by PrintExameError, which is given the table name
                ' and the current reader.
                Call PrintExameError(TabNameStr, objRd)
            End Try
            ' Blank lines separate one table's block from the next.
            Print(1, vbCrLf & vbCrLf)
        Next

        ' The report is closed before the connection. The function returns True even when some
        ' tables ended in the Catch branch.
        FileClose(1)
        Conn.Close()

        Return True
    End Function
#End Region

End Class
