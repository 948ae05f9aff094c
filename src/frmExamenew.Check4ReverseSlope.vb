' Scans the drainage pipe and conduit tables of an Access database for reverse-slope segments and
' writes them to a timestamped text report. A segment is flagged when its outlet elevation is
' higher than its inlet elevation by at least the given threshold. The function opens the database
' into the form-level Conn, then builds a dated result folder beside the database. It then runs a
' count query and a filter query over four table prefixes for pipes, and repeats this for
' conduits. Report file number 1 stays open from creation until the end, and False is returned
' only when no provider can open the database.
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    '排水倒坡检查=================================================================
    Public Function ExamePipePSDP(ByVal NewFileStr As String, ByVal PipeBGMin As Double) As Boolean
        Dim FileNameStr As String
        Dim FilePathStr As String
        FileNameStr = ""
        FilePathStr = ""
        Dim TOTALREC As Long
        TOTALREC = 0
        ' Splits the input path into a file name and a folder, which build the result folder tree.
        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)
        ' Full-width colons keep the time usable inside the report file name below, since an ASCII
        ' colon is not allowed in Windows file names.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        Conn = New OleDb.OleDbConnection
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & _
                                    NewFileStr & "';Persist Security Info=False"
            ' Jet 4.0 is tried first; if it cannot open the file, the ACE 12.0 provider is tried,
            ' which also reads .accdb files.
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & _
                                        NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' Neither provider worked, so no folders or report file are created.
                Conn.Close()
                Return False
            End Try
        End Try

        Dim RecordNum As Long
        RecordNum = 0
        Try
            ' MkDir throws when a folder already exists, so each fallback retries from the next
            ' deeper level; whichever levels exist, the date folder ends up created.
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
        WrongFileNameStr = FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【4.排水倒坡记录-" & ExameTimeStr & "】.TXT"
        ' File number 1 is shared by every Print below and is only released by FileClose at the
        ' end.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write, OpenShare.Default, -1)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        ' The header shows the threshold rounded to one decimal, e.g. 0.04 prints as 0.0, while
        ' the queries use the full value.
        Print(1, "排水倒坡检查允许最大上限：" & Format(PipeBGMin, "#0.0") & "米" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)
        '管道
        For K2 As Integer = 0 To 3
            RecordNum = 0
            Try
                ' The total row count is only used for the summary percentage.
                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(K2) & "_PIPE", Conn)
                objRd = objCmd.ExecuteReader()
                If objRd.Read Then
                    TOTALREC = objRd.Item("RecNumMax")
                End If
                objRd.Close()
                ' Example: with In_Elev 10.2, Out_Elev 10.5 and threshold 0.1, the difference is
                ' 0.3, so the row is returned; rows come back ordered by Lno.
                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(K2) & "_PIPE " & "Where (Out_Elev-In_Elev)>=" & Format(PipeBGMin, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader()
                PDH = ""
                RecID = 1
                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(K2) & "_PIPE】" & PipePSName(K2) & "管道倒坡记录如下：" & vbCrLf)
                Do While objRd.Read
                    ' DoEvents lets the status label repaint and the form respond during long
                    ' reads.
                    Windows.Forms.Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管道倒坡记录，请稍候...【" & PipePSCode(K2) & "_PIPE】"
                    BDH = objRd.Item("Lno")
                    RecordNum = RecordNum + 1
                    ' The bracketed value is In_Elev minus Out_Elev, so flagged rows show a
                    ' negative number, e.g. 10.2→10.5(-0.3).
                    Print(1, Format(RecordNum, "") & "," & BDH & "  " & objRd.Item("In_Elev").ToString & "→" & objRd.Item("Out_Elev").ToString & "(" & (objRd.Item("In_Elev") - objRd.Item("Out_Elev")).ToString & ")" & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()
                Print(1, vbCrLf)
                If RecordNum <= 0 Then
                    Print(1, "检查" & PipePSName(K2) & "管道" & TOTALREC.ToString & "条记录，没有发现倒坡记录。" & vbCrLf)
                Else
                    ' Example: 5 flagged rows out of 200 prints 2.50%.
                    Print(1, "检查" & PipePSName(K2) & "管道" & TOTALREC.ToString & "条记录，一共发现" & RecordNum.ToString & "条记录倒坡，占" & Format((RecordNum * 100 / TOTALREC), "#0.00") & "%。" & vbCrLf)
                End If
            Catch
            End Try
            Print(1, vbCrLf & vbCrLf)
        Next K2
        '管渠
        For K2 As Integer = 0 To 3
            RecordNum = 0
            Try
                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(K2) & "_CONDUIT", Conn)
                objRd = objCmd.ExecuteReader()
                If objRd.Read Then
                    TOTALREC = objRd.Item("RecNumMax")
                End If
                objRd.Close()
                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(K2) & "_CONDUIT " & "Where (Out_Elev-In_Elev)>=" & Format(PipeBGMin, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader()
                PDH = ""
                RecID = 1
                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(K2) & "_CONDUIT】" & PipePSName(K2) & "管渠倒坡记录如下：" & vbCrLf)
                Do While objRd.Read
                    Windows.Forms.Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管渠倒坡记录，请稍候...【" & PipePSCode(K2) & "_CONDUIT】"
                    BDH = objRd.Item("Lno")
                    RecordNum = RecordNum + 1
                    Print(1, Format(RecordNum, "") & "," & BDH & "  " & objRd.Item("In_Elev").ToString & "→" & objRd.Item("Out_Elev").ToString & "(" & (objRd.Item("In_Elev") - objRd.Item("Out_Elev")).ToString & ")" & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()
                Print(1, vbCrLf)
                If RecordNum <= 0 Then
                    Print(1, "检查" & PipePSName(K2) & "管渠" & TOTALREC.ToString & "条记录，没有发现倒坡记录。" & vbCrLf)
                Else
                    Print(1, "检查" & PipePSName(K2) & "管渠" & TOTALREC.ToString & "条记录，一共发现" & RecordNum.ToString & "条记录倒坡，占" & Format((RecordNum * 100 / TOTALREC), "#0.00") & "%。" & vbCrLf)
                End If
            Catch
            End Try
            Print(1, vbCrLf & vbCrLf)
        Next K2

        ' Closing the file flushes the report. True is returned even when some table sections
        ' stopped early in their Catch blocks.
        FileClose(1)
        Conn.Close()
        Return True
    End Function

End Class
