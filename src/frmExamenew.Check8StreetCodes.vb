' Checks the street administrative division code inside each record identifier of a chosen Access
' database and writes a text report listing the records whose code is not in an allowed list. The
' allowed list comes from a standards database in the program folder, with a built-in list used
' when that gives nothing. Each table selected in ListBoxSelect is then counted and queried: point
' tables by Exp_No and line tables by Lno. Form fields such as Conn, objCmd, objRd, TabNameStr and
' PDH carry state between the steps. The report file must be opened before the table loop and
' closed after it.
Imports System.Data.OleDb

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    '******************************9、检查管线******************************
    Public Function ExamePipePSJDDM(ByVal NewFileStr As String) As Boolean
        Dim i As Integer, ExameNum As Long
        Dim FileNameStr, PathStr As String, RecNumMax As Long
        Dim JDStr As String = ""
        Dim ls_sql As String

        FileNameStr = ""
        PathStr = ""
        ExameNum = 0
        RecNumMax = 0
        ls_sql = ""
        JDStr = ""

        FileNameStr = ReturnFileName(NewFileStr)
        PathStr = ReturnFilePathStr(NewFileStr)

        ' Full-width colons are used because the time becomes part of the report file name, and an
        ' ASCII colon is not allowed there; parts are not zero-padded, so 9:05:03 gives "9：5：3".
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        ''连接数据库
        If Dir(CurrentPathStr & "排水设施数据标准.mdb", FileAttribute.Normal) <> "" Then ''连接信息库
            ' The Jet 4.0 provider is tried first and ACE 12.0 second; if both fail the error is
            ' swallowed, the reader below fails too, and JDStr stays empty so the built-in list is
            ' used.
            ConnCS = New OleDbConnection
            Try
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
                objCmd = New OleDbCommand("Select * From 深圳市街道行政区划代码", ConnCS)
                objRd = objCmd.ExecuteReader

                JDStr = ""

                Do While objRd.Read()
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在初始化街道代码检查参数，请稍候..."
                    ' Each code is followed by a comma, giving "03001,03002,", so that once a
                    ' leading comma is added the list holds every code wrapped in commas.
                    JDStr = JDStr & objRd("街道代码") & ","
                Loop
                objRd.Close()

            Catch

            End Try

            ConnCS.Close()
        End If

        ' Used when the standards database is missing, unreadable or has no rows; a repeated entry
        ' changes nothing, because the query only tests whether the text is contained.
        If JDStr = "" Then
            JDStr = JDStr & "03001,03002,03003,03004,03005,03006,03007,03008,03009,03010,"
            JDStr = JDStr & "04001,04002,04004,04005,04006,04007,04008,04009,04010,04011,"
            JDStr = JDStr & "05001,05002,05003,05005,05006,05007,05008,05009,"
            JDStr = JDStr & "06017,06018,06019,06020,06021,06022,06023,06024,06025,06026,06027,06028,06029,06030,06031,06032,"
            JDStr = JDStr & "07003,07006,07009,07010,07011,07012,07013,07014,07015,07016,07017,07018,07020,"
            JDStr = JDStr & "08001,08002,08003,08004,"
            JDStr = JDStr & "09001,09002,09003,09004,09005,09006,"
            JDStr = JDStr & "10001,10002,10002,10003,10004,10005,10006,"
        End If

        '打开MDB/ACCESS文件数据库（旧版本 MDB/ACCESS）
        Conn = New OleDbConnection

        ' Same two-provider attempt as above, but here failure returns False before any folder or
        ' report file is created.
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch

            Try
                '打开MDB/ACCESS文件数据库（新版本 MDB/ACCESS）
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()

                Return False
            End Try

        End Try


        '创建路径
        Try
            MkDir(PathStr & "检查结果\")
            MkDir(PathStr & "检查结果\" & FileNameStr & "\")
            ' MkDir throws when the folder already exists, so each Catch retries from one level
            ' deeper; if 检查结果 exists, the second block still creates the file and date folders.
            MkDir(PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(PathStr & "检查结果\" & FileNameStr & "\")
                MkDir(PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
                Catch

                End Try
            End Try

        End Try

        '--------------------------
        WrongFileNameStr = PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【8.检查街道行政区划代码-" & ExameTimeStr & "】.TXT"

        '--------------------------
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)

        ' Everything is written through file number 1, opened in Output mode, so a report with the
        ' same name is replaced.
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水管线街道行政区划代码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)


        ' Each table name is upper-cased, so the Case labels below match whatever the listed case
        ' is.
        For i = 0 To ListBoxSelect.Items.Count - 1

            '更新表名
            '--------------------------
            '不能删除此段
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper

            ' Dropping the first three characters leaves the facility type, for example
            ' Mid("ABCMANHOLE", 4) gives "MANHOLE"; tables whose remainder matches no Case are
            ' counted but get no report section.
            ls_sql = Mid(TabNameStr, 4)

            '------------------------------------------------------------
            ''首先读取所有记录数，并赋值给最大记录数
            Try
                ' The count is only used for the summary percentage; if this query fails,
                ' RecNumMax keeps the previous table's value, which starts at 0.
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader

                If objRd.Read Then
                    RecNumMax = objRd("RecNumMax")

                End If

                objRd.Close()

            Catch

            End Try

            ''检查街道行政区划代码
            Select Case ls_sql
                '点设施
                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", _
                    "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                    Try

                        ' Characters 7 to 11 of Exp_No are taken as the street code. A record is
                        ' listed when that text, wrapped in commas, is not a whole entry of JDStr,
                        ' passed as a parameter. For example, "03001" at position 7 passes.
                        objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where Instr(1,?,','+Mid(Exp_No,7,5)+',')=0", Conn)
                        ' The leading comma completes the wrapping; OleDb binds the ? by position,
                        ' so the parameter name has no effect.
                        objCmd.Parameters.AddWithValue("@Codes", "," & JDStr)
                        objRd = objCmd.ExecuteReader
                        ' The counter is reset per table, so numbering and the summary are per
                        ' table.
                        ExameNum = 0

                        Do While objRd.Read
                            Application.DoEvents()

                            ExameNum = ExameNum + 1

                            ToolStripStatusLabel2.Text = "正在提取点【" & TabNameStr & "】排水管线街道行政区划代码错误的记录，请稍候...<" & ExameNum.ToString & ">"

                            PDH = objRd("Exp_No")

                            ' The heading is printed only with the first bad record; when there
                            ' are none it is printed below with the no-error line, so each checked
                            ' table gets one heading.
                            If ExameNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(ExameNum, "") & vbTab & PDH & vbCrLf)

                        Loop

                        objRd.Close()

                        Print(1, vbCrLf)

                        If ExameNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现排水管线街道行政区划代码错误的记录！" & vbCrLf)
                        Else
                            ' The share is bad records over all counted records, for example 3 of
                            ' 200 prints 1.50%.
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & ExameNum.ToString & "条记录街道行政区划代码错误，占" & Format((100 * ExameNum / RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If

                    Catch
                        ' A failed query, such as one on a table without an Exp_No column, is
                        ' noted under the table's heading.
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                    '线设施
                Case "PIPE", "CONDUIT", "RIVER"
                    Try
                        ' Line tables get the same check, but the code is read from characters 7
                        ' to 11 of Lno instead of Exp_No.
                        objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where Instr(1,?,','+Mid(Lno,7,5)+',')=0", Conn)
                        objCmd.Parameters.AddWithValue("@Codes", "," & JDStr)
                        objRd = objCmd.ExecuteReader
                        ExameNum = 0

                        Do While objRd.Read
                            Application.DoEvents()

                            ExameNum = ExameNum + 1

                            ToolStripStatusLabel2.Text = "正在提取线【" & TabNameStr & "】排水管线街道行政区划代码错误的记录，请稍候...<" & ExameNum.ToString & ">"

                            ' PDH holds the Lno of the bad record, and it is printed after its
                            ' running number.
                            PDH = objRd("Lno")

                            If ExameNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(ExameNum, "") & vbTab & PDH & vbCrLf)

                        Loop

                        objRd.Close()

                        Print(1, vbCrLf)

                        ' With no bad records this block prints the heading that the loop never
                        ' printed.
                        If ExameNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现排水管线街道行政区划代码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & ExameNum.ToString & "条记录街道行政区划代码错误，占" & Format((100 * ExameNum / RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If

                    Catch
                        ' A failed query is noted under the table's heading, as for point tables.
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
            End Select

        Next

        ' The report is closed before the checked database, and True is returned even when some
        ' tables failed, since those failures are only written to the report.
        FileClose(1)

        ''关闭数据库
        Conn.Close()

        Return True

    End Function

End Class
