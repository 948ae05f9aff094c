' Checks each table chosen in ListBoxSelect for records whose SewageSystem_ID is neither a known
' sewage-zone name nor a known zone code, and writes the findings to a text report. The method
' loads the name and code lists from a standards database in CurrentPathStr, falling back to
' built-in lists, then opens the checked database and creates a dated results folder beside it. It
' relies on form-level state it shares with other code: ConnCS, Conn, objCmd, objRd, TabNameStr,
' PDH, WrongFileNameStr and file number 1. File number 1 stays open from FileOpen until FileClose
' at the end.
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <param name="NewFileStr">检查文件,包括路径和名称</param>
    Public Function ExamePipePSWSFQ(ByVal NewFileStr As String) As Boolean

        Dim ExameFileDir As String = ""
        Dim ExameFileName As String = ""
        Dim RecNumMax As Long = 0
        Dim TableName As String = ""
        Dim SewageSystemIDStr As String = ""
        Dim SewageSystemStr As String = ""
        ExameFileName = ReturnFileName(NewFileStr) '提取文件名称函数，不含后缀名
        ExameFileDir = ReturnFilePathStr(NewFileStr)

        Dim i As Integer
        ' Full-width colons are used because ExameTimeStr becomes part of the report file name,
        ' and Windows forbids ":" in file names.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        '获取标准,这里是污水分区名称及编码
        If Dir(CurrentPathStr & "排水设施数据标准.mdb") <> "" Then
            ConnCS = New OleDb.OleDbConnection
            Try
                ' Jet is tried first and ACE only if Jet fails. If both fail, the error is
                ' swallowed, the query below fails into its empty Catch, and both lists stay
                ' empty.
                ConnCS.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                ConnCS.Open()
            Catch
                Try
                    ConnCS.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                    ConnCS.Open()
                Catch
                End Try
            End Try
            Try
                objCmd = New System.Data.OleDb.OleDbCommand("Select * From 污水分区名称及编码", ConnCS)
                objRd = objCmd.ExecuteReader
                While objRd.Read
                    Application.DoEvents()
                    Me.ToolStripStatusLabel2.Text = "正在初始化污水分区名称及编码检查参数，请稍候..."
                    ' Every value gets a trailing comma, so the lists look like "A,B,". The
                    ' leading comma added at the parameters then encloses each entry in commas.
                    SewageSystemIDStr = SewageSystemIDStr & objRd("污水分区名称") & ","
                    SewageSystemStr = SewageSystemStr & objRd("污水分区编码") & ","
                End While
                objRd.Close()
            Catch
            End Try
            ConnCS.Close()
        End If

        '检查不是所有的市政排水设施都有默认值，以防万一，给默认值
        If SewageSystemIDStr = "" Then
            SewageSystemIDStr = SewageSystemIDStr & "燕川污水分区,沙井污水分区,光明污水分区,公明污水分区,福永污水分区,固戍污水分区,西丽污水分区,南山污水分区,"
            SewageSystemIDStr = SewageSystemIDStr & "福田污水分区,蛇口污水分区,观澜污水分区,龙华污水分区,坂雪岗污水分区,平湖污水分区,鹅公岭污水分区,埔地吓污水分区,"
            SewageSystemIDStr = SewageSystemIDStr & "布吉污水分区,滨河污水分区,罗芳污水分区,横岭污水分区,宝龙污水分区,横岗污水分区,龙田污水分区,沙田污水分区,沙湖污水分区,"
            SewageSystemIDStr = SewageSystemIDStr & "上洋污水分区,盐田污水分区,小梅沙污水分区,葵涌污水分区,坝光污水分区,水头污水分区,西冲污水分区,"
        End If
        If SewageSystemStr = "" Then
            SewageSystemStr = SewageSystemStr & "A0100000001,A0100000002,A0100000003,A0100000004,A0100000005,A0100000006,A0100000007,A0100000008,"
            SewageSystemStr = SewageSystemStr & "A0100000009,A0100000010,A0100000011,A0100000012,A0100000013,A0100000014,A0100000015,A0100000016,"
            SewageSystemStr = SewageSystemStr & "A0100000017,A0100000018,A0100000019,A0100000020,A0100000021,A0100000022,A0100000023,A0100000024,"
            SewageSystemStr = SewageSystemStr & "A0100000025,A0100000026,A0100000027,A0100000028,A0100000029,A0100000030,A0100000031,A0100000032,"
        End If

        Conn = New OleDb.OleDbConnection
        Try
            ' If neither provider can open the checked file, the method returns False before any
            ' folder or report is created.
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

        '创建存放文件夹
        Try
            ' MkDir throws when a folder already exists, so each Catch level retries from the next
            ' deeper folder. For example, if 检查结果 exists, the first call throws and the second
            ' level creates the file-name and date folders.
            MkDir(ExameFileDir & "检查结果\")
            MkDir(ExameFileDir & "检查结果\" & ExameFileName & "\")
            MkDir(ExameFileDir & "检查结果\" & ExameFileName & "\" & DateStr & "\")
        Catch
            Try
                MkDir(ExameFileDir & "检查结果\" & ExameFileName & "\")
                MkDir(ExameFileDir & "检查结果\" & ExameFileName & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(ExameFileDir & "检查结果\" & ExameFileName & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try

        Dim FacTypeStr As String = "" '设施类型
        WrongFileNameStr = ExameFileDir & "检查结果\" & ExameFileName & "\" & DateStr & "\【10.检查污水分区名称及编码-" & ExameTimeStr & "】.TXT"
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "污水分区名称及编码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        For i = 0 To ListBoxSelect.Items.Count - 1
            ' An entry such as "WS_MANHOLE" gives TableName "MANHOLE" (Mid from position 4) and
            ' FacTypeStr "WS". The third character is skipped.
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper
            TableName = Mid(TabNameStr, 4)
            FacTypeStr = Mid(TabNameStr, 1, 2)
            '检查有没有污水分区名称及编码出现了错误
            ' Reset so a failed count does not carry the previous table's total.
            RecNumMax = 0
            Try
                ' This count is the denominator of the percentage and is printed even when no
                ' record is wrong.
                objCmd = New System.Data.OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumMax = objRd("RecNumMax")
                End If
                objRd.Close()
            Catch
            End Try
            ' Only tables with the WS, HS or PS prefix are checked. Other tables get a count but
            ' no section in the report.
            If FacTypeStr = "WS" Or FacTypeStr = "HS" Or FacTypeStr = "PS" Then
                Try
                    ' A record counts as wrong when SewageSystem_ID is empty or Null, or is a whole
                    ' entry of neither comma-joined list, which are passed as parameters.
                    objCmd = New System.Data.OleDb.OleDbCommand("Select *  From " & TabNameStr & " Where (Instr(1,?,','+SewageSystem_ID+',')=0 And Instr(1,?,','+SewageSystem_ID+',')=0) Or SewageSystem_ID Is Null", Conn)
                    ' OleDb binds "?" placeholders by position, not by name, so these two calls
                    ' must stay in this order. For example, an ID of "A0100000003" becomes
                    ' ",A0100000003," and is found, while a partial "A01" becomes ",A01," and is
                    ' not found.
                    objCmd.Parameters.AddWithValue("@Names", "," & SewageSystemIDStr)
                    objCmd.Parameters.AddWithValue("@Codes", "," & SewageSystemStr)
                    objRd = objCmd.ExecuteReader
                    Dim RecNum As Long = 0
                    While objRd.Read
                        Application.DoEvents()
                        RecNum = RecNum + 1
                        ToolStripStatusLabel2.Text = "正在提取点【" & TabNameStr & "】污水分区名称及编码错误的记录，请稍候...<" & RecNum.ToString & ">"
                        ' Point tables are identified by Exp_No and line tables by Lno. Any other
                        ' table name leaves PDH at its previous value.
                        Select Case TableName
                            Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                                PDH = objRd("Exp_No")
                            Case "PIPE", "CONDUIT", "RIVER"
                                PDH = objRd("Lno")
                        End Select
                        ' The heading is printed before the first wrong record only. Tables with
                        ' no wrong records get their heading in the RecNum <= 0 branch below.
                        If RecNum = 1 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf)
                        End If
                        Print(1, Format(RecNum, "") & vbTab & PDH & vbTab & "污水分区名称及编码错误:" & vbTab & objRd("SewageSystem_ID") & vbCrLf)
                    End While
                    objRd.Close()
                    Print(1, vbCrLf)
                    If RecNum <= 0 Then
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf & vbCrLf)
                        Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现污水分区名称及编码错误的记录！" & vbCrLf)
                    Else
                        ' For example, 3 wrong records out of 200 prints 1.50%.
                        Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & RecNum.ToString & "条记录污水分区名称及编码错误，占" & Format(100 * RecNum / RecNumMax, "#0.00") & "%。" & vbCrLf)
                    End If
                Catch
                    ' A failed query, such as one on a missing column, is noted under the
                    ' table's heading.
                    Print(1, "----------------------------------------------------------------------" & vbCrLf)
                    Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf & vbCrLf)
                    Call PrintExameError(TabNameStr, objRd)
                End Try
                Print(1, vbCrLf & vbCrLf)
            End If
        Next
        ' The method returns True even when queries on individual tables failed, because those
        ' failures are only recorded in the report.
        FileClose(1)
        Conn.Close()
        Return True
    End Function

End Class
