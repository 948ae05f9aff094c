' Checks the object codes of drainage point and line tables in an Access database against fixed
' lists of permitted codes, and writes every mismatch to a text report. ExamePipePSDXBM opens the
' database through OLE DB and creates a dated result folder beside it. It then walks the tables
' chosen in ListBoxSelect and picks a branch by the layer name that follows each table's
' three-character prefix. Each branch runs one count query and one filter query on that table. The
' connection, command, reader, current table name and report path are declared outside this
' method; PrintExameError receives the table name and reader whenever a table's block throws.
' Report file number 1 stays open across all tables and is closed only after the loop.
Imports System.Data.OleDb

Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False only when neither OLE DB provider can open NewFileStr. Otherwise it writes the
    ''' report and returns True, even when single tables throw and are passed to PrintExameError.
    ''' NewFileStr must be a full path, because its folder and file name are split off to build the
    ''' report location.
    ''' </summary>
    Public Function ExamePipePSDXBM(ByVal NewFileStr As String) As Boolean
        Dim FileName As String, DirName As String
        FileName = ""
        DirName = ""
        Dim LayerCodeStr As String

        ' DirName is joined directly to the result folder name below, so the folders land beside
        ' the database only if DirName ends with a path separator.
        FileName = ReturnFileName(NewFileStr)
        DirName = ReturnFilePathStr(NewFileStr)
        Dim WrongNum As Long
        Dim RecNumMax As Long

        ' ExameTimeStr joins DateStr with the hour, minute and second, unpadded and separated by a
        ' full-width colon. Windows file names do not allow the ASCII colon, and this value
        ' becomes part of the report file name. For example, 9:05:07 gives 9：5：7.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        ' A new connection object is stored in the shared Conn on each call, replacing whatever
        ' Conn held before.
        Conn = New OleDbConnection

        '进行OLEDB连接 
        Try
            ' Jet 4.0 is tried first. If Open throws for any reason, the ACE 12.0 provider is
            ' tried next with the same path. The path is wrapped in single quotes inside the
            ' connection string.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' Both providers failed, so the function stops here with False before any folder
                ' or report file is created.
                Conn.Close()
                ExamePipePSDXBM = False
                Exit Function
            End Try
        End Try
        WrongNum = 0
        ' MkDir throws if a folder already exists, so the three levels are created in a cascade.
        ' If the top folder exists, creation restarts at the per-database folder; if that one
        ' exists too, only the date folder is attempted. A failure at that last level is
        ' swallowed, so an existing date folder is simply reused.
        Try
            MkDir(DirName & "检查结果\")
            MkDir(DirName & "检查结果\" & FileName & "\")

            MkDir(DirName & "检查结果\" & FileName & "\" & DateStr & "\")
        Catch ex As Exception
            Try
                MkDir(DirName & "检查结果\" & FileName & "\")

                MkDir(DirName & "检查结果\" & FileName & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(DirName & "检查结果\" & FileName & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try

        ' The report name carries ExameTimeStr down to the second, so runs in different seconds
        ' write separate reports, while two runs in the same second produce the same name.
        WrongFileNameStr = DirName & "检查结果\" & FileName & "\" & DateStr & "\【9.检查排水管线（点）对象编码" & "-" & ExameTimeStr & "】.TXT"

        ' File number 1 is opened for Output, which empties an existing file of that name. Every
        ' Print in this method writes to this number until FileClose at the end.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)

        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水管线（点）对象编码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Dim i As Integer
        ' Only the tables selected in ListBoxSelect are checked, in list order. Each checked table
        ' gets its own section in the report, and a table whose layer matches no case below gets
        ' none.
        For i = 0 To ListBoxSelect.Items.Count - 1

            ' The uppercased name drives the layer and prefix matches below and is also used
            ' inside the SQL brackets and the report text. Access table names are not
            ' case-sensitive, so the uppercased name still finds the table.
            TabNameStr = ListBoxSelect.Items.Item(i).ToString.ToUpper

            ' The layer is everything from the fourth character on, so names are read as a
            ' two-letter network prefix, one separator character and the layer name. For example,
            ' YS_MANHOLE gives the layer MANHOLE and the prefix YS. A name of three characters or
            ' fewer gives an empty layer and matches no case.
            LayerCodeStr = Mid(TabNameStr, 4)

            ' Each checked layer repeats one pattern with its own list of permitted codes: count
            ' all rows, select the rows whose Code is not permitted, print each one, then print a
            ' summary. WEIR, GATE, PUMPSTATION, RETENTION and FLOOD are passed over with no
            ' output, as is any layer not listed.
            Select Case LayerCodeStr
                Case "MANHOLE"
                    Try
                        ' WrongNum is reset for each table, so the numbering and the percentage
                        ' restart in every section.
                        WrongNum = 0
                        ' The total comes from a separate query because the error query below
                        ' returns only failing rows, and the summary needs the full row count as
                        ' its denominator.
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            ' Count(*) always yields exactly one row, so RecNumMax is set for this
                            ' table before the summary uses it.
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' Code, wrapped in commas, is searched for inside this comma-wrapped list,
                        ' so a row is listed as an error unless its code is a whole entry. A row
                        ' whose Code is Null gives Null from Instr, so the filter does not return
                        ' it and it is not counted as an error.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040501,040503,040504,040505,040506,040507,040508,040509,040510,040512,040525,040526,040527,040528,040529,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        ' RecID only feeds the progress text in the status bar and advances in
                        ' step with WrongNum.
                        RecID = 1
                        While objRd.Read
                            ' DoEvents lets the form repaint the status label and handle other UI
                            ' events while a long reader is being read.
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            ' Exp_No is the identifier printed for a point row. The pipe branch
                            ' prints Lno instead.
                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            ' The section header is written only when the first bad row arrives,
                            ' so a table with errors gets exactly one header above its numbered
                            ' list.
                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<检查井>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            ' Each error line holds the running number, a tab, the identifier, a
                            ' tab, and a message containing the stored code. Format without a
                            ' pattern prints WrongNum as a plain number.
                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        ' With no bad rows the loop never wrote a header, so it is written here
                        ' together with the clean-result line. This gives every successfully
                        ' checked table a section of the same shape.
                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<检查井>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            ' The percentage is 100 × WrongNum / RecNumMax with two decimals; for
                            ' example, 3 bad rows out of 120 gives 2.50. The bad rows are part of
                            ' the counted table, so RecNumMax is at least WrongNum in this branch
                            ' and the divisor is not zero.
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        ' Any exception in this table's block ends its check here, for example a
                        ' missing table or a missing Code or Exp_No column. The loop then goes on
                        ' to the next table.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    ' Two blank lines separate this section from the next one. They are written
                    ' whether the table's check succeeded or threw.
                    Print(1, vbCrLf & vbCrLf)
                Case "COMB"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' Same steps as the MANHOLE branch; only the permitted list and the header
                        ' label differ.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040502,040522,040523,040604,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<雨水口>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<雨水口>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
                Case "OUTFALL"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' Same pattern as above, with three permitted codes.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040514,040603,040618,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<排放口>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<排放口>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
                Case "POINT"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' Same pattern as above, with this layer's fifteen permitted codes.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040601,040602,040605,040606,040607,040608,040609,040610,040611,040612,040613,040614,040615,040616,040617,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<特征点>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<特征点>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
                Case "WEIR", "GATE"
                    '不检查
                Case "VALVE"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' The list holds a single code, so a row passes only when Code is exactly
                        ' 040513. Null codes are still left out, as described for the first
                        ' branch.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040513,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<阀门>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<阀门>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
                Case "PUMPSTATION", "RETENTION", "FLOOD"
                    '不检查
                Case "DISCHARGER"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' This list shares 040525 with the MANHOLE list and 040614 with the POINT
                        ' list, so those codes pass in more than one layer.
                        objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040525,040532,040614,',','+Code+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管点对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            PDH = objRd("Exp_No")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】<排水户>管点对象编码错误的记录如下：" & vbCrLf)
                            End If

                            Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管点对象编码【" & objRd("Code") & "】错误" & vbCrLf)
                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】<排水户>管点对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "检查" & RecNumMax.ToString & "条记录，没有发现管点对象编码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管点对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
                ' PIPE, CONDUIT and RIVER share one branch because the permitted code depends on
                ' the table's network prefix, not on the layer.
                Case "PIPE", "CONDUIT", "RIVER"
                    Try
                        WrongNum = 0
                        objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From [" & TabNameStr & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        If objRd.Read Then
                            RecNumMax = objRd("RecNumMax")
                        End If
                        objRd.Close()
                        ' The allowed pipe code depends on the two-letter network prefix of the
                        ' table. Only HS, PS, YS and WS have one; a table of any other prefix gets
                        ' no section, as a table of no listed layer.
                        Select Case Mid(TabNameStr, 1, 2)
                            Case "HS", "PS"
                                ' Each prefix permits exactly one code, so each list holds a
                                ' single entry.
                                objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040200,',','+Code+',')=0", Conn)
                            Case "YS"
                                objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040000,',','+Code+',')=0", Conn)
                            Case "WS"
                                objCmd = New OleDbCommand("Select * From [" & TabNameStr & "] Where Instr(1,',040100,',','+Code+',')=0", Conn)
                            Case Else
                                ' Continue For leaves the Try and this Select at once, so not even
                                ' the closing blank lines are written. The count query above has
                                ' already run for this table by this point.
                                Continue For
                        End Select

                        objRd = objCmd.ExecuteReader()
                        RecID = 1
                        While objRd.Read
                            Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在提取【" & TabNameStr & "】排水管线对象编码错误的记录，请稍候...<" & RecID.ToString & ">"

                            ' Line tables are identified by Lno rather than Exp_No, so a line
                            ' table without Lno throws here and is handled by the Catch.
                            PDH = objRd("Lno")

                            WrongNum = WrongNum + 1

                            If WrongNum = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】管线对象编码错误的记录如下：" & vbCrLf)
                            End If

                            ' The prefix is matched again to print the expected code. Only HS, PS,
                            ' YS and WS get past the Continue For above, so every printed row
                            ' receives one of these three messages.
                            Select Case Mid(TabNameStr, 1, 2)
                                Case "HS", "PS"
                                    Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040200】" & vbCrLf)
                                Case "YS"
                                    Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040000】" & vbCrLf)
                                Case "WS"
                                    Print(1, Format(WrongNum) & vbTab & PDH & vbTab & "管线对象编码【" & objRd("Code") & "】错误，正确应该是【040100】" & vbCrLf)
                            End Select

                            RecID = RecID + 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)

                        If WrongNum <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】管线对象编码错误的记录如下：" & vbCrLf & vbCrLf)

                            Print(1, "管线检查" & RecNumMax.ToString & "条记录，没有发现管线对象编码错误的记录！" & vbCrLf)
                        Else
                            ' Line summaries use their own wording but the same percentage rule as
                            ' the point summaries.
                            Print(1, "管线检查" & RecNumMax.ToString & "条记录，一共发现" & WrongNum.ToString & "条记录管线对象编码错误，占" & Format((100 * WrongNum) / (RecNumMax), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
            End Select

        Next i

        ' Closing file 1 flushes the report so it can be read once the function returns. The
        ' connection is released only after every selected table has been handled.
        FileClose(1)
        Conn.Close()
        ' True means the report was written, not that the data passed. The error counts appear
        ' only in the report file.
        ExamePipePSDXBM = True
    End Function

End Class
