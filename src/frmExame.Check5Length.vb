Imports System.Data.OleDb
Imports System.Math


Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    '--------------------------------------------------------------------------------------
    ''' <summary>
    ''' Checks the PIPE and CONDUIT tables chosen in ListBoxSelect: each pipe's length against the
    ''' plane distance of its end points in 坐标, then the pipes at or above PipeLenMax (超长) and
    ''' at or below PipeLenMin (超短). Returns False, with no report, when neither provider opens
    ''' the file.
    ''' </summary>
    Public Function ExamePipePSLength(ByVal NewFileStr As String, ByVal PipeLenMax As Double, ByVal PipeLenMin As Double) As Boolean
        Dim FileNameStr As String = ""
        Dim FilePathStr As String = ""
        Dim PipeLen As Double = 0
        Dim MaxRecordNum As Long = 0
        Dim CurRecordNum As Long = 0
        Dim TabNameStr As String
        Dim WrongStr As String = ""
        Dim RecordNum As Long = 0
        ' Index 0 is the start point, 1 the end point.
        Dim PointNo As String() = New String(1) {}
        Dim PointWord As String() = {"起点", "终点"}
        Dim PX As Double() = New Double(1) {}
        Dim PY As Double() = New Double(1) {}
        Dim PFind As Boolean() = New Boolean(1) {}
        Dim LimitWord As String() = {"超长", "超短"}
        Dim LimitSql As String() = {">=", "<="}
        Dim LimitValue As Double() = {PipeLenMax, PipeLenMin}

        TabNameStr = ""
        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        Conn = New OleDbConnection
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

        Try
            ' MkDir throws when a folder already exists, so the nested Try blocks create only the
            ' missing levels of 检查结果\file name\date.
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & FileNameStr & "\")
            MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePathStr & "检查结果\" & FileNameStr & "\")
                MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\")
                Catch

                End Try
            End Try
        End Try

        WrongFileNameStr = FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【5.排水管道超长、超短记录" & "-" & ExameTimeStr & "】.TXT"

        ' File number 1 is used by every Print call below until FileClose. Output mode creates the
        ' report or truncates an existing one.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write, OpenShare.Default, -1)
        Print(1, "检查时间：" & Now.ToString & vbNewLine)
        Print(1, "排水管道超长范围：≥" & Format(PipeLenMax, "#0.0") & "米，超短范围：≤" & Format(PipeLenMin, "#0.0") & "米" & vbNewLine)
        Print(1, "===========================================================================================" & vbNewLine & vbNewLine)
        For i As Integer = 0 To (Me.ListBoxSelect.Items.Count - 1) Step 1
            TabNameStr = Me.ListBoxSelect.Items.Item(i).ToString.ToUpper
            ' Only layers whose name from character 4 on is PIPE or CONDUIT are checked. For
            ' example, "YS_PIPE" gives "PIPE", and all other layers are skipped.
            If Mid(TabNameStr, 4) = "PIPE" Or Mid(TabNameStr, 4) = "CONDUIT" Then
                Try
                    ' This count drives the progress text and is the denominator of both
                    ' percentages. If the query throws, MaxRecordNum keeps the value from the
                    ' previous checked table, or 0 for the first.
                    objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                    objRd = objCmd.ExecuteReader
                    If objRd.Read Then
                        MaxRecordNum = objRd("RecNumMax")
                    End If
                    objRd.Close()
                Catch

                End Try
                RecordNum = 0
                Try
                    Dim objCmdPipe As New OleDbCommand("Select * From " & TabNameStr & " Order By Lno", Conn)
                    Dim objRdPipe As OleDbDataReader
                    objRdPipe = objCmdPipe.ExecuteReader
                    CurRecordNum = 0
                    While objRdPipe.Read
                        CurRecordNum = CurRecordNum + 1
                        Application.DoEvents()
                        Me.ToolStripStatusLabel2.Text = "正在检查排水管道<" & TabNameStr & ">长度记录，请稍候...【" & MaxRecordNum.ToString & "/" & CurRecordNum.ToString & "】"
                        PDH = objRdPipe("Lno")
                        ' The start point is the first 18 characters of Lno.
                        PointNo(0) = Mid(PDH, 1, 18)
                        ' The end point is the shared first 13 characters plus up to 5 characters
                        ' from character 19. For example, a 23-character Lno gives characters 1-13
                        ' followed by characters 19-23.
                        PointNo(1) = Mid(PDH, 1, 13) & Mid(PDH, 19, 5)
                        Try
                            ' A null or non-numeric PipeLength becomes 0. When both points have
                            ' coordinates that are not the same, the distance test then reports
                            ' the pipe.
                            PipeLen = objRdPipe("PipeLength")
                        Catch
                            PipeLen = 0
                        End Try

                        ' WrongStr collects the messages for this pipe only. An empty string means
                        ' the pipe passes.
                        WrongStr = ""
                        For p As Integer = 0 To 1
                            PFind(p) = False
                            Try
                                ' Only the first row returned for each point number is used.
                                Dim objCmdCoord As New OleDbCommand("Select * From 坐标 Where Exp_No=?", Conn)
                                objCmdCoord.Parameters.AddWithValue("@Exp_No", PointNo(p))
                                Dim objRdCoord As OleDbDataReader
                                objRdCoord = objCmdCoord.ExecuteReader
                                If objRdCoord.Read Then
                                    PFind(p) = True
                                    Try
                                        PX(p) = objRdCoord("X")
                                        PY(p) = objRdCoord("Y")
                                    Catch
                                        ' A coordinate row with an unreadable X or Y still counts
                                        ' as found, with the point placed at (0, 0).
                                        PX(p) = 0
                                        PY(p) = 0
                                    End Try
                                Else
                                    ' Messages are joined with commas. For example, when both
                                    ' points are missing, the text is "起点无坐标记录,终点无坐标记录".
                                    WrongStr = (IIf(WrongStr = "", "", WrongStr & ",")) & PointWord(p) & "无坐标记录"
                                End If
                                objRdCoord.Close()
                            Catch
                                WrongStr = (IIf(WrongStr = "", "", WrongStr & ",")) & PointWord(p) & "坐标检查出错：" & Err.Description
                            End Try
                        Next p

                        ' The pipe length must equal the plane distance of its two points within
                        ' 0.01, the tolerance of the height check.
                        If PFind(0) And PFind(1) Then
                            ' For example, points (0,0) and (3,4) are 5 apart. A length of 5.004
                            ' differs by 0.004 and passes, while 5.02 is reported. This assignment
                            ' replaces the whole message, which runs only when both points were
                            ' found.
                            If Abs(Sqrt((PX(1) - PX(0)) ^ 2 + (PY(1) - PY(0)) ^ 2) - PipeLen) >= 0.01 Then WrongStr = "管道长度与起终点坐标计算有误"
                        End If

                        If WrongStr <> "" Then
                            RecordNum = RecordNum + 1
                            ' The table header is written only before the first reported pipe, so
                            ' a table with no mismatches gets no header here.
                            If RecordNum = 1 Then
                                Print(1, "===========================================================================================" & vbNewLine)
                                Print(1, "===========================核对<" & TabNameStr & ">坐标、管道长度===============================" & vbNewLine)
                            End If
                            ' Format with an empty pattern writes the plain sequence number.
                            Print(1, Format(RecordNum, "") & ChrW(9) & PDH & ChrW(9) & ChrW(9) & WrongStr & vbNewLine)
                        End If

                    End While
                    ' If the pipe query throws, the empty Catch ends this mismatch check early
                    ' without a note in the report. The length lists below still run.
                    objRdPipe.Close()
                    Print(1, vbNewLine)

                Catch

                End Try

                ' The over-long list, then the over-short one; each limit counts as listed.
                For k As Integer = 0 To 1
                    RecordNum = 0
                    Try
                        ' The comparison operator is joined into the SQL text, and the limit value
                        ' is passed by position.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where PipeLength" & LimitSql(k) & "? Order By Lno", Conn)
                        objCmd.Parameters.AddWithValue("@PipeLen", LimitValue(k))
                        objRd = objCmd.ExecuteReader
                        ' This header is written as soon as the query runs, so it appears even
                        ' when no pipe is beyond the limit.
                        Print(1, "===============================<" & TabNameStr & ">管道" & LimitWord(k) & "记录=======================================" & vbNewLine)
                        Do While objRd.Read
                            Application.DoEvents()
                            Me.ToolStripStatusLabel2.Text = "正在提取排水管道" & LimitWord(k) & "记录，请稍候...【" & TabNameStr & "】"
                            RecordNum = RecordNum + 1
                            Print(1, Format(RecordNum, "") & ChrW(9) & objRd("Lno") & ChrW(9) & ChrW(9) & "长度：" & objRd("PipeLength").ToString & vbNewLine)
                        Loop
                        objRd.Close()
                        Print(1, vbNewLine)
                    Catch

                    End Try
                    ' RecordNum stays 0 when the query throws, which prints the same "none found"
                    ' line as a clean result.
                    If RecordNum <= 0 Then
                        Print(1, "检查" & MaxRecordNum.ToString & "条记录，没有发现" & LimitWord(k) & "记录。" & vbNewLine)
                    Else
                        ' For example, 3 hits among 120 records prints 2.50%.
                        Print(1, "检查" & MaxRecordNum.ToString & "条记录，一共发现" & RecordNum.ToString & "条记录" & LimitWord(k) & "，占" & Format(100 * RecordNum / MaxRecordNum, "#0.00") & "%。" & vbNewLine)
                    End If
                    Print(1, vbNewLine)
                Next k
                Print(1, vbNewLine)
            End If

        Next
        ' The report is closed before the connection. True is returned even when a table's queries
        ' failed in their empty Catch blocks.
        FileClose(1)

        Conn.Close()
        Return True

    End Function

End Class
