' Scans every table listed in ListBoxSelect of a Jet/ACE database file and writes a text report of
' duplicate records. Point tables are checked for repeated Exp_No values. Line tables get three
' passes: same-direction duplicate Lno values, reversed duplicates, and segments that share no
' endpoint with any other row. ExamePipePSCFJL opens the connection and creates the dated result
' folder. It then streams each table through form-level fields (Conn, objCmd, objRd, PDH, BDH,
' SDH) and writes everything through file number 1, which stays open until the table loop ends;
' each check catches its own errors so one bad table does not stop the rest of the report.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Data
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True once the report has been written, even if some tables failed. It returns False,
    ''' the function's default value, when neither OLE DB provider can open the file, and then no
    ''' report is created.
    ''' </summary>
    Public Function ExamePipePSCFJL(ByVal NewFileStr As String) As Boolean
        Dim FileNameStr As String = ""
        Dim PathStr As String = ""
        Dim RecNumReal As Long = 0
        Dim WrongNum As Long = 0
        Dim CurRecordNum As Long = 0
        Dim LayerNameStr As String = ""
        FileNameStr = ReturnFileName(NewFileStr)
        PathStr = ReturnFilePathStr(NewFileStr)
        ' Full-width colons keep this time usable inside the report file name, because ASCII
        ' colons are not allowed in Windows file names. Hour, minute and second are not
        ' zero-padded.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        Conn = New OleDbConnection
        Try
            ' Tries the Jet 4.0 provider first and falls back to ACE 12.0 for files Jet cannot
            ' open.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                Exit Function
            End Try
        End Try
        ' MkDir raises an error when a folder already exists, so each Catch retries one level
        ' deeper. On a repeat run the root result folder exists, the first call fails, and the
        ' next attempt creates the per-file folder. If that also exists, only the date folder is
        ' created. Errors at the innermost level are swallowed, so an existing date folder is
        ' accepted.
        Try
            MkDir(PathStr & "检查结果\")
            MkDir(PathStr & "检查结果\" & FileNameStr & "\")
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
        ' The time stamp in the name gives repeated runs on the same day separate report files in
        ' the same date folder.
        WrongFileNameStr = PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【12.检查重复点线和孤立管段-" & ExameTimeStr & "】.TXT"
        ' File number 1 is hard-coded and used by every Print below and by the final FileClose, so
        ' nothing else may hold number 1 open meanwhile. Print adds no line break, which is why
        ' each call ends with vbCrLf.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write, OpenShare.Default)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "重复点线和孤立管段存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        For i As Integer = 0 To ListBoxSelect.Items.Count - 1
            ' Uppercasing lets Select Case match however the name was typed. Mid from position 4
            ' drops the first three characters, so a name like ABCPIPE yields PIPE.
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper
            LayerNameStr = Mid(TabNameStr, 4)
            Try
                ' This row count is the denominator for every percentage printed for this table.
                ' If the query fails, the error is swallowed and RecNumReal keeps its previous
                ' value (0 for the first table).
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumReal = objRd.Item("RecNumMax")
                End If
                objRd.Close()
            Catch
            End Try
            ' The layer suffix chooses the checks. Names not listed fall to Case Else and get no
            ' section in the report.
            Select Case LayerNameStr
                Case "MANHOLE",
                    "COMB",
                    "OUTFALL",
                    "POINT",
                    "WEIR",
                    "GATE",
                    "VALVE",
                    "PUMPSTATION",
                    "RETENTION",
                    "WWTP",
                    "STP",
                    "RIVERNODE",
                    "FLOOD",
                    "DISCHARGER"
                    Try
                        ' Every row whose Exp_No occurs more than once is returned, ordered so the
                        ' copies sit together. A number present three times gives three report
                        ' lines, and WrongNum counts rows, not distinct numbers.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Exp_No In (SELECT Exp_No FROM " & TabNameStr & " As Tmp GROUP BY Exp_No HAVING Count(*)>1 ) ORDER BY Exp_No", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        Do While objRd.Read
                            ' DoEvents lets the status label repaint and keeps the form responsive
                            ' during long scans. The number shown is the count of rows found so
                            ' far.
                            Application.DoEvents()
                            WrongNum = WrongNum + 1
                            ToolStripStatusLabel2.Text = "正在提取点表【" & TabNameStr & "】重点的记录，请稍候...<" & WrongNum.ToString & ">"
                            PDH = objRd.Item("Exp_No")
                            ' The section header is printed only at the first hit. When there are
                            ' no hits, the branch after the loop prints the same header followed
                            ' by a no-problem line.
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbCrLf)
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumReal.ToString & "条记录，没有发现重复管点的记录！" & vbCrLf)
                        Else
                            ' Example: 3 duplicate rows among 200 records gives 100*3/200 = 1.5,
                            ' printed as 1.50.
                            Print(1, "检查" & RecNumReal.ToString & "条记录，一共发现" & WrongNum.ToString & "条重复管点，占" & Format((100 * WrongNum) / RecNumReal, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】重复管点的记录如下：" & vbCrLf & vbCrLf)
                        ' The header is still written before the error is reported, so every point
                        ' table keeps a section in the report. PrintExameError receives the table
                        ' name and the current reader.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                Case "PIPE",
                    "CONDUIT",
                    "RIVER"
                    Try
                        ' Same query shape as the point check, keyed on Lno instead of Exp_No.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Lno In (SELECT Lno FROM " & TabNameStr & " As Tmp GROUP BY Lno HAVING Count(*)>1 ) ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        Do While objRd.Read
                            Application.DoEvents()
                            WrongNum = WrongNum + 1
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】同向重复管段的记录，请稍候...<" & WrongNum.ToString & ">"
                            PDH = objRd.Item("Lno")
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbCrLf)
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumReal.ToString & "条记录，没有发现同向重复管段的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumReal.ToString & "条记录，一共发现" & WrongNum.ToString & "条同向重复管段，占" & Format((100 * WrongNum) / RecNumReal, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】同向重复管段的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Try
                        ' Lno is read as a 13-character prefix followed by two 5-character end
                        ' codes, at characters 14-18 and 19-23. BDH is the prefix plus the first
                        ' end code, and SDH is the prefix plus the second.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        CurRecordNum = 1
                        Do While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】反向重复管段的记录，请稍候...<" & CurRecordNum.ToString & ">"
                            PDH = objRd.Item("Lno")
                            BDH = Mid(PDH, 1, 18)
                            SDH = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)
                            ' Only the row whose first end sorts lower runs the lookup, so each
                            ' mirrored pair is counted once. Example with prefix P: the row
                            ' P0000100002 gives BDH=P00001 and SDH=P00002 and searches for
                            ' P0000200001. The mirror row has BDH greater than SDH and is skipped,
                            ' and a row with equal end codes is skipped as well.
                            If BDH < SDH Then
                                Dim MyDataAdapter1 As System.Data.OleDb.OleDbDataAdapter
                                Dim MyDataSet1 As DataSet
                                Dim RecNum1 As Long = 0
                                ' OLE DB binds the ? placeholders by position, not by the @p
                                ' names, so SDH must be added before BDH. Mid and + are evaluated
                                ' by the Jet/ACE SQL engine.
                                MyDataAdapter1 = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? And Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                                MyDataAdapter1.SelectCommand.Parameters.AddWithValue("@p1", SDH)
                                MyDataAdapter1.SelectCommand.Parameters.AddWithValue("@p2", BDH)
                                MyDataSet1 = New DataSet
                                RecNum1 = 0
                                MyDataAdapter1.Fill(MyDataSet1)
                                RecNum1 = MyDataSet1.Tables(0).Rows.Count
                                If RecNum1 > 0 Then
                                    WrongNum = WrongNum + 1
                                    If WrongNum = 1 Then
                                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                        Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbCrLf)
                                    End If
                                    ' The mirrored code is rebuilt as SDH followed by BDH's
                                    ' characters 14-18, that is prefix, second end, first end.
                                    Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "反向记录：" & SDH & Mid(BDH, 14, 5) & vbCrLf)
                                End If
                            End If
                            CurRecordNum = CurRecordNum + 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumReal.ToString & "条记录，没有发现反向重复管段的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumReal.ToString & "条记录，一共发现" & WrongNum.ToString & "条反向重复管段，占" & Format((100 * WrongNum) / RecNumReal, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】反向重复管段的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Try
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " ORDER BY Lno", Conn)
                        objRd = objCmd.ExecuteReader
                        WrongNum = 0
                        CurRecordNum = 1
                        Do While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查线表【" & TabNameStr & "】孤立管段的记录，请稍候...<" & CurRecordNum.ToString & ">"
                            PDH = objRd.Item("Lno")
                            BDH = Mid(PDH, 1, 18)
                            SDH = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)
                            Dim MyDataAdapter1 As System.Data.OleDb.OleDbDataAdapter
                            Dim MyDataSet1 As DataSet
                            Dim RecNum1 As Long = 0
                            ' The first query counts rows that have the start node BDH at either
                            ' end. The second counts rows that have the end node SDH at either
                            ' end. The current row always matches both on its own, because its
                            ' first 18 characters equal BDH and its prefix plus characters 19-23
                            ' equals SDH. Rows with a different prefix never match.
                            MyDataAdapter1 = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? Or Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                            MyDataAdapter1.SelectCommand.Parameters.AddWithValue("@p1", BDH)
                            MyDataAdapter1.SelectCommand.Parameters.AddWithValue("@p2", BDH)
                            MyDataSet1 = New DataSet
                            RecNum1 = 0
                            MyDataAdapter1.Fill(MyDataSet1)
                            RecNum1 = MyDataSet1.Tables(0).Rows.Count
                            Dim MyDataAdapter2 As System.Data.OleDb.OleDbDataAdapter
                            Dim MyDataSet2 As DataSet
                            Dim RecNum2 As Long = 0
                            MyDataAdapter2 = New OleDbDataAdapter("Select * From " & TabNameStr & " Where Mid(Lno,1,18)=? Or Mid(Lno,1,13)+Mid(Lno,19,5)=?", Conn)
                            MyDataAdapter2.SelectCommand.Parameters.AddWithValue("@p1", SDH)
                            MyDataAdapter2.SelectCommand.Parameters.AddWithValue("@p2", SDH)
                            MyDataSet2 = New DataSet
                            RecNum2 = 0
                            MyDataAdapter2.Fill(MyDataSet2)
                            RecNum2 = MyDataSet2.Tables(0).Rows.Count
                            ' A count of exactly 1 on both sides means no other segment shares
                            ' either end. A segment connected at only one end has a count above 1
                            ' there and is not reported. This pass runs two extra queries per row.
                            If RecNum1 = 1 And RecNum2 = 1 Then
                                WrongNum = WrongNum + 1
                                If WrongNum = 1 Then
                                    Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(WrongNum, "") & vbTab & PDH & vbCrLf)
                            End If
                            CurRecordNum = CurRecordNum + 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumReal.ToString & "条记录，没有发现孤立管段的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumReal.ToString & "条记录，一共发现" & WrongNum.ToString & "条孤立管段，占" & Format((100 * WrongNum) / RecNumReal, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】孤立管段的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' Two blank lines separate this table's sections from the next table.
                    Print(1, vbCrLf & vbCrLf)
                Case Else
            End Select
        Next i
        ' Closing file number 1 finishes the report file before the connection is released.
        FileClose(1)
        Conn.Close()
        Return True
    End Function

End Class
