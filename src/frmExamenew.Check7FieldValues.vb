' Checks the coded attribute fields of each drainage table listed in ListBoxSelect against fixed
' lists of allowed values, and writes the records that do not conform to a text report. The
' function opens the database at NewFileStr through OLE DB and builds a dated results folder
' beside it. For each table it picks a field-name list and a parallel allowed-values list by the
' table's base name, reads every row and tests each listed field with FieldValueAllowed. It works
' through form-level state (Conn, objCmd, objRd, TabNameStr, DateStr, ExameTimeStr,
' WrongFileNameStr) and VB file number 1, and returns False only when the database cannot be
' opened.
Imports System.Data.OleDb
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    '检查排水字段填写是否不规范
    Public Function ExamePipePSFieldTxt(ByVal NewFileStr As String) As Boolean
        Dim FileBaseName As String = ""
        Dim FilePathStr As String = ""
        Dim TabBaseName As String = ""
        ' Row count from a separate Count(*) query, used only as the denominator and total in each
        ' table's summary line.
        Dim RecNumMax As Long = 0
        Dim ErrInfoStr As String = ""
        ' Despite the name, this counts only the faulty records found in the current table, and it
        ' is reset for each table.
        Dim TotalRecNum As Long = 0 '记录总的记录数量
        ' FieldContent holds field names and FieldContent1 the allowed-values text at the same
        ' index. Both have slots 0 to 30, of which at most 0 to 12 are filled.
        Dim FieldContent(30), FieldContent1(30) As Object '保存字段对应的内容
        Dim FieldNum As Integer
        Dim indexPipe, IndexFieldsFind As Integer
        FieldNum = 0
        IndexFieldsFind = 0
        FileBaseName = ReturnFileName(NewFileStr) '检查的文件名
        FilePathStr = ReturnFilePathStr(NewFileStr)   '检查的文件的文件路径

        ' Full-width colons are used because this time string becomes part of the report file
        ' name, where an ASCII colon is not allowed on Windows.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString '记录检查的时间
        Conn = New OleDbConnection '连接检查的DATA库
        Try
            ' The Jet 4.0 provider is tried first. If Open throws, the ACE 12.0 provider is tried
            ' on the same connection object.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' Both providers failed. Nothing has been created on disk yet, so the function can
                ' simply return False.
                Conn.Close()
                Return False

            End Try
        End Try
        ' Builds FilePathStr\检查结果\FileBaseName\DateStr\ level by level. When a level already
        ' exists, MkDir throws and the next Catch retries from one level deeper. Any final failure
        ' is ignored, and the folder is then expected to exist.
        Try
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & FileBaseName & "\")
            MkDir(FilePathStr & "检查结果\" & FileBaseName & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePathStr & "检查结果\" & FileBaseName & "\")
                MkDir(FilePathStr & "检查结果\" & FileBaseName & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePathStr & "检查结果\" & FileBaseName & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try
        ' One report per run. The time in the name keeps several runs on the same day from
        ' overwriting each other.
        WrongFileNameStr = FilePathStr & "检查结果\" & FileBaseName & "\" & DateStr & "\【7.检查排水字段填写不规范的记录-" & ExameTimeStr & "】.TXT"
        ' Output mode creates or truncates the file. Every Print below writes to this same file
        ' number 1 until FileClose(1).
        FileOpen(1, WrongFileNameStr, OpenMode.Output)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水字段填写不规范的记录如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        '对每个表的属性字段的对应代码表进元素一一检查
        For indexPipe = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items.Item(indexPipe).ToString.ToUpper
            ' Drops the first three characters of the upper-cased table name. The remaining base
            ' name selects the field list below.
            TabBaseName = Mid(TabNameStr, 4)

            ' If the count query fails, the error is swallowed and RecNumMax keeps the value it
            ' held before.
            Try
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then RecNumMax = objRd.Item("RecNumMax")
                objRd.Close()
            Catch
            End Try
            ' The arrays are not cleared between tables. Only indices 0 to IndexFieldsFind are
            ' read, so leftover entries above that bound from an earlier table have no effect.
            Select Case TabBaseName
                ' Point-type tables share five common fields, 0 to 4. The nested Select then
                ' appends type-specific fields and sets the inclusive upper index.
                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE"
                    FieldContent(0) = "Type"
                    FieldContent1(0) = "HS (雨污合流)，YS（雨水），WS（污水）"
                    FieldContent(1) = "PointPosition"
                    FieldContent1(1) = "1,2,3,4,5"
                    FieldContent(2) = "DataSource"  '"数据来源：1、探坑调查、施工竣工；2、雨水口隐蔽工程；3、周边雨水管线隐蔽工程；4、其他"
                    FieldContent1(2) = "1,2,3,4"
                    FieldContent(3) = "Visibility"  '"可见性：1-明显,2-隐蔽"
                    FieldContent1(3) = "明显,隐蔽"
                    FieldContent(4) = "status" '"设施状态：0-在用,1-改用,2-废弃,3-计划,4-拆除"
                    FieldContent1(4) = "0,1,2,3,4"
                    Select Case TabBaseName
                        Case "MANHOLE" '检合井 
                            FieldContent(5) = "Model"
                            FieldContent1(5) = "普通闸阀,控制柜,控制箱"
                            FieldContent(6) = "WellShape" 'ehu_shape 井盖形状
                            FieldContent1(6) = "圆形,矩形"
                            FieldContent(7) = "WellMaterial"
                            FieldContent1(7) = "铸铁,钢砼,复合材料,砼"
                            FieldContent(8) = "Manhole_Type"
                            FieldContent1(8) = "1,2,3,4"
                            ' IndexFieldsFind is an inclusive bound, so MANHOLE checks 9 fields (0
                            ' to 8).
                            IndexFieldsFind = 8
                        Case "COMB" '进水口
                            FieldContent(5) = "Inlet_Type" '进口形式:1、偏沟式；2、侧沟式；3、联合式；4、统沟式；5、井沟式
                            FieldContent1(5) = "1,2,3,4,5"
                            FieldContent(6) = "WellShape" 'ehu_shape
                            FieldContent1(6) = "圆形,矩形"
                            FieldContent(7) = "WellMaterial"
                            FieldContent1(7) = "铸铁,钢筋混凝土,复合材料,砼"
                            FieldContent(8) = "Model"
                            FieldContent1(8) = "垃圾拦截装置,防臭装置,初期雨水截流装置"
                            FieldContent(9) = "Comb_Type"
                            FieldContent1(9) = "1,2,3,4"
                            IndexFieldsFind = 9
                        Case "OUTFALL" '排水口
                            FieldContent(5) = "OutfallShape"
                            FieldContent1(5) = "1-圆形,2-矩形,3-梯形,4-其他"
                            FieldContent(6) = "OutfallType" '排放形式：1、淹没式；2、非淹没式；3、自由式
                            FieldContent1(6) = "1,2,3"
                            FieldContent(7) = "Flap" '带单向阀,0-否,1-是
                            FieldContent1(7) = "0,1"
                            FieldContent(8) = "Flap_Materail" '单向阀材料  Flap_Materail text `1-铸铁,2-钢,3-不锈钢,4-塑料,5-复合材料,6-其他'
                            FieldContent1(8) = "1-铸铁,2-钢,3-不锈钢,4-塑料,5-复合材料,6-其他"
                            FieldContent(9) = "Outfall_Type"
                            FieldContent1(9) = "1,2,3,4"
                            IndexFieldsFind = 9
                        Case "GATE" '闸
                            FieldContent(5) = "Control_Type" '控制型式
                            FieldContent1(5) = "1,2,3,4"
                            FieldContent(6) = "Switch_Style" '开关方式
                            FieldContent1(6) = "1,2,3,4,5,6"
                            FieldContent(7) = "Pressure_Type" '承压等级
                            FieldContent1(7) = "1,2,3"
                            IndexFieldsFind = 7
                        Case "VALVE" '阀
                            FieldContent(5) = "Valve_Type" '阀类型（btd_type）
                            FieldContent1(5) = "1,2,3,4"
                            FieldContent(6) = "Model" '设施型式
                            FieldContent1(6) = "控制柜,控制箱"
                            FieldContent(7) = "Pressure_Type" '承压等级
                            FieldContent1(7) = "1,2,3"
                            IndexFieldsFind = 7
                        Case "POINT"
                            FieldContent(5) = "Point_Type"
                            FieldContent1(5) = "1,2,3,4"
                            IndexFieldsFind = 5
                        ' Of the seven point types, only WEIR reaches here, so it checks just the
                        ' five common fields.
                        Case Else
                            IndexFieldsFind = 4
                    End Select
                ' The detection table has its own six fields, 0 to 5, with no nested cases.
                Case "DETECT_ZY" '各类管线的调查检测信息表
                    FieldContent(0) = "Detect_Method" '检测方法
                    FieldContent1(0) = "1-CCTV,2-声纳、声呐,3-潜望镜,4-其他"
                    FieldContent(1) = "Detect_Dir"
                    FieldContent1(1) = "1-与流向一致,2-与流向不一致"
                    FieldContent(2) = "Func_Defect"
                    FieldContent1(2) = "0-无缺陷,1-沉积,2-结垢,3-障碍物,4-(残墙、坝根、残墙/坝根、残墙、坝根),5-树根,6-浮渣,7-封堵,8-其他"
                    FieldContent(3) = "Func_Class"
                    FieldContent1(3) = "0,1,2,3,4"
                    FieldContent(4) = "Struct_Defect"
                    FieldContent1(4) = "0-无缺陷,1-破裂,2-变形,3-腐蚀,4-错口,5-起伏,6-脱节,7-接口材料脱落,8-支管暗接,9-异物穿入,10-渗漏,11-其他"
                    FieldContent(5) = "Struct_Class"
                    FieldContent1(5) = "0,1,2,3,4"
                    IndexFieldsFind = 5
                ' Line-type tables share seven common fields, 0 to 6, before PIPE and CONDUIT add
                ' their own.
                Case "PIPE", "CONDUIT", "RIVER"
                    FieldContent(0) = "Grade" '管道等级
                    FieldContent1(0) = "1,2,3"
                    FieldContent(1) = "Type"
                    FieldContent1(1) = "HS1,HS2,YS,WS,合流制,截流式合流制,雨水,污水"
                    FieldContent(2) = "FlowDir"
                    FieldContent1(2) = "＋/+,-"
                    FieldContent(3) = "Interface"
                    FieldContent1(3) = "1、柔性接口；2、刚性接口；3、其它"
                    FieldContent(4) = "DataSource"  '"数据来源：1、探坑调查、施工竣工；2、雨水口隐蔽工程；3、周边雨水管线隐蔽工程；4、其他"
                    FieldContent1(4) = "1,2,3,4"
                    FieldContent(5) = "Plan" '管道入户:1、不入户;2、入户
                    FieldContent1(5) = "0,1"
                    FieldContent(6) = "Status" '管道状态：0-在用，1-改用，2-废弃，3-规划设计，4-已拆除；
                    FieldContent1(6) = "0,1,2,3,4"
                    Select Case TabBaseName
                        Case "PIPE" '管道
                            FieldContent(7) = "Pressure_Type" '承压等级；1-IV；2-III；3-II；
                            FieldContent1(7) = "1,2,3"
                            FieldContent(8) = "Invert_Silphon" '重力流/压力流:1、否;2、是 Invert_Silphon 
                            FieldContent1(8) = "0,1"
                            FieldContent(9) = "Material"  '管道材料：1-混凝土管；2-钢筋混凝土管；3-陶土管；4-PE（聚乙烯）管；5-HDPE（高密度聚乙烯）管；6-UPVC管；7-铸铁管；8-玻璃钢夹砂管；9-钢管；10-石棉水泥管；11-其他
                            FieldContent1(9) = "1-混凝土管；2-钢筋混凝土管；3-陶土管；4-PE（聚乙烯）管；5-HDPE（高密度聚乙烯）管；6-UPVC管；7-铸铁管；8-玻璃钢夹砂管；9-钢管；10-石棉水泥管；11-其他"
                            FieldContent(10) = "ShapeType" '管道断面形状类型；1-圆形；2-其他；
                            FieldContent1(10) = "1-圆形；2-其他"
                            FieldContent(11) = "EmBed" '埋设方式：明装，开槽埋管，顶管，盾构，拖拉管，其他
                            FieldContent1(11) = "开槽埋管，顶管，盾构，拖拉管，其他"
                            FieldContent(12) = "Pipe_Type" '管段类型:1-压力管段,2-重力管段,3-倒虹吸管段,4-泵站出口压力管段
                            FieldContent1(12) = "1,2,3,4"
                            IndexFieldsFind = 12
                        Case "CONDUIT" '渠道
                            FieldContent(7) = "Conduit_Style1"
                            FieldContent1(7) = "1-明渠；2-暗渠；3-盖板渠"
                            FieldContent(8) = "Conduit_Style2"
                            FieldContent1(8) = "1-植草沟；2-渗渠；3-其他"
                            FieldContent(9) = "Material"
                            FieldContent1(9) = "1-土渠；2-砖砌渠；3-石砌渠；4-混凝土块砌渠；5-钢筋混凝土块砌渠；6-混凝土渠；7-钢筋混凝土渠；8-其他"
                            FieldContent(10) = "ShapeType"
                            FieldContent1(10) = "1-矩形；2-梯形；3-其他"
                            FieldContent(11) = "Conduit_Type" '渠段类型：1-矩形沟渠段，2-梯形沟渠段，3-人工河道段，4-自然河道段；
                            FieldContent1(11) = "1,2,3,4"
                            IndexFieldsFind = 11
                        Case Else
                            ' RIVER checks only the seven common line fields 0 to 6.
                            IndexFieldsFind = 6
                    End Select

            End Select
            Try
                ' Reads whole rows because the checked field names vary per table. A listed field
                ' missing from the table makes objRd.Item throw, which jumps to the Catch below.
                objCmd = New OleDbCommand("Select *  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                TotalRecNum = 0
                Do While objRd.Read
                    ' Lets the form repaint the status label and stay responsive during long
                    ' tables. The number shown is the count of faulty records so far, not the rows
                    ' read.
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查表【" & TabNameStr & "】字段内容不规范的记录，请稍候...<" & TotalRecNum.ToString & ">"
                    ' Lno labels each report line of a line table, Exp_No that of a point table.
                    PDH = objRd.Item(IIf(TabBaseName = "PIPE" Or TabBaseName = "CONDUIT" Or TabBaseName = "RIVER", "Lno", "Exp_No"))
                    ' Cleared per row so that each record's report line lists only its own failing
                    ' fields.
                    ErrInfoStr = ""
                    For FieldNum = 0 To IndexFieldsFind
                        ' The value must be a whole entry of the allowed-values text, or its code
                        ' or label. Against "1,2,3,4", the value "2" passes, "5" and "1,2" fail.
                        If Not FieldValueAllowed(FieldContent1(FieldNum).ToString, objRd.Item(FieldContent(FieldNum)).ToString) Then
                            ' Failing fields are joined as Name:value pairs separated by tabs. For
                            ' example, a MANHOLE row with status 5 and Manhole_Type 7 yields
                            ' "status:5", a tab, then "Manhole_Type:7".
                            ErrInfoStr = ErrInfoStr & IIf(ErrInfoStr = "", "", vbTab) & FieldContent(FieldNum) & ":" & objRd.Item(FieldContent(FieldNum)).ToString
                        End If
                    Next
                    If ErrInfoStr <> "" Then
                        TotalRecNum = TotalRecNum + 1
                        ' The table heading is written lazily with the first faulty record. Tables
                        ' with no faults get their heading in the summary branch instead.
                        If TotalRecNum = 1 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水字段填写不规范的记录如下：" & vbCrLf)
                        End If
                        ' Each report line holds the running fault number, the row identifier PDH,
                        ' a fixed error label and the field list.
                        Print(1, Format(TotalRecNum, "") & vbTab & PDH & vbTab & "字段内容错误" & vbTab & ErrInfoStr & vbCrLf)

                    End If
                Loop
                objRd.Close()
                Print(1, vbCrLf)
                ' For a clean table, the heading is written here so that every table still appears
                ' in the report.
                If TotalRecNum <= 0 Then

                    Print(1, "----------------------------------------------------------------------" & vbCrLf)
                    Print(1, "【" & TabNameStr & "】排水字段填写不规范的记录如下：" & vbCrLf & vbCrLf)
                    Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现排水字段填写不规范的记录！" & vbCrLf)
                Else
                    ' The share is faulty rows over the Count(*) total. For example, 3 faulty of
                    ' 120 gives 100*3/120 = 2.5, printed as "2.50".
                    Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & TotalRecNum.ToString & "条记录字段填写不规范，占" & Format((100 * TotalRecNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' Any error while reading the table lands here and is noted under its heading.
                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                Print(1, "【" & TabNameStr & "】排水字段填写不规范的记录如下：" & vbCrLf & vbCrLf)
                ' The heading is printed first so that the error text lands under the table it
                ' belongs to. The loop then goes on with the next table.
                Call PrintExameError(TabNameStr, objRd)
            End Try
            ' Blank lines separate each table's section from the next.
            Print(1, vbCrLf & vbCrLf)
        Next
        ' Closes the report and the connection. True is returned even when individual tables fell
        ' into the error branch.
        FileClose(1)
        Conn.Close()
        Return True
    End Function

End Class
