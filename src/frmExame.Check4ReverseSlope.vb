' Checks drainage pipe tables in an Access database and writes the findings to a text report. It
' opens the database, creates a dated results folder and opens the report as file number 1. For
' each selected pipe or conduit table it makes two passes. The first compares each pipe's start
' and end depth and elevation against the ground height of the matching point in the 坐标 table. The
' second lists pipes whose outlet elevation exceeds the inlet elevation by at least PipeBGMin. It
' returns False only when neither OLE DB provider can open the file.
Imports System.Data.OleDb
Imports System.Math


Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------------
    Public Function ExamePipePSDP(ByVal NewFileStr As String, ByVal PipeBGMin As Double) As Boolean
        Dim FileNaneStr As String = ""
        Dim FilePathStr As String = ""
        Dim PSDEPTH As Double = 0
        Dim MaxRecordNum As Long = 0
        Dim CurRecordNum As Long = 0
        Dim TabNameStr As String
        Dim WrongStr As String = ""
        Dim RecordNum As Long = 0
        Dim PEDD As Double = 0
        Dim PSDD As Double = 0
        Dim PED0 As Double = 0
        Dim PSHigh0 As Double = 0
        Dim PEHigh0 As Double = 0

        TabNameStr = ""
        FileNaneStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)
        ' Full-width colons are used instead of ":" so that this time string can be part of the
        ' report file name, which Windows would reject with an ASCII colon.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        Conn = New OleDbConnection
        ' The Jet 4.0 provider is tried first and the ACE 12.0 provider second, so both older and
        ' newer Access formats open; if both fail, the function returns False before any report is
        ' created.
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

        RecordNum = 0
        ' Each level of the folder chain is created in turn. If an outer folder already exists,
        ' MkDir throws, and the next nested Try creates only the deeper levels. Errors from the
        ' last level are ignored, so an existing dated folder is reused.
        Try
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & FileNaneStr & "\")
            MkDir(FilePathStr & "检查结果\" & FileNaneStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePathStr & "检查结果\" & FileNaneStr & "\")
                MkDir(FilePathStr & "检查结果\" & FileNaneStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePathStr & "检查结果\" & FileNaneStr & "\" & DateStr & "\")
                Catch

                End Try
            End Try
        End Try

        WrongFileNameStr = FilePathStr & "检查结果\" & FileNaneStr & "\" & DateStr & "\【4.排水倒坡记录" & "-" & ExameTimeStr & "】.TXT"

        ' File number 1 is opened for output, replacing any report with the same name, and it
        ' stays open until every table has been written.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write, OpenShare.Default, -1)
        Print(1, "检查时间：" & Now.ToString & vbNewLine)
        Print(1, "排水倒坡检查允许最大上限：" & Format(PipeBGMin, "#0.0") & "米" & vbNewLine)
        Print(1, "===========================================================================================" & vbNewLine & vbNewLine)
        For i As Integer = 0 To (Me.ListBoxSelect.Items.Count - 1) Step 1
            TabNameStr = Me.ListBoxSelect.Items.Item(i).ToString.ToUpper
            ' Mid from position 4 drops a three-character prefix, so a name such as "YS_PIPE"
            ' matches "PIPE"; other tables in the list are skipped entirely.
            If Mid(TabNameStr, 4) = "PIPE" Or Mid(TabNameStr, 4) = "CONDUIT" Then
                Try
                    ' MaxRecordNum is used only for the progress text and the closing percentage.
                    ' If this count query fails, it keeps the value from the previous table.
                    objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                    objRd = objCmd.ExecuteReader
                    If objRd.Read Then
                        MaxRecordNum = objRd("RecNumMax")
                    End If
                    objRd.Close()
                Catch

                End Try
                ' RecordNum counts problem rows per table, so the first-pass section header is
                ' printed only once a mismatch appears.
                RecordNum = 0
                Try
                    Dim objCmdPipe As New OleDbCommand("Select * From " & TabNameStr & " Order By Lno", Conn)
                    Dim objRdPipe As OleDbDataReader
                    objRdPipe = objCmdPipe.ExecuteReader
                    CurRecordNum = 0
                    While objRdPipe.Read
                        CurRecordNum = CurRecordNum + 1
                        ' DoEvents lets the status label repaint during long tables, and the
                        ' counter is shown as total/current.
                        Application.DoEvents()
                        Me.ToolStripStatusLabel2.Text = "正在检查排水管道<" & TabNameStr & ">倒坡记录，请稍候...【" & MaxRecordNum.ToString & "/" & CurRecordNum.ToString & "】"
                        PDH = objRdPipe("Lno")
                        ' The start point key is the first 18 characters of Lno. The end point key
                        ' is the first 13 characters followed by characters 19–23, so the two ends
                        ' share a 13-character prefix.
                        BDH = Mid(PDH, 1, 18)
                        SDH = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)
                        ' Any field that is missing or cannot be converted is read as 0, so the
                        ' consistency check below still runs and simply reports a mismatch.
                        Try
                            PSDEPTH = objRdPipe("S_Deep")
                        Catch
                            PSDEPTH = 0
                        End Try
                        Try
                            PSDD = objRdPipe("In_Elev")
                        Catch
                            PSDD = 0
                        End Try

                        Try
                            PED0 = objRdPipe("E_Deep")
                        Catch
                            PED0 = 0
                        End Try
                        Try
                            PEDD = objRdPipe("Out_Elev")
                        Catch
                            PEDD = 0
                        End Try

                        WrongStr = ""
                        Try
                            Dim objCmdCoord As New OleDbCommand("Select * From 坐标 Where Exp_No=?", Conn)
                            objCmdCoord.Parameters.AddWithValue("@Exp_No", BDH)
                            Dim objRdCoord As OleDbDataReader
                            objRdCoord = objCmdCoord.ExecuteReader
                            If objRdCoord.Read Then

                                Try
                                    PSHigh0 = objRdCoord("High")
                                Catch
                                    PSHigh0 = 0
                                End Try
                                ' Ground height should equal depth plus invert elevation. For
                                ' example, High 12.50, S_Deep 1.20 and In_Elev 11.30 give 0 and
                                ' pass, while In_Elev 11.28 gives 0.02 and is flagged.
                                If Abs(PSHigh0 - PSDEPTH - PSDD) >= 0.01 Then WrongStr = "起点的埋深、标高和地面坐标计算有误"
                            Else
                                WrongStr = "起点无坐标记录"
                            End If
                            objRdCoord.Close()
                        Catch
                            WrongStr = "起点坐标检查出错：" & Err.Description
                        End Try

                        Try

                            Dim objCmdCoord As New OleDbCommand("Select * From 坐标 Where Exp_No=?", Conn)
                            objCmdCoord.Parameters.AddWithValue("@Exp_No", SDH)
                            Dim objRdCoord As OleDbDataReader
                            objRdCoord = objCmdCoord.ExecuteReader

                            If objRdCoord.Read Then

                                Try
                                    PEHigh0 = objRdCoord("High")
                                Catch
                                    PEHigh0 = 0
                                End Try
                                ' End-point messages are appended after any start-point message,
                                ' separated by a comma, so one report line can carry both
                                ' problems.
                                If Abs(PEHigh0 - PED0 - PEDD) >= 0.01 Then WrongStr = (IIf(WrongStr = "", "", WrongStr & ",")) & "终点的埋深、标高和地面坐标计算有误"
                            Else
                                WrongStr = (IIf(WrongStr = "", "", WrongStr & ",")) & "终点无坐标记录"
                            End If
                            objRdCoord.Close()
                        Catch
                            WrongStr = (IIf(WrongStr = "", "", WrongStr & ",")) & "终点坐标检查出错：" & Err.Description
                        End Try

                        If WrongStr <> "" Then
                            RecordNum = RecordNum + 1
                            If RecordNum = 1 Then
                                Print(1, "===========================================================================================" & vbNewLine)
                                Print(1, "===========================核对<" & TabNameStr & ">坐标、埋深、管底高程===============================" & vbNewLine)
                            End If
                            ' Each flagged pipe is written as a running number, the full Lno, and
                            ' the joined messages, separated by tabs.
                            Print(1, Format(RecordNum, "") & ChrW(9) & PDH & ChrW(9) & ChrW(9) & WrongStr & vbNewLine)
                        End If

                    End While
                    objRdPipe.Close()
                    Print(1, vbNewLine)

                Catch

                End Try
                ' RecordNum is reset so that it now counts reverse-slope rows, and that count
                ' drives the summary below.
                RecordNum = 0
                Try
                    ' A row is selected when Out_Elev minus In_Elev is at least PipeBGMin. For
                    ' example, In_Elev 10.00 and Out_Elev 10.20 with a limit of 0.1 give a
                    ' difference of 0.20 and are listed.
                    objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where (Out_Elev-In_Elev)>=" & Format(PipeBGMin, "") & " Order By Lno", Conn)
                    objRd = objCmd.ExecuteReader
                    Print(1, "===============================<" & TabNameStr & ">管道倒坡记录=======================================" & vbNewLine)
                    Do While objRd.Read
                        Application.DoEvents()
                        Me.ToolStripStatusLabel2.Text = "正在提取排水管道倒坡记录，请稍候...【" & TabNameStr & "】"
                        RecordNum = RecordNum + 1

                        ' The value in brackets is In_Elev minus Out_Elev, so listed rows show a
                        ' difference that is zero or negative.
                        Print(1, Format(RecordNum, "") & ChrW(9) & objRd("Lno") & ChrW(9) & ChrW(9) & objRd("In_Elev").ToString & "→" & objRd("Out_Elev").ToString & "(" & (objRd("In_Elev") - objRd("Out_Elev")).ToString & ")" & vbNewLine)

                    Loop
                    objRd.Close()
                    Print(1, vbNewLine)
                Catch

                End Try
                If RecordNum <= 0 Then
                    Print(1, "检查" & MaxRecordNum.ToString & "条记录，没有发现倒坡记录。" & vbNewLine)
                Else
                    ' The percentage is the reverse-slope rows over the table's row count. For
                    ' example, 3 of 120 is printed as 2.50%.
                    Print(1, "检查" & MaxRecordNum.ToString & "条记录，一共发现" & RecordNum.ToString & "条记录倒坡，占" & Format(100 * RecordNum / MaxRecordNum, "#0.00") & "%。" & vbNewLine)
                End If
                Print(1, vbNewLine & vbNewLine)
            End If

        Next
        ' The report is closed only after all tables are done, and True is returned even if
        ' individual table queries failed silently.
        FileClose(1)

        Conn.Close()
        Return True

    End Function

End Class
