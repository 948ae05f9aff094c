' Checks drainage flow direction in an Access database and writes a text report of points whose
' line connections break the flow rules. ExamePipePSLX opens the database with the Jet provider or
' falls back to ACE, makes a dated results folder beside the file, and opens report file number 1.
' For each layer chosen in ListBoxSelect it reads every point and counts the PIPE and CONDUIT
' lines that start at it and that end at it. It then applies a rule that depends on the point
' type. Values such as Conn, objRd, RecID, PDH and WrongFileNameStr are not declared in the method
' and are assigned as the run goes.
Imports System.Math
Imports System.Data.OleDb
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form


#Region "管网数据快速语法检查（PSLX）"
    '管网数据快速语法检查
    Public Function ExamePipePSLX(ByVal NewFileStr As String) As Boolean
        Dim PathStr, FileNameStr As String
        FileNameStr = "" : PathStr = "" : Dim TempSQLStr As String
        Dim PropTableNameStr, FeaTableNameStr As String
        '同一编号记录数
        Dim OutNum, InNum As Long : OutNum = 0 : InNum = 0
        FeaTableNameStr = "" : PropTableNameStr = ""

        '获取不带扩展名的文件名称
        FileNameStr = ReturnFileName(NewFileStr)
        '获取文件路径
        PathStr = ReturnFilePathStr(NewFileStr)
        '生成检查时间字符串
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        '建立数据库连接
        Conn = New System.Data.OleDb.OleDbConnection
        ' The Jet 4.0 provider is tried first, and if Open throws, ACE 12.0 is tried with the same
        ' path. If both fail, the connection is closed and False is returned before any folder or
        ' report is created.
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                ExamePipePSLX = False
                Exit Function
            End Try
        End Try
        '创建检查结果
        Dim ErrorNum As Long : ErrorNum = 0
        ' MkDir throws when a directory already exists, so each fallback starts one level deeper.
        ' First it tries the root, file and date folders, then only the file and date folders,
        ' then only the date folder. On a second run on the same day all three attempts fail, the
        ' last error is swallowed, and the existing date folder is reused.
        Try
            MkDir(PathStr & "检查结果\") : MkDir(PathStr & "检查结果\" & FileNameStr & "\")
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
        '创建文件
        WrongFileNameStr = PathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【6.排水管道流向不合理的记录-" & ExameTimeStr & "】.TXT"
        ' OpenMode.Output creates the report or overwrites one of the same name. The name carries
        ' the time from ExameTimeStr, whose parts are not zero-padded, so 9:05:03 becomes "9：5：3".
        ' Every Print below goes to file number 1 until FileClose.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "排水管道流向不合理的记录：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)
        Dim i As Integer
        ' Each selected item is one layer. RecID and ErrorNum restart at 1 and 0 here, so the
        ' header, numbering and summary are kept per layer.
        For i = 0 To ListBoxSelect.Items.Count - 1
            RecID = 1 : ErrorNum = 0
            '单一管线图层进行数据检查
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper
            ' Mid is 1-based: the feature name starts at the 4th character, and the prefix is the
            ' first two, so the 3rd character is skipped. For example "YS_MANHOLE" gives "MANHOLE"
            ' and "YS", and lines are then looked up in YS_PIPE and YS_CONDUIT.
            FeaTableNameStr = Mid(TabNameStr, 4)
            PropTableNameStr = Mid(TabNameStr, 1, 2)
            ' Only MANHOLE, POINT, COMB and OUTFALL layers are checked. Any other feature name
            ' matches no case, and nothing is written for it.
            Select Case FeaTableNameStr
                Case "MANHOLE", "POINT"
                    '检查井（P）、管线点（P）
                    Try
                        ' Each point in the layer is counted against both line tables. OutNum
                        ' counts outgoing lines and InNum counts incoming lines.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr, Conn) '创建(使用)命令
                        ' objRd stays open over the whole layer while the count queries for each
                        ' point run on the same connection through objCmd1 and objCmd2.
                        objRd = objCmd.ExecuteReader() '运行SQL语句，完成填表
                        While objRd.Read()
                            ' DoEvents lets the status label repaint and the form respond during a
                            ' long scan. The label shows the 1-based number of the point being
                            ' checked.
                            Application.DoEvents()
                            Me.ToolStripStatusLabel2.Text = "正在检查<" & TabNameStr & ">排水管道流向不合理的记录，请稍候...【" & RecID.ToString & "】"
                            ' CStr throws on a null Exp_No. The outer Catch then ends this layer's
                            ' scan with a note of the error instead of its summary line.
                            PDH = CStr(objRd.Item("Exp_No"))
                            ' Both counters are reset for each point because the four queries
                            ' below add into them with +=.
                            OutNum = 0 : InNum = 0
                            '检查管点是否有连线记录，没有的话记录下来
                            Try
                                ' A line counts as outgoing when the first 18 characters of Lno
                                ' equal the point number. OleDb binds the value to ? by position,
                                ' and the parameter name is not used for matching. Each query sits
                                ' in its own Try with an empty Catch, so a missing table or a
                                ' failed query adds nothing and the scan goes on.
                                TempSQLStr = "Select Count(*) as RecNumMax1  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax1")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                ' The same outgoing test runs against the _CONDUIT table, so
                                ' OutNum is the sum over both line tables.
                                TempSQLStr = "Select Count(*) as RecNumMax2  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax2")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                ' For incoming lines, the end point number is rebuilt as the first
                                ' 13 characters of Lno followed by everything from the 19th
                                ' character on. With Lno = P+A+B, where P has 13 characters and A
                                ' has 5, the start is P+A and the end is P+B.
                                TempSQLStr = "Select Count(*) as RecNumMax3  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                ' Incoming queries use objCmd2 and objRd2, and outgoing ones use
                                ' objCmd1 and objRd1.
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax3")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            Try
                                ' InNum ends as the number of PIPE plus CONDUIT lines whose
                                ' rebuilt end number equals the point.
                                TempSQLStr = "Select Count(*) as RecNumMax4  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax4")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            ' Manholes and line points are flagged when they have no lines at all,
                            ' or when nothing leaves and more than one line enters. OutNum 0 with
                            ' InNum 1 passes as the end of a line, while InNum 2 prints "流入2次".
                            ' Any point with OutNum above 0 passes.
                            If OutNum = 0 And InNum = 0 Then
                                ErrorNum += 1
                                ' The separator and layer header are written only at the first
                                ' error of a layer, so a layer without errors gets just its
                                ' summary.
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                ' Format with an empty format string prints ErrorNum as a plain
                                ' number. IIf chooses the point label from the feature table name.
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & IIf(FeaTableNameStr = "MANHOLE", "检查井", "管线点") & "没有连线记录" & vbCrLf)
                            ElseIf OutNum = 0 And InNum > 1 Then
                                ErrorNum += 1
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & IIf(FeaTableNameStr = "MANHOLE", "检查井", "管线点") & "流入" & InNum.ToString & "次，没有流出" & vbCrLf)
                            End If

                            ' RecID rises after each point, so RecID - 1 is the number of points
                            ' read when the loop ends.
                            RecID += 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)
                        ' The percentage branch runs only when ErrorNum is above 0, which needs at
                        ' least one point read, so the divisor RecID - 1 is at least 1. For
                        ' example, 3 errors in 40 points gives 100*3/40 = 7.5, shown as "7.50".
                        If ErrorNum <= 0 Then
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，排水流向没有错误。" & vbCrLf)
                        Else
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，一共发现" & ErrorNum.ToString & "条记录排水流向错误，占" & Format(100 * ErrorNum / (RecID - 1), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        ' This is reached when the layer query or a read outside the inner Try
                        ' blocks fails, for example a missing layer table or a null Exp_No. The
                        ' layer summary is then skipped, but the loop still moves on to the next
                        ' layer.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' Two blank lines separate layers whether the scan finished or stopped in the
                    ' Catch.
                    Print(1, vbCrLf & vbCrLf)
                ' Inlet layers use the same four count queries, and only the flagging rule
                ' differs.
                Case "COMB"
                    '雨水口 
                    Try
                        objCmd = New OleDbCommand("Select * From " & TabNameStr, Conn) '创建(使用)命令
                        objRd = objCmd.ExecuteReader() '运行SQL语句，完成填表
                        While objRd.Read()
                            Application.DoEvents()
                            Me.ToolStripStatusLabel2.Text = "正在检查<" & TabNameStr & ">排水管道流向不合理的记录，请稍候...【" & RecID.ToString & "】"
                            ' As in the point case, a null Exp_No makes CStr throw and ends this
                            ' layer at its Catch.
                            PDH = CStr(objRd.Item("Exp_No"))
                            OutNum = 0 : InNum = 0
                            '检查管点是否有连线记录，没有的话记录下来
                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax1  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax1")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax2  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax2")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax3  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax3")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax4  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax4")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            ' An inlet is flagged when it has no lines, or when any line enters
                            ' and none leaves; the threshold here is InNum above 0. OutNum 0 with
                            ' InNum 1 is flagged, and OutNum 1 passes whatever InNum is.
                            If OutNum = 0 And InNum = 0 Then
                                ErrorNum += 1
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & "雨水口没有连线记录" & vbCrLf)
                            ElseIf OutNum = 0 And InNum > 0 Then
                                ErrorNum += 1
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & "雨水口不是起始点，且无下游管" & vbCrLf)
                            End If

                            RecID += 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)
                        If ErrorNum <= 0 Then
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，排水流向没有错误。" & vbCrLf)
                        Else
                            ' The summary and percentage are worked out as for points, from RecID
                            ' - 1 and ErrorNum.
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，一共发现" & ErrorNum.ToString & "条记录排水流向错误，占" & Format(100 * ErrorNum / (RecID - 1), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                ' Outfall layers use the same counting, with a rule aimed at points where flow
                ' should end.
                Case "OUTFALL"
                    '排放口
                    Try
                        objCmd = New OleDbCommand("Select * From " & TabNameStr, Conn) '创建(使用)命令
                        objRd = objCmd.ExecuteReader() '运行SQL语句，完成填表
                        While objRd.Read()
                            Application.DoEvents()
                            Me.ToolStripStatusLabel2.Text = "正在检查<" & TabNameStr & ">排水管道流向不合理的记录，请稍候...【" & RecID.ToString & "】"
                            PDH = CStr(objRd.Item("Exp_No"))
                            OutNum = 0 : InNum = 0
                            '检查管点是否有连线记录，没有的话记录下来
                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax1  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax1")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax2  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,18)=?"
                                objCmd1 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd1.Parameters.AddWithValue("Exp_No", PDH)
                                objRd1 = objCmd1.ExecuteReader() '运行SQL语句，完成填表
                                If objRd1.Read Then
                                    OutNum += objRd1.Item("RecNumMax2")
                                End If
                                objRd1.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax3  From " & PropTableNameStr & "_PIPE Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax3")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            Try
                                TempSQLStr = "Select Count(*) as RecNumMax4  From " & PropTableNameStr & "_CONDUIT Where Mid(Lno,1,13)+Mid(Lno,19)=?"
                                objCmd2 = New OleDbCommand(TempSQLStr, Conn) '创建(使用)命令
                                objCmd2.Parameters.AddWithValue("Exp_No", PDH)
                                objRd2 = objCmd2.ExecuteReader() '运行SQL语句，完成填表
                                If objRd2.Read Then
                                    InNum += objRd2.Item("RecNumMax4")
                                End If
                                objRd2.Close()
                            Catch : End Try

                            ' An outfall is flagged when it has no lines, or when lines leave it
                            ' and none enter. OutNum 1 with InNum 0 is flagged, while OutNum 1
                            ' with InNum 1 passes, and OutNum 0 with InNum 3 passes.
                            If OutNum = 0 And InNum = 0 Then
                                ErrorNum += 1
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & "排放口没有连线记录" & vbCrLf)
                            ElseIf OutNum > 0 And InNum = 0 Then
                                ErrorNum += 1
                                If ErrorNum = 1 Then
                                    Print(1, "======================================================================" & vbCrLf)
                                    Print(1, "【" & TabNameStr & "】管道流向不合理的记录如下：" & vbCrLf)
                                End If
                                Print(1, Format(ErrorNum, "") & "," & vbTab & PDH & "  " & "排放口不是终止点，且有下游" & vbCrLf)
                            End If

                            RecID += 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)
                        If ErrorNum <= 0 Then
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，排水流向没有错误。" & vbCrLf)
                        Else
                            ' If the percentage were computed for the 2 errors in 8 outfalls, it
                            ' would be 100*2/8 = 25, printed as "25.00".
                            Print(1, "检查<" & TabNameStr & ">" & (RecID - 1).ToString & "条记录，一共发现" & ErrorNum.ToString & "条记录排水流向错误，占" & Format(100 * ErrorNum / (RecID - 1), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)

                ' These layer types are matched but have no checks, so they write neither a header
                ' nor a summary.
                Case "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "FLOOD", "DISCHARGER"

            End Select

        Next
        ' The report is closed before the connection. True is returned even when individual layers
        ' ended early inside their Catch blocks, which note it in the report.
        FileClose(1)
        ' The connection opened at the start is closed here on every path that reaches the end of
        ' the loop.
        Conn.Close()
        ExamePipePSLX = True
    End Function
#End Region

End Class
