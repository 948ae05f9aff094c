' Checks drainage pipe and conduit lengths in an Access database and writes two text reports: one
' for records that are too long and one for records that are too short. It opens the file through
' OLE DB and creates a dated results folder beside it. Then, for each of four layer codes, it
' counts the `_PIPE` and `_CONDUIT` tables and lists the matching records by Lno. The form-level
' `Conn`, `objCmd`, `objRd`, `WrongFileNameStr` and file number 1 are shared by every step. The
' first report must be closed before file number 1 is reopened for the second. The function
' returns False when neither OLE DB provider can open the file, and True after both reports are
' written.
Imports System.Data.OleDb

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

#Region "排水管道超长或超短(长度)错误检查"
    ''' <summary>
    ''' PipeLenMax and PipeLenMin are inclusive bounds. With PipeLenMax = 50, a record of exactly 50
    ''' m is listed as too long, because the query uses `&gt;=`. Likewise, a record equal to
    ''' PipeLenMin is listed as too short.
    ''' </summary>
    Function ExamePipePSLength(ByVal NewFileStr As String, ByVal PipeLenMax As Double, ByVal PipeLenMin As Double) As Boolean
        Dim AccessName, FilePath As String
        AccessName = ""
        FilePath = ""

        Dim RecNumMax As Long '记录总数
        RecNumMax = 0
        '返回access文件名
        AccessName = ReturnFileName(NewFileStr)
        '返回access文件路径
        FilePath = ReturnFilePathStr(NewFileStr)

        Dim I, J, X, y As Integer '循环条件
        Dim Errnum1 As Long

        ' Full-width colons separate the time parts, because an ASCII colon cannot appear in a
        ' Windows file name. The parts are not zero-padded, so 9:05:03 becomes 9：5：3.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString   '必须用这个时间在检查函数中定义，不能在检查程序中定义，这样才能在一个文件夹中写入检查信息

        ' The Jet 4.0 provider is tried first and the ACE 12.0 provider second. If both fail, the
        ' function returns False before any folder or report is created.
        Conn = New OleDb.OleDbConnection '设置连接
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch ex As Exception
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                ExamePipePSLength = False
                Exit Function
            End Try
        End Try
        Errnum1 = 0


        ' MkDir throws when a directory already exists. Each fallback therefore retries with one
        ' fewer level, so existing `检查结果` or database-name folders only shift which branch creates
        ' the rest. A failure at the last level is ignored.
        Try
            MkDir(FilePath & "检查结果\")
            MkDir(FilePath & "检查结果\" & AccessName & "\")
            MkDir(FilePath & "检查结果\" & AccessName & "\" & DateStr & "\")

        Catch ex As Exception
            Try
                MkDir(FilePath & "检查结果\" & AccessName & "\")
                MkDir(FilePath & "检查结果\" & AccessName & "\" & DateStr & "\")

            Catch exa As Exception
                Try
                    MkDir(FilePath & "检查结果\" & AccessName & "\" & DateStr & "\")

                Catch
                End Try
            End Try
        End Try

        ' The report sits in the dated folder, and its name carries the time stamp so repeated
        ' runs on one day do not overwrite each other.
        WrongFileNameStr = FilePath & "检查结果\" & AccessName & "\" & DateStr & "\【5.排水管道超长记录-" & Module1.ExameTimeStr & "】" & ".TXT"

        ' Output mode creates or truncates the file. Print adds no line break of its own, so every
        ' line appends vbCrLf itself.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)

        Print(1, "检查时间：" & Now.ToString & vbCrLf)


        ' The threshold is written with one decimal, so 50 appears as "50.0".
        Print(1, "排水管道允许最小长度下限：" & Format(PipeLenMax, "#0.0") & "米（超长记录）" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)


        ' Indices 0 to 3 select a table prefix from PipePSCode and its display name from
        ' PipePSName.
        For I = 0 To 3 '循环各要素层
            ' The running number and error count restart for each layer.
            Errnum1 = 0
            Try


                ' The row count becomes the denominator of the percentage in the summary.
                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(I) & "_PIPE", Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumMax = (objRd.Item("RecNumMax"))
                End If
                objRd.Close()

                ' The threshold is placed directly into the SQL as its default string form.
                ' Sorting by Lno keeps the listing stable from run to run.
                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(I) & "_PIPE Where PipeLength>=" & Format(PipeLenMax, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader
                PDH = ""
                RecID = 1

                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(I) & "_PIPE】" & PipePSName(I) & "管道超长记录如下：" & vbCrLf)

                ' DoEvents lets the status label repaint and keeps the window responsive during
                ' long tables. Each record line holds the running number, the Lno and the stored
                ' length.
                Do While objRd.Read
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管道超长记录，请稍候..." & "【" & PipePSCode(I) & "_PIPE】"

                    BDH = (objRd.Item("Lno"))
                    Errnum1 = Errnum1 + 1
                    Print(1, Format(Errnum1, "") & vbTab & BDH & vbTab & vbTab & "长度：" & objRd.Item("PipeLength").ToString & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()

                Print(1, vbCrLf)
                If Errnum1 <= 0 Then
                    Print(1, "检查" & PipePSName(I) & "管道" & RecNumMax.ToString & "条记录，没有发现超长记录。" & vbCrLf)
                Else
                    ' This branch runs only when rows matched, so the count is above zero. For
                    ' example, 3 hits among 120 records gives 100*3/120 = 2.5, printed as "2.50%".
                    Print(1, "检查" & PipePSName(I) & "管道" & RecNumMax.ToString & "条记录，一共发现" & Errnum1.ToString & "条记录超长，占" & Format(100 * Errnum1 / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' A layer's missing table ends here with nothing noted; a reader left open is closed.
                If Not objRd Is Nothing Then objRd.Close()
            End Try
            ' Two blank lines separate layers even when a table was missing and nothing else was
            ' written.
            Print(1, vbCrLf & vbCrLf)

        Next I
        '管渠
        For J = 0 To 3 '循环各要素层
            Errnum1 = 0
            Try


                ' RecNumMax is only overwritten when the count row is read. If the read returns
                ' nothing, the previous layer's total would remain.
                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(J) & "_CONDUIT", Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumMax = (objRd.Item("RecNumMax"))
                End If
                objRd.Close()

                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(J) & "_CONDUIT Where PipeLength>=" & Format(PipeLenMax, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader
                PDH = ""
                RecID = 1

                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(J) & "_CONDUIT】" & PipePSName(J) & "管渠超长记录如下：" & vbCrLf)

                Do While objRd.Read
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管渠超长记录，请稍候..." & "【" & PipePSCode(J) & "_CONDUIT】"

                    BDH = (objRd.Item("Lno"))
                    Errnum1 = Errnum1 + 1
                    Print(1, Format(Errnum1, "") & vbTab & BDH & vbTab & vbTab & "长度：" & objRd.Item("PipeLength").ToString & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()

                Print(1, vbCrLf)
                If Errnum1 <= 0 Then
                    Print(1, "检查" & PipePSName(J) & "管渠" & RecNumMax.ToString & "条记录，没有发现超长记录。" & vbCrLf)
                Else
                    Print(1, "检查" & PipePSName(J) & "管渠" & RecNumMax.ToString & "条记录，一共发现" & Errnum1.ToString & "条记录超长，占" & Format(100 * Errnum1 / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' A layer's missing table ends here with nothing noted; a reader left open is closed.
                If Not objRd Is Nothing Then objRd.Close()
            End Try
            Print(1, vbCrLf & vbCrLf)

        Next J


        ' File number 1 must be closed here, because the too-short report below reuses the same
        ' number.
        FileClose(1)


        ' The too-short report uses the same folder and time stamp as the too-long report.
        WrongFileNameStr = FilePath & "检查结果\" & AccessName & "\" & DateStr & "\【5.排水管道超短记录-" & Module1.ExameTimeStr & "】" & ".TXT"

        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)

        Print(1, "检查时间：" & Now.ToString & vbCrLf)


        ' The lower threshold is printed the same way, with one decimal.
        Print(1, "排水管道允许最小长度上限：" & Format(PipeLenMin, "#0.0") & "米（超短记录）" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)


        '管道
        For X = 0 To 3 '循环各要素层
            Errnum1 = 0
            Try


                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(X) & "_PIPE", Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumMax = (objRd.Item("RecNumMax"))
                End If
                objRd.Close()

                ' `<=` makes the minimum inclusive, so a record of exactly PipeLenMin is reported.
                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(X) & "_PIPE Where PipeLength<=" & Format(PipeLenMin, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader
                PDH = ""
                RecID = 1

                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(X) & "_PIPE】" & PipePSName(X) & "管道超短记录如下：" & vbCrLf)

                Do While objRd.Read
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管道超短记录，请稍候..." & "【" & PipePSCode(X) & "_PIPE】"

                    BDH = (objRd.Item("Lno"))
                    Errnum1 = Errnum1 + 1
                    Print(1, Format(Errnum1, "") & vbTab & BDH & vbTab & vbTab & "长度：" & objRd.Item("PipeLength").ToString & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()

                Print(1, vbCrLf)
                If Errnum1 <= 0 Then
                    Print(1, "检查" & PipePSName(X) & "管道" & RecNumMax.ToString & "条记录，没有发现超短记录。" & vbCrLf)
                Else
                    ' The percentage is computed as in the too-long summary, and the zero-count
                    ' case is handled by the branch above.
                    Print(1, "检查" & PipePSName(X) & "管道" & RecNumMax.ToString & "条记录，一共发现" & Errnum1.ToString & "条记录超短，占" & Format(100 * Errnum1 / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' A layer's missing table ends here with nothing noted; a reader left open is closed.
                If Not objRd Is Nothing Then objRd.Close()
            End Try
            Print(1, vbCrLf & vbCrLf)

        Next X
        '管渠
        For y = 0 To 3 '循环各要素层
            Errnum1 = 0
            Try


                objCmd = New OleDb.OleDbCommand("Select Count(*) as RecNumMax  From " & PipePSCode(y) & "_CONDUIT", Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNumMax = (objRd.Item("RecNumMax"))
                End If
                objRd.Close()

                ' The conduit tables share the `PipeLength` and `Lno` columns with the pipe
                ' tables, so the same query shape is used.
                objCmd = New OleDb.OleDbCommand("Select * From " & PipePSCode(y) & "_CONDUIT Where PipeLength<=" & Format(PipeLenMin, "") & " Order By Lno", Conn)
                objRd = objCmd.ExecuteReader
                PDH = ""
                RecID = 1

                Print(1, "======================================================================" & vbCrLf)
                Print(1, "【" & PipePSCode(y) & "_CONDUIT】" & PipePSName(y) & "管渠超短记录如下：" & vbCrLf)

                Do While objRd.Read
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在检查排水管渠超短记录，请稍候..." & "【" & PipePSCode(y) & "_CONDUIT】"

                    BDH = (objRd.Item("Lno"))
                    Errnum1 = Errnum1 + 1
                    Print(1, Format(Errnum1, "") & vbTab & BDH & vbTab & vbTab & "长度：" & objRd.Item("PipeLength").ToString & vbCrLf)
                    RecID = RecID + 1
                Loop
                objRd.Close()

                Print(1, vbCrLf)
                If Errnum1 <= 0 Then
                    Print(1, "检查" & PipePSName(y) & "管渠" & RecNumMax.ToString & "条记录，没有发现超短记录。" & vbCrLf)
                Else
                    Print(1, "检查" & PipePSName(y) & "管渠" & RecNumMax.ToString & "条记录，一共发现" & Errnum1.ToString & "条记录超短，占" & Format(100 * Errnum1 / RecNumMax, "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' A layer's missing table ends here with nothing noted; a reader left open is closed.
                If Not objRd Is Nothing Then objRd.Close()
            End Try
            Print(1, vbCrLf & vbCrLf)

        Next y
        ' The report is closed before the connection. True is returned even when every table was
        ' missing and the reports hold only headings.
        FileClose(1)
        Conn.Close()
        ExamePipePSLength = True
    End Function

#End Region
End Class
