' Checks the rain-zone field of the tables chosen in ListBoxSelect and writes a text report of
' records whose StormSystem_ID matches neither a known zone name nor a known zone code.
' ExamePipePSYSFQ first builds comma-joined name and code lists from a reference .mdb in
' CurrentPathStr, using built-in lists if that yields nothing. It then opens the file under test,
' makes the dated result folder and writes the report through file number 1. It shares form-level
' state (ConnCS, Conn, objCmd, objRd, TabNameStr, PDH, WrongFileNameStr) and needs DateStr and
' CurrentPathStr set before it is called.
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when neither the Jet nor the ACE provider can open NewFileStr; in every
    ''' other case it writes the report and returns True.
    ''' </summary>
    Public Function ExamePipePSYSFQ(ByVal NewFileStr As String) As Boolean
        Dim FileNameStr As String = ""
        Dim FilePathStr As String = ""
        Dim TabNameHead As String, TabNameTail As String, RecNumMax As Long = 0
        Dim i As Integer
        Dim StormNameTotalStr As String = ""
        Dim StormIDTotalStr As String = ""
        Dim WrongNum As Long = 0
        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)

        TabNameHead = ""
        ' Full-width colons are used because this stamp becomes part of the report file name, and
        ' Windows forbids the ASCII colon in file names.
        ExameTimeStr = DateStr + " " + Now.Hour.ToString + "：" + Now.Minute.ToString + "：" + Now.Second.ToString

        ' The reference database is read only if the file exists. Jet is tried first, then ACE; if
        ' both fail, the query's Catch swallows the error and the lists stay empty.
        If Dir(CurrentPathStr + "排水设施数据标准.mdb") <> "" Then
            ConnCS = New OleDb.OleDbConnection
            Try
                ConnCS.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + CurrentPathStr + "排水设施数据标准.mdb';Persist Security Info=False"
                ConnCS.Open()
            Catch
                Try
                    ConnCS.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + CurrentPathStr + "排水设施数据标准.mdb';Persist Security Info=False"
                    ConnCS.Open()
                Catch
                End Try
            End Try

            Try
                objCmd = New OleDb.OleDbCommand("Select * From 雨水分区名称及编码", ConnCS)
                objRd = objCmd.ExecuteReader
                Do While objRd.Read
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在初始化雨水分区名称及编码检查参数，请稍候..."
                    ' Every entry gets a trailing comma, so each list ends with "," and the query
                    ' can match whole entries.
                    StormNameTotalStr = StormNameTotalStr & objRd.Item("雨水分区名称") & ","
                    StormIDTotalStr = StormIDTotalStr & objRd.Item("雨水分区编码") & ","
                Loop
                objRd.Close()
            Catch
            End Try
            ConnCS.Close()
        End If
        ' When the reference table gave no rows, the built-in names are used. Each line ends with
        ' a comma, so the joined string keeps the same shape as one read from the database.
        If StormNameTotalStr = "" Then
            StormNameTotalStr = StormNameTotalStr + "新陂头北分区,新陂头南分区,楼村水分区,木墩河分区,东坑水分区,鹅颈水分区,石岩河分区,玉田河分区,新桥河分区,上寮河分区,"
            StormNameTotalStr = StormNameTotalStr + "排涝河分区,沙井河分区,松岗河分区,公明排洪渠分区,上下村分区,西田水分区,白沙坑分区,罗田水分区,龟岭东分区,老虎坑分区,"
            StormNameTotalStr = StormNameTotalStr + "塘下涌分区,沙埔分区,大空港分区,沙福流域分区,机场分区,铁岗西乡流域分区,新圳河分区,前海分区,百花河分区,大布巷水分区,"
            StormNameTotalStr = StormNameTotalStr + "牛湖水分区,君子布河分区,山厦河分区,鹅公河分区,木古河分区,樟坑径河分区,长坑水分区,横坑仔河分区,岗头河分区,黄泥塘河分区,"
            StormNameTotalStr = StormNameTotalStr + "坂田河分区,油松河分区,上芬水分区,龙华河分区,清湖水分区,茜坑水分区,丹坑水分区,大沙河分区,蛇口分区,后海分区,华侨城分区,"
            StormNameTotalStr = StormNameTotalStr + "凤塘河分区,新洲河分区,内伶仃岛分区,保税区分区,皇岗河分区,福田河分区,笔架山河分区,荔枝湖及周边分区,水径水流域分区,"
            StormNameTotalStr = StormNameTotalStr + "布吉河分区,沙湾河分区,正坑水分区,水库排洪河分区,梧桐山河分区（深圳河）,莲塘河分区,龙西河分区,丁山河分区,黄沙河分区,"
            StormNameTotalStr = StormNameTotalStr + "爱联河分区,龙岗河干流分区,田脚水分区,田坑水分区,南约河分区,梧桐山河分区（龙岗河）,大康河分区,大鹏湾排海一号分区,"
            StormNameTotalStr = StormNameTotalStr + "盐田河分区,大鹏湾排海二号分区,大鹏湾排海三号分区,葵涌河分区,大鹏湾排海四号分区,三洲田河分区,碧岭水分区,汤坑水分区,"
            StormNameTotalStr = StormNameTotalStr + "赤坳水分区,坪山河干流分区,坝光分区,鹏城河分区,王母河分区,新大河分区,大亚湾排海一号分区,大亚湾排海二号分区,"
        End If

        ' The built-in code list runs from A0100000051 through A0100000143 in steps of one.
        If StormIDTotalStr = "" Then
            StormIDTotalStr = StormIDTotalStr + "A0100000051,A0100000052,A0100000053,A0100000054,A0100000055,A0100000056,A0100000057,A0100000058,A0100000059,A0100000060,"
            StormIDTotalStr = StormIDTotalStr + "A0100000061,A0100000062,A0100000063,A0100000064,A0100000065,A0100000066,A0100000067,A0100000068,A0100000069,A0100000070,"
            StormIDTotalStr = StormIDTotalStr + "A0100000071,A0100000072,A0100000073,A0100000074,A0100000075,A0100000076,A0100000077,A0100000078,A0100000079,A0100000080,"
            StormIDTotalStr = StormIDTotalStr + "A0100000081,A0100000082,A0100000083,A0100000084,A0100000085,A0100000086,A0100000087,A0100000088,A0100000089,A0100000090,"
            StormIDTotalStr = StormIDTotalStr + "A0100000091,A0100000092,A0100000093,A0100000094,A0100000095,A0100000096,A0100000097,A0100000098,A0100000099,A0100000100,"
            StormIDTotalStr = StormIDTotalStr + "A0100000101,A0100000102,A0100000103,A0100000104,A0100000105,A0100000106,A0100000107,A0100000108,A0100000109,A0100000110,"
            StormIDTotalStr = StormIDTotalStr + "A0100000111,A0100000112,A0100000113,A0100000114,A0100000115,A0100000116,A0100000117,A0100000118,A0100000119,A0100000120,"
            StormIDTotalStr = StormIDTotalStr + "A0100000121,A0100000122,A0100000123,A0100000124,A0100000125,A0100000126,A0100000127,A0100000128,A0100000129,A0100000130,"
            StormIDTotalStr = StormIDTotalStr + "A0100000131,A0100000132,A0100000133,A0100000134,A0100000135,A0100000136,A0100000137,A0100000138,A0100000139,A0100000140,"
            StormIDTotalStr = StormIDTotalStr + "A0100000141,A0100000142,A0100000143,"
        End If
        Conn = New OleDb.OleDbConnection
        Try
            ' The same Jet-then-ACE fallback is used for the checked file. Here a double failure
            ' ends the function, before any folder or report is created.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                Return False
            End Try
        End Try

        ' MkDir fails when a folder already exists, so each Catch retries from the next level
        ' down. For example, if the result folder exists but the per-file folder does not, the
        ' first MkDir throws and the inner Try creates the per-file and date folders.
        Try
            MkDir(FilePathStr + "检查结果\")
            MkDir(FilePathStr + "检查结果\" + FileNameStr + "\")
            MkDir(FilePathStr + "检查结果\" + FileNameStr + "\" + DateStr + "\")
        Catch
            Try
                MkDir(FilePathStr + "检查结果\" + FileNameStr + "\")
                MkDir(FilePathStr + "检查结果\" + FileNameStr + "\" + DateStr + "\")
            Catch
                Try
                    MkDir(FilePathStr + "检查结果\" + FileNameStr + "\" + DateStr + "\")
                Catch
                End Try
            End Try
        End Try

        ' The report name includes ExameTimeStr, so each run writes a new file in the date folder.
        WrongFileNameStr = FilePathStr + "检查结果\" + FileNameStr + "\" + DateStr + "\" + "【11.检查雨水分区名称及编码-" + ExameTimeStr + "】.TXT"
        ' File number 1 stays open across the whole table loop and is shared with PrintExameError;
        ' it is closed only at the end.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" + Now.ToString + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)
        Print(1, "雨水分区名称及编码存在问题如下：" + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)


        For i = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper
            ' For a table named YS_MANHOLE, the head is "YS" and the tail is "MANHOLE"; the third
            ' character is skipped as a separator.
            TabNameTail = Mid(TabNameStr, 4)
            TabNameHead = Mid(TabNameStr, 1, 2)
            Try
                ' This row count is the denominator of the percentage in the summary. A failed
                ' count is ignored.
                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " + TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then RecNumMax = objRd.Item("RecNumMax")
                objRd.Close()
            Catch
            End Try

            ' Only tables whose head is YS are checked and reported; other selected tables are
            ' counted but write nothing.
            Select Case TabNameHead
                Case "YS"
                    Try
                        ' Instr returns 0 when the text is not found, so a record is listed when
                        ' its StormSystem_ID is empty or Null, or is a whole entry of neither the
                        ' comma-joined name list nor the code list, passed as parameters.
                        objCmd = New OleDb.OleDbCommand("Select *  From " + TabNameStr + " Where (Instr(1,?,','+StormSystem_ID+',')=0 And Instr(1,?,','+StormSystem_ID+',')=0) Or StormSystem_ID Is Null", Conn)
                        ' OleDb binds "?" markers by position, so the names must be added before
                        ' the codes. The leading comma lets the first entry match too: with
                        ' ",A,B," and an ID of A, the search for ",A," succeeds.
                        objCmd.Parameters.AddWithValue("@Names", "," + StormNameTotalStr)
                        objCmd.Parameters.AddWithValue("@Codes", "," + StormIDTotalStr)
                        objRd = objCmd.ExecuteReader
                        ' WrongNum is reset for each table because it numbers that table's report
                        ' lines and drives the header and summary.
                        WrongNum = 0
                        Do While objRd.Read
                            Application.DoEvents()
                            WrongNum += 1
                            ToolStripStatusLabel2.Text = "正在提取点【" + TabNameStr + "】雨水分区名称及编码错误的记录，请稍候...<" + WrongNum.ToString + ">"

                            ' Point-type tables are identified by Exp_No and line-type tables by
                            ' Lno. PDH holds the identifier printed on the report line.
                            Select Case TabNameTail
                                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                                    PDH = objRd.Item("Exp_No")
                                Case "PIPE", "CONDUIT", "RIVER"
                                    PDH = objRd.Item("Lno")
                            End Select

                            ' The table header is written only before the first bad record, so
                            ' tables with errors get exactly one header.
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" + vbCrLf)
                                Print(1, "【" + TabNameStr + "】雨水分区名称及编码错误的记录如下：" + vbCrLf)
                            End If

                            Print(1, Format(WrongNum, "") + vbTab + PDH + vbTab + "雨水分区名称及编码错误:" + vbTab & objRd.Item("StormSystem_ID") & vbCrLf)
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        ' A table with no bad records gets its header here instead, followed by
                        ' the clean-result line with the row count.
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" + vbCrLf)
                            Print(1, "【" + TabNameStr + "】雨水分区名称及编码错误的记录如下：" + vbCrLf + vbCrLf)
                            Print(1, "检查" + RecNumMax.ToString + "条记录，没有发现雨水分区名称及编码错误的记录！" + vbCrLf)
                        Else
                            ' Example: 3 bad records out of 200 gives 100*3/200 = 1.5, printed as
                            ' 1.50%.
                            Print(1, "检查" + RecNumMax.ToString + "条记录，一共发现" + WrongNum.ToString + "条记录雨水分区名称及编码错误，占" + Format(100 * WrongNum / RecNumMax, "#0.00") + "%。" + vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" + vbCrLf)
                        Print(1, "【" + TabNameStr + "】雨水分区名称及编码错误的记录如下：" + vbCrLf + vbCrLf)
                        ' When a query or read fails, the header is still written so the report
                        ' shows the table, and PrintExameError adds the details.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf + vbCrLf)

            End Select
        Next

        ' Closing file number 1 flushes the report.
        FileClose(1)

        Conn.Close()


        Return True
    End Function


End Class
