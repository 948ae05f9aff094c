' Checks the street code held inside each record's identifier for every table chosen in
' ListBoxSelect, and writes what it finds to a text report. The valid codes come from the
' 深圳市街道行政区划代码 table of a standard database in CurrentPathStr when that can be read, and otherwise
' from a built-in list. Either way they end up as one comma-ended string. The survey database is
' then opened and the report folders are made. Each selected table is counted and then queried for
' records whose code is not in that string: point tables through Exp_No, line tables through Lno.
Imports System.Data.OleDb
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

#Region "排水管线,检查街道行政区划代码(PIPE/OUTFALL/CONDUIT/MANHOLE/CHANNEL/WELL/SEAWALL/SLUICEGATE/PUMPSTATION)"
    ''' <summary>
    ''' Checks the street code of every record in each table listed in ListBoxSelect and writes one
    ''' report per run. Returns False only when the survey database cannot be opened; a failing
    ''' table is noted in the report and still ends in True.
    ''' </summary>
    Public Function ExamePipePSJDDM(ByVal NewFileStr As String) As Boolean
        Dim FileNameStr As String = ""
        Dim FilePathStr As String = ""
        Dim RECNUMMAX As Long = 0
        Dim TableKindStr As String

        Dim JDDM As Long = 0
        Dim JDDMAllStr As String = ""

        ' Name and folder of the survey file both go into the report path below. That path also
        ' embeds ExameTimeStr, which uses full-width colons because an ASCII colon cannot appear
        ' in a Windows file name.
        FileNameStr = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)

        '检查时间
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        '检查街道代码参数是否导入，没有导入的情况下，用默认的参数检查。
        If Dir(CurrentPathStr & "排水设施数据标准.mdb", FileAttribute.Normal) <> "" Then
            ' Jet is tried first, then ACE. If both fail, the query below throws, its catch
            ' swallows the error, and JDDMAllStr stays empty so the built-in list is used.
            ConnCS = New OleDbConnection
            Try
                ConnCS.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                ConnCS.Open()
            Catch
                Try                           '检查access版本问题！      
                    ConnCS.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                    ConnCS.Open()
                Catch

                End Try
            End Try
            Try
                objCmd = New OleDbCommand("Select * From 深圳市街道行政区划代码", ConnCS)
                objRd = objCmd.ExecuteReader
                JDDMAllStr = ""
                Do While objRd.Read
                    ' DoEvents lets the form repaint the status text and stay responsive while
                    ' rows are read.
                    Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在初始化街道代码检查参数，请稍候..."
                    ' Each code is followed by a comma, so two rows "03001" and "03002" give
                    ' "03001,03002,". With the leading comma added in the SQL, every entry,
                    ' including the last, sits between two commas.
                    JDDMAllStr = JDDMAllStr & objRd.Item("街道代码") & ","
                Loop
                objRd.Close()
            Catch
            End Try
            ' ConnCS is closed here, since it is only needed to build the code list.
            ConnCS.Close()
        End If

        ' An empty string means the standard database was missing, could not be read or had no
        ' rows. The fixed codes below then serve, in the same comma-ended form.
        If JDDMAllStr = "" Then
            JDDMAllStr = JDDMAllStr & "03001,03002,03003,03004,03005,03006,03007,03008,03009,03010,"
            JDDMAllStr = JDDMAllStr & "04001,04002,04004,04005,04006,04007,04008,04009,04010,04011,"
            JDDMAllStr = JDDMAllStr & "05001,05002,05003,05005,05006,05007,05008,05009,"
            JDDMAllStr = JDDMAllStr & "06017,06018,06019,06020,06021,06022,06023,06024,06025,06026,06027,06028,06029,06030,06031,06032,"
            JDDMAllStr = JDDMAllStr & "07003,07006,07009,07010,07011,07012,07013,07014,07015,07016,07017,07018,07020,"
            JDDMAllStr = JDDMAllStr & "08001,08002,08003,08004,"
            JDDMAllStr = JDDMAllStr & "09001,09002,09003,09004,09005,09006,"
            JDDMAllStr = JDDMAllStr & "10001,10002,10002,10003,10004,10005,10006,"
        End If
        ' If both providers fail here, the check ends with False before any folder or report is
        ' made.
        Conn = New OleDbConnection
        Try
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try                           '检查access版本问题！      
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Conn.Close()
                Return False
            End Try

        End Try

        '新建“检查结果”文件夹和按照退件批次命名的批次文件夹

        Try
            ' MkDir throws when a folder already exists, so each fallback retries from the next
            ' deeper level. When even the date folder exists, the last catch ignores the error and
            ' the report is written into it.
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

        '写入错误记录
        '检查结果
        WrongFileNameStr = FilePathStr & "检查结果\" & FileNameStr & "\" & DateStr & "\【8.检查街道行政区划代码-" & ExameTimeStr & "】" & ".TXT"
        '检查时间
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' FileOpen in Output mode creates or overwrites the report file; everything below writes
        ' to file number 1 until FileClose.
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "排水管线街道行政区划代码存在问题如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        ' Tables are checked in list order, and each adds its own section to the same report.
        For i As Integer = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items.Item(i).ToString.ToUpper
            ' Mid from position 4 drops the first three characters, so a selected name "ABCPIPE"
            ' reaches the PIPE branch. A name that matches neither case list writes nothing to the
            ' report.
            TableKindStr = Mid(TabNameStr, 4)           '取得表名字！
            '检查总记录数！
            ' Reset so a failed count does not carry the previous table's total.
            RECNUMMAX = 0
            Try
                ' The count supplies the total shown in the summary line and the divisor of the
                ' percentage.
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax " & " From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader()               '取出数据
                If objRd.Read() Then

                    RECNUMMAX = objRd.Item("RecNumMax")
                End If
                objRd.Close()
            Catch

            End Try
            '开始校验
            Select Case TableKindStr
                ' These table kinds are checked through Exp_No; the next case handles those
                ' checked through Lno.
                Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                    '提取！
                    Try
                        ' Characters 7 to 11 of Exp_No hold the street code. A record is reported
                        ' when that text, wrapped in commas, is not a whole entry of the list, so
                        ' a short or empty piece is reported too. Replace doubles any quote so the
                        ' list stays one SQL string literal.
                        objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where Instr(1,'," & Replace(JDDMAllStr, "'", "''") & "',','+Mid(Exp_No,7,5)+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()               '取出数据
                        ' JDDM counts the reported records of the current table and restarts at
                        ' zero for each table.
                        JDDM = 0
                        Do While objRd.Read()
                            Application.DoEvents()
                            JDDM = JDDM + 1

                            ToolStripStatusLabel2.Text = "正在提取点【" & TabNameStr & "】排水管线街道行政区划代码错误的记录，请稍候...<" & JDDM.ToString & ">"
                            PDH = objRd.Item("Exp_No")

                            ' The section header is written only when the first bad record
                            ' arrives. A table with none gets its header in the JDDM <= 0 branch
                            ' instead.
                            If JDDM = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(JDDM) & vbTab & PDH & vbCrLf)
                        Loop                          '读取数据
                        objRd.Close()
                        ' A blank line separates the listed records from the summary line.
                        Print(1, vbCrLf)
                        If JDDM <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RECNUMMAX.ToString & "条记录，没有发现排水管线街道行政区划代码错误的记录！" & vbCrLf)
                        Else
                            ' Example: 3 reported records out of 120 give 100*3/120 = 2.5, printed
                            ' as "2.50%".
                            Print(1, "检查" & RECNUMMAX.ToString & "条记录，一共发现" & JDDM.ToString & "条记录街道行政区划代码错误，占" & Format(100 * JDDM / RECNUMMAX, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        ' Any query error, such as a missing Exp_No column, is noted under the
                        ' table's heading.
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    ' Two blank lines close each table's section, whether it ended in a summary or
                    ' an error.
                    Print(1, vbCrLf & vbCrLf)
                Case "PIPE", "CONDUIT", "RIVER"
                    '提取！
                    Try
                        ' Same membership test as above, on Lno. With the list ",03001,03002,", an
                        ' Lno whose characters 7 to 11 are "03002" is found as ",03002,", so Instr
                        ' is non-zero and the record is skipped. "99999" is not found, so that
                        ' record is reported.
                        objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where Instr(1,'," & Replace(JDDMAllStr, "'", "''") & "',','+Mid(Lno,7,5)+',')=0", Conn)
                        objRd = objCmd.ExecuteReader()               '取出数据
                        JDDM = 0
                        Do While objRd.Read()
                            Application.DoEvents()
                            JDDM = JDDM + 1
                            ' The running count in the status text shows progress while a large
                            ' line table is read.
                            ToolStripStatusLabel2.Text = "正在提取线【" & TabNameStr & "】排水管线街道行政区划代码错误的记录，请稍候...<" & JDDM.ToString & ">"
                            PDH = objRd.Item("Lno")

                            If JDDM = 1 Then
                                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf)
                            End If
                            Print(1, Format(JDDM) & vbTab & PDH & vbCrLf)
                        Loop                          '读取数据
                        objRd.Close()
                        Print(1, vbCrLf)
                        If JDDM <= 0 Then
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & RECNUMMAX.ToString & "条记录，没有发现排水管线街道行政区划代码错误的记录！" & vbCrLf)
                        Else
                            Print(1, "检查" & RECNUMMAX.ToString & "条记录，一共发现" & JDDM.ToString & "条记录街道行政区划代码错误，占" & Format(100 * JDDM / RECNUMMAX, "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch
                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                        Print(1, "【" & TabNameStr & "】排水管线街道行政区划代码错误的记录如下：" & vbCrLf & vbCrLf)
                        ' Line tables record query errors the same way as point tables, under
                        ' their own heading.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try

                    Print(1, vbCrLf & vbCrLf)
            End Select
        Next
        ' The report is closed before the connection. True is returned even when some tables
        ' failed, since those failures are already in the report.
        FileClose(1)
        Conn.Close()
        Return True
    End Function
#End Region

End Class
