Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks every selected point table for points with no links or an invalid flow direction, and
    ''' writes the results to a dated report beside the database. Returns False only when the
    ''' database cannot be opened.
    ''' </summary>
    Public Function ExamePipePSLX(ByVal NewFileStr As String) As Boolean
        '=================================================================================================
        Dim PipeFileNameStr, PipeFilePathStr As String
        ' PipeFileNameStr and PipeFilePathStr are filled from NewFileStr by ReturnFileName and
        ' ReturnFilePathStr below. Together they name the results folder 检查结果\<name>\<date>\ that
        ' this report goes into.
        PipeFileNameStr = "" : PipeFilePathStr = ""
        Dim FeaTableNameStr As String
        ' OutNum totals the links leaving the current point and InNum the links entering it, each
        ' summed over the _PIPE and _CONDUIT tables. Both are set back to zero for each point
        ' before its four count queries.
        Dim OutNum As Long : OutNum = 0
        Dim InNum As Long : InNum = 0
        ' PropTableNameStr holds the two-character prefix of the selected point table, which picks
        ' the matching _PIPE and _CONDUIT tables. FeaTableNameStr holds the type that chooses the
        ' check rule.
        Dim PropTableNameStr As String : PropTableNameStr = "" : FeaTableNameStr = ""
        '=================================================================================================
        PipeFileNameStr = ReturnFileName(NewFileStr)
        ' The folder and report paths below append 检查结果\ straight onto this path, with no
        ' separator added between them.
        PipeFilePathStr = ReturnFilePathStr(NewFileStr)
        '=================================================================================================
        ExameTimeStr = DateStr + " " + Now.Hour.ToString + "：" + Now.Minute.ToString + "：" + Now.Second.ToString
        ' Conn, objCmd, objRd, PDH, RecID, WrongFileNameStr and file number 1 are shared with the
        ' other check methods of this form, which reassign them. These checks therefore have to
        ' run one after another, never overlapping.
        Conn = New OleDb.OleDbConnection
        Try
            ' Jet 4.0 is tried first, then ACE 12.0. If neither opens the file, the method returns
            ' False before any folder or report is created.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close() : Return False
            End Try
        End Try
        '=================================================================================================
        Dim WrongNum As Long = 0
        Try
            ' MkDir throws when a folder already exists. Each failure retries from the next level
            ' down, and a failure at the dated level is ignored, so an existing dated folder is
            ' reused.
            MkDir(PipeFilePathStr + "检查结果\")
            MkDir(PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\")
            MkDir(PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\" + DateStr + "\")
        Catch
            Try
                MkDir(PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\")
                MkDir(PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\" + DateStr + "\")
            Catch
                Try
                    MkDir(PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\" + DateStr + "\")
                Catch
                End Try
            End Try
        End Try
        ' The 6. prefix and the time stamp in the name keep this report apart from the other
        ' checks' reports written into the same dated folder. They also keep it apart from earlier
        ' runs of this check on the same day.
        WrongFileNameStr = PipeFilePathStr + "检查结果\" + PipeFileNameStr + "\" + DateStr + "\【6.排水管道流向不合理的记录-" + ExameTimeStr + "】.TXT"
        ' Output mode creates the report or overwrites one of the same name. File number 1 stays
        ' open until all tables are done.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' The report opens with the run time, a title line and a separator. Each selected table's
        ' section then follows in list order.
        Print(1, "检查时间：" + Now.ToString + vbCrLf)
        Print(1, "排水管道流向不合理的记录：" + vbCrLf)
        Print(1, "======================================================================" + vbCrLf + vbCrLf)
        '===================================================================================
        Dim I As Integer
        ' Only tables in ListBoxSelect are checked, in list order. With an empty list, the report
        ' holds only its three header lines.
        For I = 0 To Me.ListBoxSelect.Items.Count - 1
            ' Both counters restart for every table, so counts and rates are per table.
            RecID = 1
            WrongNum = 0

            ' Upper-casing lets the Select Case below match names given in any case. The
            ' upper-case name is also what appears in the SQL and in the report.
            TabNameStr = ListBoxSelect.Items.Item(I).ToString.ToUpper()
            ' The table name is split as two leading characters, one separator, then the type. For
            ' example, "AB_MANHOLE" gives prefix "AB" and type "MANHOLE". Names of any other type
            ' produce no report lines.
            FeaTableNameStr = Mid(TabNameStr, 4)
            ' Mid is 1-based, so Mid(..., 1, 2) takes the first two characters. Mid(..., 4) takes
            ' everything from the fourth on, skipping the separator at position three.
            PropTableNameStr = Mid(TabNameStr, 1, 2)
            ' Each handled type counts links the same way but flags a different combination of
            ' OutNum and InNum. The other listed types fall through with nothing written, not even
            ' blank separator lines.
            Select Case FeaTableNameStr
                Case "MANHOLE", "POINT"
                    '==========================================================================================================
                    Try
                        ' All columns are read, but only Exp_No is used. objRd stays open while
                        ' the count queries run on the same Conn, which is why those queries use
                        ' their own command and reader variables.
                        objCmd = New OleDb.OleDbCommand("Select * From " + TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        Do While objRd.Read()
                            ' Lets the form repaint and handle input during a long table scan.
                            Application.DoEvents()
                            ' The label shows RecID, which at this point is the 1-based number of
                            ' the row being checked.
                            ToolStripStatusLabel2.Text = "正在检查<" + TabNameStr + ">排水管道流向不合理的记录，请稍候...【" + RecID.ToString + "】"
                            ' A Null Exp_No makes this cast throw. The outer Catch then ends this
                            ' table early and notes the error instead of its summary lines.
                            PDH = CType(objRd("Exp_No"), String)
                            '==========================================================================================================
                            OutNum = 0 : InNum = 0
                            Try
                                ' Matches rows whose first 18 characters of Lno equal the point
                                ' number, so OutNum counts lines that flow out of it. The pipe and
                                ' conduit tables share the two-character prefix of the point
                                ' table.
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax1  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,18)=?", Conn)
                                ' OleDb binds ? placeholders by position, so the parameter name
                                ' itself is not used. The point number is passed as a value rather
                                ' than pasted into the SQL text.
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                ' Each reader is closed before the variable is reused for the next
                                ' count query.
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax1")
                                objRd1.Close()
                            Catch
                            End Try
                            ' A failing count query, such as a missing _CONDUIT table, is ignored
                            ' and adds nothing. The point can then be reported as having no links.
                            Try
                                ' The conduit count is added to the same OutNum, so a point has an
                                ' outflow if either table holds a matching line.
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax2  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,18)=?", Conn)
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax2")
                                objRd1.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            Try
                                ' Matches rows whose Lno, with characters 14 to 18 removed, equals
                                ' the point number, so InNum counts lines that flow into it. For
                                ' example, an Lno of "ABCDEFGHIJKLM" + "00001" + "00002" gives
                                ' "ABCDEFGHIJKLM00002" here and "ABCDEFGHIJKLM00001" in the
                                ' outflow query.
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax3  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax3")
                                objRd2.Close()
                            Catch
                            End Try
                            Try
                                ' InNum likewise sums pipe and conduit matches. For example, two
                                ' pipes and one conduit ending at a point give InNum 3.
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax4  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax4")
                                objRd2.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            If OutNum = 0 And InNum = 0 Then
                                ' Reached when no pipe or conduit line starts or ends at this
                                ' point, which also happens when every count query failed.
                                WrongNum += 1
                                ' The table header is written only before the first error, so a
                                ' table with no errors gets only its summary line.
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    ' The heading carries the upper-cased table name in 【】, and
                                    ' the faulty points follow, numbered from 1.
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                ' Format with an empty pattern writes the running error number as
                                ' a plain integer.
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " & IIf(FeaTableNameStr = "MANHOLE", "检查井", "管线点") & "没有连线记录" + vbCrLf)
                            ElseIf OutNum = 0 And InNum > 1 Then
                                ' Reached when OutNum is 0 and InNum is at least 2. InNum 3 prints
                                ' "流入3次，没有流出", while InNum 1 with no outflow matches neither
                                ' branch and is not counted as an error.
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                ' IIf evaluates both labels and picks 检查井 for MANHOLE tables and
                                ' 管线点 for POINT tables, as in the no-link message above.
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " & IIf(FeaTableNameStr = "MANHOLE", "检查井", "管线点") & "流入" + InNum.ToString + "次，没有流出" + vbCrLf)
                            End If
                            ' RecID rises for every row read, with or without an error, so after
                            ' the loop RecID - 1 is the number of points checked.
                            RecID = RecID + 1
                        Loop : objRd.Close()
                        ' This blank line separates the listed errors, if any, from the summary
                        ' line.
                        Print(1, vbCrLf) '出空白行
                        If WrongNum <= 0 Then
                            ' A table with no rows reaches here with RecID still 1 and reports 0
                            ' records checked.
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，排水流向没有错误。" + vbCrLf)
                        Else
                            ' The rate is 100 * errors / records read, e.g. 3 of 120 gives "2.50".
                            ' This branch needs WrongNum ≥ 1, so RecID - 1 is never zero here.
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，一共发现" + WrongNum.ToString + "条记录排水流向错误，占" + Format(100 * WrongNum / (RecID - 1), "#0.00") + "%。" + vbCrLf)
                        End If
                    Catch
                        ' Any failure in the scan lands here, including a missing point table or a
                        ' Null point number. Lines already printed for this table stay in the
                        ' report, and the table name and the current reader are handed to
                        ' PrintExameError.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' The blank lines are written even when the table query fails, keeping tables
                    ' separated in the report.
                    Print(1, vbCrLf + vbCrLf)       '出空白行
                    '==========================================================================================================
                Case "COMB"
                    ' Rain inlet tables use the same four counts, but any inflow without an
                    ' outflow is flagged, not only two or more.
                    Try
                        objCmd = New OleDb.OleDbCommand("Select * From " + TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        Do While objRd.Read()
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查<" + TabNameStr + ">排水管道流向不合理的记录，请稍候...【" + RecID.ToString + "】"
                            ' As above, a Null Exp_No makes this cast throw, ending the table's
                            ' scan in the Catch below.
                            PDH = CType(objRd("Exp_No"), String)
                            '==========================================================================================================
                            OutNum = 0 : InNum = 0
                            Try
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax1  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,18)=?", Conn)
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax1")
                                objRd1.Close()
                            Catch
                            End Try
                            Try
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax2  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,18)=?", Conn)
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax2")
                                objRd1.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            Try
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax3  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax3")
                                objRd2.Close()
                            Catch
                            End Try
                            Try
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax4  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax4")
                                objRd2.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            If OutNum = 0 And InNum = 0 Then
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " + "雨水口没有连线记录" + vbCrLf)
                            ElseIf OutNum = 0 And InNum > 0 Then
                                ' Reached when OutNum is 0 and InNum is 1 or more. For example,
                                ' InNum 1 is listed here, whereas the same counts on a MANHOLE row
                                ' pass.
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                ' An inlet with at least one outflow passes, whatever its inflow
                                ' count.
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " + "雨水口不是起始点，且无下游管" + vbCrLf)
                            End If
                            RecID = RecID + 1
                        Loop : objRd.Close()
                        Print(1, vbCrLf) '出空白行
                        If WrongNum <= 0 Then
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，排水流向没有错误。" + vbCrLf)
                        Else
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，一共发现" + WrongNum.ToString + "条记录排水流向错误，占" + Format(100 * WrongNum / (RecID - 1), "#0.00") + "%。" + vbCrLf)
                        End If
                    Catch
                        ' Handled as for MANHOLE and POINT tables. Rows already listed remain, and
                        ' the summary line is not written.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf + vbCrLf)       '出空白行
                    '==========================================================================================================
                Case "OUTFALL"
                    ' Outfall tables turn the rule around: an outfall with lines leaving it is
                    ' flagged when none enter it.
                    Try
                        objCmd = New OleDb.OleDbCommand("Select * From " + TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        Do While objRd.Read()
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查<" + TabNameStr + ">排水管道流向不合理的记录，请稍候...【" + RecID.ToString + "】"
                            PDH = CType(objRd("Exp_No"), String)
                            '==========================================================================================================
                            OutNum = 0 : InNum = 0
                            Try
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax1  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,18)=?", Conn)
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax1")
                                objRd1.Close()
                            Catch
                            End Try
                            Try
                                objCmd1 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax2  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,18)=?", Conn)
                                objCmd1.Parameters.AddWithValue("@PDH", PDH)
                                objRd1 = objCmd1.ExecuteReader
                                If objRd1.Read = True Then OutNum += objRd1("RecNumMax2")
                                objRd1.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            Try
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax3  From " + PropTableNameStr + "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax3")
                                objRd2.Close()
                            Catch
                            End Try
                            Try
                                objCmd2 = New OleDb.OleDbCommand("Select Count(*) as RecNumMax4  From " + PropTableNameStr + "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?", Conn)
                                objCmd2.Parameters.AddWithValue("@PDH", PDH)
                                objRd2 = objCmd2.ExecuteReader
                                If objRd2.Read = True Then InNum += objRd2("RecNumMax4")
                                objRd2.Close()
                            Catch
                            End Try
                            '==========================================================================================================
                            If OutNum = 0 And InNum = 0 Then
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " + "排放口没有连线记录" + vbCrLf)
                            ElseIf OutNum > 0 And InNum = 0 Then
                                ' Reached when OutNum is above 0 and InNum is 0, for example
                                ' OutNum 2 and InNum 0. OutNum 2 with InNum 1 matches neither
                                ' branch and passes, as does any outfall with inflow only.
                                WrongNum += 1
                                If WrongNum = 1 Then
                                    Print(1, "======================================================================" + vbCrLf)
                                    Print(1, "【" & TabNameStr & "】" + "管道流向不合理的记录如下：" + vbCrLf)
                                End If
                                Print(1, Format(WrongNum, "") + "," + vbTab + PDH + "  " + "排放口不是终止点，且有下游" + vbCrLf)
                            End If
                            ' As for the other types, this row count becomes the divisor of the
                            ' error rate in the summary.
                            RecID = RecID + 1
                        Loop : objRd.Close()
                        Print(1, vbCrLf) '出空白行
                        If WrongNum <= 0 Then
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，排水流向没有错误。" + vbCrLf)
                        Else
                            Print(1, "检查" + "<" + TabNameStr + ">" + (RecID - 1).ToString + "条记录，一共发现" + WrongNum.ToString + "条记录排水流向错误，占" + Format(100 * WrongNum / (RecID - 1), "#0.00") + "%。" + vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf + vbCrLf)       '出空白行
                    '==========================================================================================================
                Case "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "FLOOD", "DISCHARGER"
                    ' 这里不做检查了
            End Select
        Next
        ' The report is closed only after every selected table has been handled, so it holds all
        ' their sections in list order.
        FileClose(1)
        '==========================================================================================================
        Conn.Close()
        ' True is returned whenever the database opened, even if every table's scan failed.
        Return True
        '=================================================================================================
    End Function
End Class
'-----------------------------------------------------------------------------------------------------------------------------
