Imports System.Data.OleDb'Access用到的类

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    '检查排水管线（点）对象编码
    Public Function ExamePipePSDXBM(ByVal NewFileStr As String) As Boolean
        ' TabNameStr2 holds the table name with its first three characters dropped and is the key
        ' for the Select Case below. TabNameStr3 is the folder level under 检查结果 that groups the
        ' reports for this data file.
        Dim TabNameStr2 As String = ""
        Dim TabNameStr3 As String = ""
        Dim FilePathStr2 As String = ""
        Dim i As Integer
        ' RecNumMax is declared once for the whole method, so each table's count overwrites the
        ' previous table's value rather than starting again from zero.
        Dim RecNumMax As Long = 0

        ' The result of ReturnFileName is used only as a folder name in the report path, so every
        ' run of this check on the same data file writes into the same folder.
        TabNameStr3 = Module1.ReturnFileName(NewFileStr)
        ' This path is joined directly with the folder names, so it must end with a path
        ' separator.
        FilePathStr2 = Module1.ReturnFilePathStr(NewFileStr)

        ' The time part is built from unpadded numbers joined by full-width colons because it
        ' becomes part of the report file name. At 9:05:03 it reads 9：5：3 after the date, so two
        ' runs in the same second produce the same name.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        ' Conn is not declared in this method, so it is a member shared with the rest of the
        ' form's code. It is replaced with a new connection here and closed at the end.
        Conn = New OleDbConnection
        Try
            ' Jet 4.0 is tried first and ACE 12.0 is used as a fallback. If both fail, the method
            ' returns False before any folder or report file is created.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                                    "Data Source='" & NewFileStr & "';" & _
                                    "Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & _
                                        "Data Source='" & NewFileStr & "';" & _
                                        "Persist Security Info=False"
                Conn.Open()
            Catch
                ' Close on a connection that never opened raises no error.
                Conn.Close()
                Return False
            End Try
        End Try

        ' WrongNum counts the faulty rows of the current table. It drives both the one-time
        ' section header and the error rate in the summary line.
        Dim WrongNum As Long = 0
        ' MkDir throws when the folder already exists. Each Catch retries from one level deeper,
        ' so the levels that are missing get created whatever already exists. A failure at the
        ' dated level is ignored because that folder already exists.
        Try
            MkDir(FilePathStr2 & "检查结果\")
            MkDir(FilePathStr2 & "检查结果\" & TabNameStr3 & "\")
            MkDir(FilePathStr2 & "检查结果\" & TabNameStr3 & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePathStr2 & "检查结果\" & TabNameStr3 & "\")
                MkDir(FilePathStr2 & "检查结果\" & TabNameStr3 & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePathStr2 & "检查结果\" & TabNameStr3 & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try

        ' The report sits in the data file's folder and then the date folder created above. The
        ' check number 9 and the time string set this report apart from the other checks and from
        ' earlier runs.
        WrongFileNameStr = FilePathStr2 & "检查结果\" & TabNameStr3 & "\" & DateStr & "\【9.检查排水管线（点）对象编码-" & ExameTimeStr & "】.TXT"
        ' Output mode creates the file or empties an existing one of the same name. File number 1
        ' stays open until FileClose at the end, and every Print(1, ...) in all the branches below
        ' writes to it.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)

        ' Now is read again here, so the time printed inside the report can be a second later than
        ' the one in the file name.
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水管线（点）对象编码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)

        ' Only the tables listed in ListBoxSelect are checked. Names are upper-cased so the Case
        ' labels match whatever the letter case of the stored name.
        For i = 0 To ListBoxSelect.Items.Count - 1
            ' TabNameStr keeps the full upper-cased name. It is used in every query, in the report
            ' headings and in the PrintExameError call, and its first two characters also pick the
            ' pipe code further down.
            TabNameStr = ListBoxSelect.Items(i).ToString.ToUpper
            ' Mid from position 4 drops the first three characters. A table named YS_MANHOLE
            ' yields MANHOLE, and YS_PIPE yields PIPE.
            TabNameStr2 = Mid(TabNameStr, 4)
            ' A remainder that matches no Case below falls out of the Select, so that table gets
            ' no section in the report at all.
            Select Case TabNameStr2
                Case "MANHOLE"
                    Try
                        ' WrongNum is reset for each table. RecNumMax keeps the previous table's value
                        ' only if the count query returns no row.
                        WrongNum = 0
                        ' The total row count is read before the scan because it is the divisor
                        ' for the error rate. For example, 3 faulty records out of 200 prints
                        ' 1.50%.
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        ' The count reader is closed before objRd is reused for the scan query, so
                        ' only one reader is open on Conn at a time.
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            ' A successful Count(*) query always returns exactly one row, so this
                            ' If holds for any existing table. A missing table raises an error in
                            ' ExecuteReader instead and goes to the Catch.
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' The code list starts and ends with a comma. Instr returns 0 when Code,
                        ' wrapped in commas, is not a whole entry of that text, and only those rows
                        ' are selected as faulty. A Null Code makes Instr return Null, so that row
                        ' is not selected.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040501,040503,040504,040505,040506,040507,040508,040509,040510,040512,040525,040526,040527,040528,040529,',','+Code+',')=0", Conn)
                        ' For Code 040501 the search text is ,040501,, which is found, so the row
                        ' passes. Code 04050 gives ,04050,, which is not a whole entry, so Instr
                        ' returns 0 and the row is listed. To accept another code, insert it with
                        ' a trailing comma inside this string.
                        objRd = objCmd.ExecuteReader()
                        ' RecID only numbers the progress shown in the status label.
                        RecID = 1
                        Do While objRd.Read()
                            ' DoEvents lets the form repaint the status label during a long scan.
                            ' It also lets other UI events run while the reader is still open.
                            System.Windows.Forms.Application.DoEvents()
                            ' The status label shows the number of the row about to be counted,
                            ' which is one ahead of WrongNum until the increment below.
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            ' Exp_No is read only from faulty rows. If the table has no such
                            ' column, the error is raised on the first faulty row and control
                            ' jumps to the Catch.
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            ' The header is written only when the first faulty record is found.
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<检查井>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            ' Format with an empty format string writes the running number with no
                            ' padding.
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        ' This blank line closes the list of faulty rows, or stands alone when
                        ' there were none.
                        Print(1, vbCrLf)
                        ' When no faulty row was found, the loop never wrote the header, so it is
                        ' written here before the summary line.
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<检查井>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            ' The checked count is the full row total. It includes rows with a
                            ' Null Code, which the scan never selects.
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            ' The / operator gives a Double from the two Long values, so the rate
                            ' keeps its decimals. RecNumMax is above zero whenever WrongNum is,
                            ' because both come from the same table. For example, 7 faults in 350
                            ' rows prints 2.00%.
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        ' No heading is written before the error text here. A table that fails
                        ' before its first faulty row is therefore reported without its 【...】
                        ' line. objRd is passed as it stands and may still be open if the failure
                        ' came during the scan.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' Two blank lines separate the table sections, and they are written even when
                    ' the Try failed.
                    Print(1, vbCrLf & vbCrLf)
                ' Inlet tables follow the same count, scan and summary steps as MANHOLE, with
                ' their own accepted codes and the <雨水口> label.
                Case "COMB"
                    Try
                        ' WrongNum is reset before anything can fail, so a table whose count query
                        ' throws does not inherit the previous table's fault total.
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' An inlet record is correct only with 040502, 040522, 040523 or 040604.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040502,040522,040523,040604,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<雨水口>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            ' Code is printed as read from the row. A row reaches this line only
                            ' when its Code is not Null, since Null rows are not selected.
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<雨水口>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                ' Outfall tables repeat the same steps with the <排放口> label and a three-code list.
                Case "OUTFALL"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' An outfall record is correct only with 040514, 040603 or 040618.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040514,040603,040618,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<排放口>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<排放口>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                Case "POINT"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' Feature points accept 040601, 040602 and 040605 through 040617. The run
                        ' skips 040603 and 040604, which appear in the outfall and inlet lists. It
                        ' stops before 040618, which appears in the outfall list.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040601,040602,040605,040606,040607,040608,040609,040610,040611,040612,040613,040614,040615,040616,040617,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<特征点>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<特征点>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)

                ' In Visual Basic an empty Case does not fall through to the next one, so WEIR and
                ' GATE tables are matched and then skipped with nothing written. They are not
                ' checked as valves.
                Case "WEIR"
                Case "GATE"
                Case "VALVE"
                    ' Only a table whose remainder is exactly VALVE reaches this block, because
                    ' the WEIR and GATE labels above end their own empty Cases.
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' A valve record is correct only with code 040513.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040513,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<阀门>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<阀门>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)

                ' PUMPSTATION, RETENTION and FLOOD tables are skipped in the same way. They are
                ' not checked with the discharger codes.
                Case "PUMPSTATION"
                Case "RETENTION"
                Case "FLOOD"
                Case "DISCHARGER"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()

                        ' Discharger records accept 040525, which manholes also accept, and
                        ' 040614, which feature points also accept.
                        objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040525,040532,040614,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<排水户>管点对象编码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<排水户>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
                ' Pipe, conduit and river tables are all checked by the same single-code rule for
                ' their prefix.
                Case "PIPE", "CONDUIT", "RIVER"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' The expected pipe code depends on the first two characters of the full
                        ' table name: HS and PS expect 040200, YS expects 040000 and WS expects
                        ' 040100. For YS_PIPE, the scan lists every row whose Code is not 040000.
                        Select Case Mid(TabNameStr, 1, 2)
                            Case "HS", "PS"
                                objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040200,',','+Code+',')=0", Conn)
                            Case "YS"
                                objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040000,',','+Code+',')=0", Conn)
                            Case "WS"
                                objCmd = New OleDbCommand("Select * From " & TabNameStr & " Where Instr(1,',040100,',','+Code+',')=0", Conn)
                            ' Other prefixes have no pipe code, so the table gets no section.
                            Case Else
                                ' Continue For leaves the Try and moves to the next table, so the
                                ' two blank lines after this block are not written either. The
                                ' count read above goes unused.
                                Continue For
                        End Select

                        ' objCmd here is the command built in the matching prefix branch, since
                        ' Case Else never reaches this line.
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        Do While objRd.Read()
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管线对象编码错误的记录，请稍候...<" & RecID.ToString & ">"
                            ' Line records are identified by Lno, while point records are
                            ' identified by Exp_No.
                            PDH = objRd("Lno")
                            WrongNum += 1
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】管线对象编码错误的记录如下：" & vbCrLf)
                            End If
                            ' The expected code in each printed line is chosen by the same prefix
                            ' test as the query, so the two Select Case blocks must be changed
                            ' together.
                            Select Case Mid(TabNameStr, 1, 2)
                                Case "HS", "PS"
                                    Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040200】" & vbCrLf)
                                Case "YS"
                                    Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040000】" & vbCrLf)
                                Case "WS"
                                    Print(1, Format(WrongNum, "") & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040100】" & vbCrLf)
                            End Select
                            RecID += 1
                        Loop
                        objRd.Close()
                        Print(1, vbCrLf)
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】管线对象编码错误的记录如下：" & vbCrLf & vbCrLf)
                            ' Line summaries begin with 管线 but otherwise follow the point tables'
                            ' wording, and they count all rows, including Null Codes that the scan
                            ' skips.
                            Print(1, "管线检查" & RecNumMax.ToString & "条记录，没有发现管线对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "管线检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管线对象编码错误，占" & Format((100 * WrongNum) / RecNumMax, "#0.00") & "%。" & vbCrLf)
                        End If


                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' The blank lines are written for every prefix that reaches the scan, whether
                    ' the scan succeeded or failed.
                    Print(1, vbCrLf & vbCrLf)

            End Select
        Next
        ' The method returns True once the file is closed, even if some table sections failed
        ' inside their Try blocks.
        FileClose(1)
        ' Conn is closed only after the report file is closed, once every selected table has been
        ' processed.
        Conn.Close()
        Return True
    End Function

End Class
