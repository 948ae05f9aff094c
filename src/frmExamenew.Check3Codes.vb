' Checks the coding of drainage records in an Access database and writes the results to a
' timestamped text report in a results folder next to the database. The database is opened with
' the Jet provider, falling back to ACE; if neither opens it, the function returns False. It then
' makes two passes over the tables selected in ListBoxSelect: point tables read from Exp_No and
' must be 18 characters long, and line tables read from Lno and must be 23. Each code is tested
' for a two-character type prefix, a year in characters 3–6 and a street code in characters 7–11.
' Conn, objCmd, objRd, TabNameStr, PDH, RecID, ExameTimeStr, WrongFileNameStr and DateStr are
' shared with the rest of the form.
Imports System.Data.OleDb

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    Public Function ExamePipePSBM(ByVal NewFileStr As String) As Boolean
        Dim TableName As String = ""
        Dim FileNameStr As String = ""
        Dim FilePathStr As String = ""
        Dim ErrRecCount As Long = 0
        Dim ExameCode As String = ""
        ' Comma-separated list of accepted five-character street codes, searched with characters
        ' 7–11 of every code in both passes.
        Dim StreetStr As String
        StreetStr = ","
        StreetStr = StreetStr + "03001,03002,03003,03004,03005,03006,03007,03008,03009,03010,"
        StreetStr = StreetStr + "04001,04002,04004,04005,04006,04007,04008,04009,04010,04011,"
        StreetStr = StreetStr + "05001,05002,05003,05005,05006,05007,05008,05009,"
        StreetStr = StreetStr + "06017,06018,06019,06020,06021,06022,06023,06024,06025,06026,06027,06028,06029,06030,06031,06032,"
        StreetStr = StreetStr + "07003,07006,07009,07010,07011,07012,07013,07014,07015,07016,07017,07018,07020,"
        StreetStr = StreetStr + "08001,08002,08003,08004,"
        StreetStr = StreetStr + "09001,09002,09003,09004,09005,09006,"
        StreetStr = StreetStr + "10001,10002,10002,10003,10004,10005,10006,"

        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)
        ExameTimeStr = DateStr + " " + Now.Hour.ToString + "：" + Now.Minute.ToString + "：" + Now.Second.ToString

        Conn = New OleDbConnection()
        Try
            ' Jet 4.0 is tried first. If it cannot open the file, for example an .accdb, ACE 12.0
            ' is tried on the same path.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' When both providers fail, the connection is closed and False is returned before
                ' any folder or report is created.
                Conn.Close()
                ExamePipePSBM = False
                Exit Function
            End Try
        End Try


        ErrRecCount = 0

        ' MkDir raises an error if the folder already exists, so each fallback starts one level
        ' deeper. On a second run on the same day all three levels exist, every attempt fails, and
        ' the innermost Catch ignores it.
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

        ' The time in the name gives each run its own report file instead of overwriting an
        ' earlier one.
        WrongFileNameStr = FilePathStr + "检查结果\" + FileNameStr + "\" + DateStr + "\【3.检查排水编码-" + ExameTimeStr + "】.TXT"
        ' File number 1 stays open across both passes until FileClose at the end. Every Print(1,
        ' ...) in this function writes to it.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" + Now.ToString + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)
        Print(1, "一、排水管点编码问题" + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)

        '检查排水管点问题

        For I As Integer = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items.Item(I).ToString.ToUpper
            ' The first three characters of the table name are dropped. The remainder must be a
            ' whole entry of the point table list, and the first two characters must match the
            ' code's type prefix.
            TableName = Mid(TabNameStr, 4)
            If ",MANHOLE,COMB,OUTFALL,POINT,WEIR,GATE,VALVE,PUMPSTATION,RETENTION,WWTP,STP,RIVERNODE,FLOOD,DISCHARGER,".Contains("," + TableName + ",") Then
                ' Any error in a table, such as a missing Exp_No field, abandons that table's
                ' remaining records and its summary, with a note of the error. The loop then
                ' moves on to the next table.
                Try
                    ErrRecCount = 0
                    ' The table name is bracketed so names with unusual characters still form a
                    ' valid query.
                    objCmd = New OleDbCommand("Select * From [" + TabNameStr + "]", Conn)
                    objRd = objCmd.ExecuteReader

                    ' RecID starts at 1 and is incremented after each record, so RecID - 1 is the
                    ' number of records read.
                    RecID = 1
                    While objRd.Read()
                        ' DoEvents lets the status label repaint and the form stay responsive
                        ' during long tables.
                        Application.DoEvents()
                        ToolStripStatusLabel2.Text = "正在检查【" + TabNameStr + "】排水管点编码问题，请稍候...<" + RecID.ToString + ">"
                        PDH = objRd("Exp_No")

                        ExameCode = ""
                        ' Mid is 1-based. For a table named "ABXMANHOLE", the code must start with
                        ' "AB".
                        If Mid(PDH, 1, 2) <> Mid(TabNameStr, 1, 2) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "排水管点表名称和管点编码类型不符"
                        End If
                        ' Val reads only leading digits, so "20x1" gives 20 and a non-numeric year
                        ' gives 0, and both are reported as year errors.
                        If (Val(Mid(PDH, 3, 4)) < 2000) Or (Val(Mid(PDH, 3, 4)) > 2050) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "年份【" & Mid(PDH, 3, 4) & "】错误"
                        End If

                        ' The tests are independent, so one code can collect several messages,
                        ' joined by commas in the order they are tested.
                        If Not StreetStr.Contains(Mid(PDH, 7, 5)) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "街道代码【" & Mid(PDH, 7, 5) & "】不存在"
                        End If

                        If PDH.Length <> 18 Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "编码位数【" & PDH.Length.ToString & "】不正确，应为18位"
                        End If

                        If ExameCode <> "" Then
                            ErrRecCount = ErrRecCount + 1
                            ' The table heading is printed only before the first error. Tables
                            ' without errors get their heading in the ErrRecCount <= 0 branch.
                            If ErrRecCount = 1 Then
                                Print(1, "----------------------------------------------------------------------" + vbCrLf)
                                Print(1, "【" + TabNameStr + "】排水管点编码问题如下：" + vbCrLf)
                            End If
                            ' Each report line is the error counter, the code and the messages,
                            ' separated by tabs.
                            ExameCode = PDH + vbTab + ExameCode
                            Print(1, Format(ErrRecCount, "") + vbTab + ExameCode + vbCrLf)
                        End If

                        RecID = RecID + 1

                    End While
                    objRd.Close()
                    ' After the records, a table with no errors gets its heading and a clean
                    ' summary. A table with errors gets a count and percentage.
                    Print(1, vbCrLf)
                    If ErrRecCount <= 0 Then
                        Print(1, "----------------------------------------------------------------------" + vbCrLf)
                        Print(1, "【" + TabNameStr + "】排水管点编码问题如下：" + vbCrLf + vbCrLf)
                        Print(1, "检查" + (RecID - 1).ToString + "条记录，没有发现编码错误的记录！" + vbCrLf)
                    Else
                        ' ErrRecCount > 0 means at least one record was read, so RecID - 1 is never zero
                        ' here. For example, 3 errors in 120 records gives 2.50%.
                        Print(1, "检查" + (RecID - 1).ToString + "条记录，一共发现" + ErrRecCount.ToString + "条记录编码错误，占" + Format(100 * ErrRecCount / (RecID - 1), "#0.00") + "%。" + vbCrLf)
                    End If

                Catch
                    Call PrintExameError(TabNameStr, objRd)
                End Try
                Print(1, vbCrLf + vbCrLf)
            End If
        Next I

        ' The second section repeats the same checks for line tables.
        Print(1, vbCrLf + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)
        Print(1, "二、排水管线编码问题" + vbCrLf)
        Print(1, "======================================================================" + vbCrLf)

        '检查排水管线问题
        For I As Integer = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items.Item(I).ToString.ToUpper
            TableName = Mid(TabNameStr, 4)
            ' Only these three line table types are checked. Their name is again taken from the
            ' fourth character onward.
            If ",PIPE,CONDUIT,RIVER,".Contains("," + TableName + ",") Then
                ' As with points, an error here skips the rest of this table and notes the error
                ' instead of its summary.
                Try
                    ErrRecCount = 0
                    objCmd = New OleDbCommand("Select * From [" + TabNameStr + "]", Conn)
                    objRd = objCmd.ExecuteReader

                    RecID = 1
                    While objRd.Read()
                        Application.DoEvents()
                        ToolStripStatusLabel2.Text = "正在检查【" + TabNameStr + "】排水管线编码问题，请稍候...<" + RecID.ToString + ">"
                        ' Line codes come from the Lno field instead of Exp_No.
                        PDH = objRd("Lno")

                        ExameCode = ""
                        If Mid(PDH, 1, 2) <> Mid(TabNameStr, 1, 2) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "排水管线表名称和管线编码类型不符"
                        End If
                        If (Val(Mid(PDH, 3, 4)) < 2000) Or (Val(Mid(PDH, 3, 4)) > 2050) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "年份【" & Mid(PDH, 3, 4) & "】错误"
                        End If

                        If Not StreetStr.Contains(Mid(PDH, 7, 5)) Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "街道代码【" & Mid(PDH, 7, 5) & "】不存在"
                        End If

                        ' Line codes must be 23 characters long, against 18 for point codes.
                        If PDH.Length <> 23 Then
                            ExameCode = IIf(ExameCode = "", "", ExameCode + ",") & "编码位数【" & PDH.Length.ToString & "】不正确，应为23位"
                        End If

                        If ExameCode <> "" Then
                            ErrRecCount = ErrRecCount + 1
                            If ErrRecCount = 1 Then
                                Print(1, "----------------------------------------------------------------------" + vbCrLf)
                                Print(1, "【" + TabNameStr + "】排水管线编码问题如下：" + vbCrLf)
                            End If
                            ExameCode = PDH + vbTab + ExameCode
                            Print(1, Format(ErrRecCount, "") + vbTab + ExameCode + vbCrLf)
                        End If

                        RecID = RecID + 1

                    End While
                    objRd.Close()
                    Print(1, vbCrLf)
                    If ErrRecCount <= 0 Then
                        Print(1, "----------------------------------------------------------------------" + vbCrLf)
                        Print(1, "【" + TabNameStr + "】排水管线编码问题如下：" + vbCrLf + vbCrLf)
                        Print(1, "检查" + (RecID - 1).ToString + "条记录，没有发现编码错误的记录！" + vbCrLf)
                    Else
                        ' For example, 5 errors in 40 records gives 12.50%.
                        Print(1, "检查" + (RecID - 1).ToString + "条记录，一共发现" + ErrRecCount.ToString + "条记录编码错误，占" + Format(100 * ErrRecCount / (RecID - 1), "#0.00") + "%。" + vbCrLf)
                    End If

                Catch
                    Call PrintExameError(TabNameStr, objRd)
                End Try
                ' Line tables are separated by one blank line, where point tables use two.
                Print(1, vbCrLf)
            End If
        Next I

        ' Errors inside a table are caught in its loop, so the report and the connection are both
        ' closed here after both passes.
        FileClose(1)
        Conn.Close()
        ' True means the checks ran to the end, not that every code was valid. Code errors are
        ' listed only in the report.
        ExamePipePSBM = True
    End Function

End Class
