' Checks selected WS, HS and PS tables in an Access database for records whose SewageSystem_ID is
' not a known sewage-zone name or code, and writes the findings to a text report. The allowed
' names and codes are first read from a standards database beside the program; if either list
' comes back empty, a built-in list is used. Each table is then queried with both lists as
' parameters, and every hit is printed with its Exp_No or Lno. Connections, readers, file number 1
' and fields such as TabNameStr and PDH are form-level state shared with other checks.
Imports System.Data.OleDb
Imports System.Windows.Forms
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''检查污水分区名称及编码
    Public Function ExamePipePSWSFQ(ByVal NewFileStr As String) As Boolean
        Dim FileStr As String = "", PathStr As String = ""
        Dim RecordNum As Long = 0, XZQHStr As String = ""
        Dim SewageSystemIDBMStr As String = "", TabFlagStr As String = ""
        Dim TabLXStr As String = ""
        ''错误记录数
        Dim WrongNum As Long = 0
        ' The file name and its folder decide where the report folder is created.
        FileStr = ReturnFileName(NewFileStr)
        PathStr = ReturnFilePathStr(NewFileStr)
        ''检查时间
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        ''打开排水设施数据标准.mdb
        If (Dir(CurrentPathStr & "排水设施数据标准.mdb", vbNormal) <> "") = True Then
            ConnCS = New OleDb.OleDbConnection
            Try
                ' The Jet provider is tried first and ACE second; if both fail, the read below
                ' fails inside its own Try.
                ConnCS.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb" & "';Persist Security Info=False"
                ConnCS.Open()
            Catch
                Try
                    ConnCS.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb" & "';Persist Security Info=False"
                    ConnCS.Open()
                Catch
                End Try
            End Try
            ''读取污水分区名称及编码
            Try
                objCmd = New OleDbCommand("Select * From 污水分区名称及编码", ConnCS)
                objRd = objCmd.ExecuteReader()
                While objRd.Read()
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在初始化污水分区名称及编码检查参数，请稍候..."
                    ' Each entry is followed by a comma, giving "X,Y,". The query later puts a
                    ' comma in front, giving ",X,Y,", so every entry is wrapped in commas on both
                    ' sides.
                    XZQHStr = XZQHStr & objRd("污水分区名称") & ","
                    SewageSystemIDBMStr = SewageSystemIDBMStr & objRd("污水分区编码") & ","
                End While
                objRd.Close()
            Catch
            End Try
            ConnCS.Close()
        End If
        ' The name list and the code list fall back to built-in values independently of each
        ' other.
        If XZQHStr = "" Then
            XZQHStr = XZQHStr & "燕川污水分区,沙井污水分区,光明污水分区,公明污水分区,福永污水分区,固戍污水分区,西丽污水分区,南山污水分区,"
            XZQHStr = XZQHStr & "福田污水分区,蛇口污水分区,观澜污水分区,龙华污水分区,坂雪岗污水分区,平湖污水分区,鹅公岭污水分区,埔地吓污水分区,"
            XZQHStr = XZQHStr & "布吉污水分区,滨河污水分区,罗芳污水分区,横岭污水分区,宝龙污水分区,横岗污水分区,龙田污水分区,沙田污水分区,沙湖污水分区,"
            XZQHStr = XZQHStr & "上洋污水分区,盐田污水分区,小梅沙污水分区,葵涌污水分区,坝光污水分区,水头污水分区,西冲污水分区,"
        End If
        If SewageSystemIDBMStr = "" Then
            SewageSystemIDBMStr = SewageSystemIDBMStr & "A0100000001,A0100000002,A0100000003,A0100000004,A0100000005,A0100000006,A0100000007,A0100000008,"
            SewageSystemIDBMStr = SewageSystemIDBMStr & "A0100000009,A0100000010,A0100000011,A0100000012,A0100000013,A0100000014,A0100000015,A0100000016,"
            SewageSystemIDBMStr = SewageSystemIDBMStr & "A0100000017,A0100000018,A0100000019,A0100000020,A0100000021,A0100000022,A0100000023,A0100000024,"
            SewageSystemIDBMStr = SewageSystemIDBMStr & "A0100000025,A0100000026,A0100000027,A0100000028,A0100000029,A0100000030,A0100000031,A0100000032,"
        End If
        ''连接数据库
        Conn = New OleDbConnection
        ' This is the only failure that returns False: the database being checked cannot be opened
        ' by either provider.
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch ex1 As Exception
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch ex2 As Exception
                Conn.Close()
                ExamePipePSWSFQ = False : Exit Function
            End Try
        End Try
        ''创建输出文件目录
        Try
            ' MkDir throws when a folder already exists, so each nested Try starts one level
            ' deeper. For example, if 检查结果 already exists, the first call fails and the next Try
            ' creates only the file and date folders.
            MkDir(PathStr & "检查结果\")
            MkDir(PathStr & "检查结果\" & FileStr & "\")
            MkDir(PathStr & "检查结果\" & FileStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(PathStr & "检查结果\" & FileStr & "\")
                MkDir(PathStr & "检查结果\" & FileStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(PathStr & "检查结果\" & FileStr & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try
        ' ExameTimeStr uses full-width colons, which are valid in Windows file names, and it
        ' includes seconds, so each run writes a new report.
        WrongFileNameStr = PathStr & "检查结果\" & FileStr & "\" & DateStr & "\【10.检查污水分区名称及编码-" & ExameTimeStr & "】.TXT"
        ''删除已存在的检查结果文件
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "污水分区名称及编码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        For i As Integer = 0 To ListBoxSelect.Items.Count - 1
            ' Names are upper-cased so that the Select Case on the suffix matches. Mid is 1-based,
            ' so "WS_PIPE" gives TabLXStr "WS" and TabFlagStr "PIPE".
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper()
            TabFlagStr = Mid(TabNameStr, 4)
            TabLXStr = Mid(TabNameStr, 1, 2)
            ''获取表中记录数
            ' Reset so a failed count does not carry the previous table's total.
            RecordNum = 0
            Try
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader()
                If objRd.Read() Then
                    RecordNum = objRd("RecNumMax")
                End If
                objRd.Close()
            Catch
            End Try
            ''检查点线面表已定义的属性字段
            If TabLXStr = "WS" Or TabLXStr = "HS" Or TabLXStr = "PS" Then
                Try
                    ' The value, wrapped in commas, must be a whole entry of one of the two
                    ' comma-joined lists, passed as parameters. An empty or Null value is listed.
                    objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where (Instr(1,?,','+SewageSystem_ID+',')=0 And Instr(1,?,','+SewageSystem_ID+',')=0) Or SewageSystem_ID Is Null", Conn)
                    ' OLE DB parameters are matched by position, not by name, so these two must be
                    ' added in the same order as the two ? marks.
                    objCmd.Parameters.AddWithValue("@Names", "," & XZQHStr)
                    objCmd.Parameters.AddWithValue("@Codes", "," & SewageSystemIDBMStr)
                    objRd = objCmd.ExecuteReader()
                    ' The count restarts for each table, so the per-table total and the one-time
                    ' heading both depend on it.
                    WrongNum = 0
                    While objRd.Read()
                        Application.DoEvents()
                        WrongNum = WrongNum + 1
                        ToolStripStatusLabel2.Text = "正在提取点【" & TabNameStr & "】污水分区名称及编码错误的记录，请稍候...<" & WrongNum.ToString & ">"
                        ' A suffix not listed here leaves PDH at whatever it held before.
                        Select Case TabFlagStr
                            Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                                PDH = objRd("Exp_No")
                            Case "PIPE", "CONDUIT", "RIVER"
                                PDH = objRd("Lno")
                        End Select
                        ''输出错误信息
                        If WrongNum = 1 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf)
                        End If
                        Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "污水分区名称及编码错误:" & vbTab & objRd("SewageSystem_ID") & vbCrLf)
                    End While
                    objRd.Close()
                    Print(1, vbCrLf)
                    If WrongNum <= 0 Then
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf & vbCrLf)
                        Print(1, "检查" & RecordNum.ToString & "条记录，没有发现污水分区名称及编码错误的记录！" & vbCrLf)
                    Else
                        ' The error share is WrongNum out of RecordNum. For example, 5 bad records
                        ' out of 200 prints 2.50%.
                        Print(1, "检查" & RecordNum.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录污水分区名称及编码错误，占" & Format(100 * WrongNum / RecordNum, "#0.00") & "%。" & vbCrLf)
                    End If
                Catch
                    ' Any query failure, such as a missing SewageSystem_ID, Exp_No or Lno column,
                    ' ends up here and is noted under the table's heading.
                    Print(1, "----------------------------------------------------------------------" & vbCrLf)
                    Print(1, "【" & TabNameStr & "】污水分区名称及编码错误的记录如下：" & vbCrLf & vbCrLf)
                    ' The table name and the current reader are handed on so the failure is
                    ' recorded in the same report.
                    Call PrintExameError(TabNameStr, objRd)
                End Try
                Print(1, vbCrLf & vbCrLf)
            Else
                Continue For
            End If
        Next i
        ''关闭输出文件
        FileClose(1)
        Conn.Close()
        ExamePipePSWSFQ = True
    End Function
End Class
