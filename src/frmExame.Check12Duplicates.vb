' Checks the tables selected in ListBoxSelect of an Access database for repeated point numbers,
' for repeated and reversed line numbers, and for isolated line segments. It writes the findings
' to a dated text report. A single function opens the database, creates the result folders, opens
' file number 1, and then dispatches on each table's name. It shares its working state with the
' rest of the form through form-level fields such as Conn, objCmd, objRd, TabNameStr, PDH, BDH and
' SDH. It returns False only when the database cannot be opened; otherwise it returns True after
' the report and the connection are closed.
Imports VB = Microsoft.VisualBasic
Imports System.Data
Imports System.Data.OleDb

Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------------------------------------检查重复点及重复管段

    Public Function ExamePipePSCFJL(ByVal NewFileStr As String) As Boolean

        Dim FName As String = ""
        Dim FPath As String = ""
        Dim RecNumMax As Long = 0
        Dim WrongNum As Long = 0
        Dim TabStyle As String = ""
        Dim i As Long = 0

        FName = ReturnFileName(NewFileStr)
        FPath = ReturnFilePathStr(NewFileStr)
        ' The time is joined with full-width colons because ASCII colons are not allowed in
        ' Windows file names, and this string becomes part of the report's file name.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        '------------------------打开数据库
        Conn = New OleDbConnection()
        ' The Jet 4.0 provider is tried first and the ACE 12.0 provider is the fallback. If both
        ' fail, the function returns False before any folder or report file is created.
        Try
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

        '------------------------创建检查结果文件夹
        Try
            ' MkDir throws when a folder already exists, so each nested Catch retries from one
            ' level deeper. An existing top folder falls through to creating the file-name level,
            ' and so on down. A failure at the dated level is ignored, because that folder may
            ' already exist from an earlier run the same day.
            MkDir(FPath & "检查结果\")
            MkDir(FPath & "检查结果\" & FName & "\")
            MkDir(FPath & "检查结果\" & FName & "\" & DateStr & "\")
        Catch ex As Exception
            Try
                MkDir(FPath & "检查结果\" & FName & "\")
                MkDir(FPath & "检查结果\" & FName & "\" & DateStr & "\")
            Catch ex1 As Exception
                Try
                    MkDir(FPath & "检查结果\" & FName & "\" & DateStr & "\")
                Catch ex2 As Exception
                End Try
            End Try
        End Try

        '------------------------打开文件
        WrongFileNameStr = FPath & "检查结果\" & FName & "\" & DateStr & "\" & "【12.检查重复点线和孤立管段-" & ExameTimeStr & "】.TXT"
        ' OpenMode.Output creates the report or truncates it. File number 1 stays open for every
        ' Print below and is released only by FileClose at the end, so any early exit after this
        ' point would leave it open.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now().ToString & vbNewLine)
        Print(1, "======================================================================" & vbNewLine)
        Print(1, "重复点线和孤立管段存在问题如下：" & vbNewLine)
        Print(1, "======================================================================" & vbNewLine)

        ' Each selected table is checked in turn, and its name is upper-cased so the Select Case
        ' below can match the suffixes case-insensitively.
        For TabNum As Integer = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items(TabNum).ToString.ToUpper
            ' Mid from position 4 drops the first three characters of the table name. For example,
            ' "ABCPIPE" yields "PIPE". Tables whose remainder matches neither case list are
            ' skipped after their record count is read.
            TabStyle = Mid(TabNameStr, 4)
            ' RecNumMax is the denominator of every percentage for this table. If the count query
            ' fails, RecNumMax keeps whatever value it held before.
            Try
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then RecNumMax = objRd("RecNumMax")
                objRd.Close()
            Catch : End Try

            Select Case TabStyle
                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                    Try
                        ' The subquery groups by Exp_No and keeps values that occur more than
                        ' once, so the outer query returns every row that shares its Exp_No.
                        ' Sorting by Exp_No prints the repeated rows next to each other.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Exp_No In (SELECT Exp_No FROM " & TabNameStr & " As Tmp GROUP BY Exp_No HAVING Count(*)>1 ) ORDER BY Exp_No", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        While objRd.Read = True
                            ' DoEvents lets the status label repaint and keeps the form responsive
                            ' during long scans.
                            Application.DoEvents()
                            ' WrongNum counts rows, not distinct numbers. Two rows sharing one
                            ' Exp_No add 2.
                            WrongNum += 1
                            ToolStripStatusLabel2.Text = "正在提取点表【" & TabNameStr & "】重点的记录，请稍候...<" & WrongNum.ToString & ">"
                            PDH = objRd("Exp_No")
                            ' The section header is written only before the first hit. When
                            ' nothing is found, the header is written later together with the
                            ' "none found" line.
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbNewLine)
                                Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbNewLine)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbNewLine)
                        End While
                        objRd.Close()
                        Print(1, vbNewLine)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbNewLine)
                            Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbNewLine & vbNewLine)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现重复管点的记录！" & vbNewLine)
                        Else
                            ' For example, 3 repeated rows out of RecNumMax 200 gives 100*3/200 =
                            ' 1.50%.
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条重复管点，占" & Format(100 * WrongNum / RecNumMax, "#0.00") & "%。" & vbNewLine)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbNewLine)
                        Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbNewLine & vbNewLine)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbNewLine & vbNewLine)
                Case "PIPE", "CONDUIT", "RIVER"
                    '---------------------------------检查同向重复管段
                    Try
                        ' This query works like the point check but on Lno, listing every line
                        ' whose Lno appears more than once.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Lno In (SELECT Lno FROM " & TabNameStr & " As Tmp GROUP BY Lno HAVING Count(*)>1 ) ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        While objRd.Read = True
                            Application.DoEvents()
                            WrongNum += 1
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】同向重复管段的记录，请稍候...<" & WrongNum.ToString & ">"
                            PDH = objRd("Lno")
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbNewLine)
                                Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbNewLine)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbNewLine)
                        End While
                        objRd.Close()
                        Print(1, vbNewLine)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbNewLine)
                            Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbNewLine & vbNewLine)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现同向重复管段的记录！" & vbNewLine)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条同向重复管段，占" & Format(100 * WrongNum / RecNumMax, "#0.00") & "%。" & vbNewLine)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbNewLine)
                        Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbNewLine & vbNewLine)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    '---------------------------------检查反向重复管段
                    Try
                        ' The reverse check splits each Lno into characters 1–13, a part at 14–18
                        ' and a part at 19–23. BDH is the first 13 characters plus the first part,
                        ' and SDH is the first 13 characters plus the second part.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        i = 1
                        While objRd.Read = True
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】反向重复管段的记录，请稍候...<" & i.ToString & ">"
                            PDH = objRd("Lno")
                            BDH = Mid(PDH, 1, 18)
                            SDH = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)
                            ' A reversed pair is looked up only from the row whose BDH sorts
                            ' lower, so each pair is reported once and not twice.
                            If BDH < SDH Then
                                ' The parameters are positional "?" markers, so their order
                                ' matters. The query finds a row whose first 18 characters equal
                                ' this row's SDH and whose characters 1–13 plus 19–23 equal this
                                ' row's BDH. That row has the two 5-character parts swapped.
                                Dim Adpt3 As OleDbDataAdapter = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? And Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                                Adpt3.SelectCommand.Parameters.AddWithValue("@p1", SDH)
                                Adpt3.SelectCommand.Parameters.AddWithValue("@p2", BDH)
                                Dim QueryDs3 As DataSet = New DataSet()
                                Dim RecNum3 As Long = 0
                                Adpt3.Fill(QueryDs3)
                                RecNum3 = QueryDs3.Tables(0).Rows.Count()
                                If RecNum3 > 0 Then
                                    WrongNum += 1
                                    If WrongNum = 1 Then
                                        Print(1, "----------------------------------------------------------------------" & vbNewLine)
                                        Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbNewLine)
                                    End If
                                    ' The reverse Lno is rebuilt as SDH followed by characters
                                    ' 14–18 of BDH. For prefix P, "P"+"00001"+"00002" is reported
                                    ' against "P"+"00002"+"00001".
                                    Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "反向记录：" & SDH & Mid(BDH, 14, 5) & vbNewLine)
                                End If
                            End If
                            ' i only drives the progress count in the status label, while WrongNum
                            ' counts the reversed pairs found.
                            i += 1
                        End While
                        objRd.Close()
                        Print(1, vbNewLine)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbNewLine)
                            Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbNewLine & vbNewLine)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现反向重复管段的记录！" & vbNewLine)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条反向重复管段，占" & Format(100 * WrongNum / RecNumMax, "#0.00") & "%。" & vbNewLine)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbNewLine)
                        Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbNewLine & vbNewLine)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    '---------------------------------检查孤立管段
                    Try
                        ' The isolation check rereads the whole table and runs two extra queries
                        ' for each row, so its cost grows with the square of the table size.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        i = 1
                        While objRd.Read = True
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】孤立管段的记录，请稍候...<" & i.ToString & ">"
                            PDH = objRd("Lno")
                            BDH = Mid(PDH, 1, 18)
                            SDH = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)

                            ' Both placeholders receive BDH, so this counts the rows that use the
                            ' BDH endpoint in either the 14–18 or the 19–23 position. The current
                            ' row always matches itself through the first condition.
                            Dim Adpt3 As OleDbDataAdapter = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? Or Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                            Adpt3.SelectCommand.Parameters.AddWithValue("@p1", BDH)
                            Adpt3.SelectCommand.Parameters.AddWithValue("@p2", BDH)
                            Dim QueryDs3 As DataSet = New DataSet()
                            Dim RecNum3 As Long = 0
                            Adpt3.Fill(QueryDs3)
                            RecNum3 = QueryDs3.Tables(0).Rows.Count()

                            ' This second query does the same for SDH, and the current row matches
                            ' itself through the second condition.
                            Dim Adpt4 As OleDbDataAdapter = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? Or Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                            Adpt4.SelectCommand.Parameters.AddWithValue("@p1", SDH)
                            Adpt4.SelectCommand.Parameters.AddWithValue("@p2", SDH)
                            Dim QueryDs4 As DataSet = New DataSet()
                            Dim RecNum4 As Long = 0
                            Adpt4.Fill(QueryDs4)
                            RecNum4 = QueryDs4.Tables(0).Rows.Count()

                            ' A count of 1 on both sides means no other row shares either
                            ' endpoint, so the segment is reported as isolated. Rows that would
                            ' fail the query raise an exception, and the Catch block reports that
                            ' through PrintExameError.
                            If RecNum3 = 1 And RecNum4 = 1 Then
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "----------------------------------------------------------------------" & vbNewLine)
                                    Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbNewLine)
                                End If
                                Print(1, Format(WrongNum, "") & vbTab & PDH & vbNewLine)
                            End If
                            i += 1
                        End While
                        objRd.Close()
                        Print(1, vbNewLine)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbNewLine)
                            Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbNewLine & vbNewLine)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现孤立管段的记录！" & vbNewLine)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条孤立管段，占" & Format(100 * WrongNum / RecNumMax, "#0.00") & "%。" & vbNewLine)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbNewLine)
                        Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbNewLine & vbNewLine)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    ' The two blank lines separate this table's four line-table sections from the
                    ' next table's output, matching the spacing after the point-table section.
                    Print(1, vbNewLine & vbNewLine)
            End Select
        Next

        ' The report file is closed before the connection. Both are reached only when the loop
        ' finishes, because every per-table query failure is caught inside the loop.
        FileClose(1)
        Conn.Close()
        Return True

    End Function

End Class
