' Checks the structure of an Access database against fixed per-table column standards and writes
' the findings to a dated text report. ExameDatabaseStructure opens the file through OLE DB and
' creates a result folder beside it. It then walks the table names held in ListBoxSelect, loads
' each table, and compares every column's upper-cased name, .NET type and text width with the
' lists for that table's group. Findings are numbered per table, and a table whose count of
' recognised columns differs from its group's total gets one extra finding. Selected names that
' match no group are listed at the end. The form fields Conn, ExameTimeStr and WrongFileNameStr
' are set here, and the report goes through file number 1, which must be free when the method
' starts.
Imports System.Data.OleDb
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    '检查数据库结构，占据一个函数
    Public Function ExameDatabaseStructure(ByVal NewFileStr As String) As Boolean
        ' Adpt and Dtable are created anew for every table in the loop. Filling loads all rows as
        ' well as the column metadata, although only the metadata is read below.
        Dim Adpt As OleDbDataAdapter
        Dim Dtable As DataTable
        ' x walks the items of ListBoxSelect, and i walks the columns of the current table.
        Dim x As Integer
        Dim i As Integer
        Dim TableNameStr As String
        '数据库表名称
        Dim ColumnName As String
        '字段名称
        Dim ColumnCount As Long
        '表的字段数
        Dim ColumnTypeName As String
        '数据库中字段类型名称
        Dim ColumnWidth As Integer
        '字段宽度
        Dim BaseName As String
        Dim FilePathStr As String
        ' WrongCount numbers the findings inside one table's section. It is reset for each table,
        ' so numbering restarts at 1 in every section and the summary line shows that table's own
        ' total.
        Dim WrongCount As Long
        ' ValidColumnCount counts columns whose names are on the current group's standard lists,
        ' with LJM excepted. After the column loop it is compared with the group total: 39, 43,
        ' 37, 36, 38, 33 or 21.
        Dim ValidColumnCount As Integer
        '有效字段计数
        Dim InvalidColumnCount As Integer
        '无效字段计数，按理应该等于0
        Dim OtherTableNameStr As String
        '多余的表名称
        ExameTimeStr = ""
        ' BaseName names the per-database result folder, and FilePathStr is its parent.
        ' FilePathStr is joined to "检查结果\" with no separator added, so it has to end in a path
        ' separator for the folders to land inside that directory.
        BaseName = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)
        ' ExameTimeStr joins DateStr with hour, minute and second, separated by the full-width
        ' colon "："; an ASCII colon is not allowed in Windows file names, and this string becomes
        ' part of the report's name. The parts are not zero-padded, so 9:05:07 gives "9：5：7".
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        ' A new connection replaces whatever Conn held. It stays open through the whole table loop
        ' and is closed either on the open-failure path or after the report is finished.
        Conn = New OleDbConnection
        Try
            ' Jet 4.0 is tried first. The path is wrapped in single quotes so that spaces in it
            ' stay part of the Data Source value. If Jet cannot open the file, for example an
            ' .accdb that Jet does not read, control drops to the ACE attempt.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & "'" & NewFileStr & "'" & ";Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                ' Second attempt uses the ACE 12.0 provider, which reads both .mdb and .accdb
                ' files.
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & "'" & NewFileStr & "'" & ";Persist Security Info=False"
                Conn.Open()
            Catch
                ' Both providers failed. The method returns False before any folder or report file
                ' is created, so a False result means nothing was written for this database.
                Conn.Close()
                ExameDatabaseStructure = False
                Exit Function
            End Try
        End Try
        '首先创建检查结果文件夹
        WrongCount = 0
        Try
            ' MkDir raises an error when the directory already exists, so the three levels (result
            ' root, per-database folder, per-date folder) are tried in cascade. On a first run
            ' this block creates all three. If the root already exists, it throws at once and the
            ' next block starts from the database level.
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & BaseName & "\")
            MkDir(FilePathStr & "检查结果\" & BaseName & "\" & DateStr & "\")
        Catch
            Try
                ' Reached when the root folder already exists, for example when another database
                ' in the same directory was checked before. Only the database and date folders are
                ' made here.
                MkDir(FilePathStr & "检查结果\" & BaseName & "\")
                MkDir(FilePathStr & "检查结果\" & BaseName & "\" & DateStr & "\")
            Catch
                Try
                    ' Reached when the database folder exists too, for example when the same
                    ' database is checked again on a new date. If even the date folder exists, the
                    ' error is swallowed and the existing folder is reused for the new report.
                    MkDir(FilePathStr & "检查结果\" & BaseName & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try
        ' WrongFileNameStr is a form field, so the path of the latest report remains readable
        ' elsewhere in the form after this method returns. The seconds in ExameTimeStr keep
        ' successive runs apart; two runs within the same second produce the same name.
        WrongFileNameStr = FilePathStr & "检查结果\" & BaseName & "\" & DateStr & "\【1.检查数据库结构-" & ExameTimeStr & "】.TXT"
        ' Output mode creates the file or truncates an existing one of the same name. The file
        ' number is fixed at 1, so no other file may hold that number now. Every Print below
        ' writes to it until FileClose(1) at the end.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' Print adds no line break of its own, so every line written to the report carries an
        ' explicit vbCrLf.
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "数据库文件<" & BaseName & ">，数据库结构情况如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)
        ' OtherTableNameStr collects, one per line, the selected table names that fall into no
        ' known group. It is printed once after the loop.
        OtherTableNameStr = ""
        ' Only the names in ListBoxSelect are checked, not every table in the file. An empty list
        ' yields a report holding just the header block.
        For x = 0 To ListBoxSelect.Items.Count - 1
            ' Per-table counters are cleared here so each section's numbering and totals cover
            ' only the current table.
            WrongCount = 0
            ValidColumnCount = 0
            InvalidColumnCount = 0
            ' UCase lets the Select Case tests below match however the names were stored; column
            ' names are upper-cased the same way. The upper-cased form is also what appears in the
            ' report and in the query text.
            TableNameStr = UCase(ListBoxSelect.Items(x))
            ' DoEvents lets the form repaint the status label and respond between tables, since
            ' the whole check runs on the UI thread.
            Application.DoEvents()
            ToolStripStatusLabel2.Text = "正在检查数据库结构，请稍候...【" & TableNameStr & "】"
            ' The table name is wrapped in square brackets so names with spaces or reserved words
            ' can be queried. Any closing bracket in it is doubled first so it does not end the
            ' bracketed name early.
            Adpt = New OleDbDataAdapter("Select * From [" & TableNameStr.Replace("]", "]]") & "]", Conn)
            Dtable = New DataTable
            ' AddWithKey makes Fill copy schema details from the provider, including MaxLength on
            ' text columns. With the default Add action, MaxLength stays -1, and every width rule
            ' below would report that column.
            Adpt.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Try
                ' A failed load is handed to PrintExameError and the table is skipped. No section
                ' header or summary for it is written here, and it is not added to
                ' OtherTableNameStr.
                Adpt.Fill(Dtable)
            Catch
                Call PrintExameError(TableNameStr, Nothing)
                Continue For
            End Try
            ' ColumnCount is the raw number of columns, including LJM and unrecognised ones. It is
            ' the figure shown in the summary line, not the valid count.
            ColumnCount = Dtable.Columns.Count
            Print(1, "----------------------------------------------------------------------" & vbCrLf)
            Print(1, "检查数据库表【" & TableNameStr & "】" & vbCrLf)
            '检查查询到的数据库有哪些表名不在标准库中，添加到其他数据库中
            Select Case TableNameStr
                ' Pipe tables expect 25 text, 6 long-integer, 5 double and 3 date columns, 39 in
                ' all. The four prefixes share one standard, so YS_PIPE and WS_PIPE, for instance,
                ' are checked identically.
                Case "HS_PIPE", "YS_PIPE", "WS_PIPE", "PS_PIPE"
                    For i = 0 To ColumnCount - 1
                        ' DataType.Name gives the .NET type the provider mapped the column to. An
                        ' Access Text column reads "STRING", Long Integer "INT32", Double "DOUBLE"
                        ' and Date/Time "DATETIME".
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ' MaxLength only carries a width for text columns and is -1 otherwise, so
                        ' it is read only inside the text branch.
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            ' Text columns. A listed column that is not a String gets one type
                            ' finding and no width check. The width rules are separate If blocks,
                            ' and in this group each name appears in exactly one of them, so a
                            ' column yields at most one width finding. Either way it still counts
                            ' as valid, because the count measures which standard names are
                            ' present, not whether they are correct.
                            Case "PRJ_NO", "PRJ_NAME", "LNO", "S_POINT", "E_POINT", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "CODE", _
                                 "MATERIAL", "SHAPETYPE", "PSIZE", "FLOWDIR", _
                                 "EMBED", "INTERFACE", "ADDRESS", "DATASOURCE", _
                                 "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", _
                                 "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "FLOWDIR" Or ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        ' Example: a FLOWDIR column defined as Text(2) produces
                                        ' "n、字段：FLOWDIR,宽度2是错误的，标准值为1", where n is WrongCount
                                        ' after the increment.
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If ColumnName = "TYPE" And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If ColumnName = "EMBED" And ColumnWidth <> 8 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NO" Or ColumnName = "SHAPETYPE") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (ColumnName = "S_POINT" Or ColumnName = "E_POINT") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (ColumnName = "MATERIAL" Or ColumnName = "PSIZE" Or ColumnName = "INTERFACE") And ColumnWidth <> 20 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If ColumnName = "LNO" And ColumnWidth <> 23 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为23" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    ' Example: a NOTE column left at the Access default Text(255)
                                    ' fails here, with 255 shown as the wrong width and 100 as the
                                    ' standard.
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    ' The type finding replaces every width check for this column.
                                    ' For example, a Number column named CODE is reported once, as
                                    ' not text.
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            ' Long-integer columns. LJM is type-checked here but never counted as
                            ' valid, and since it has a Case of its own it is not reported as an
                            ' invalid name either. The column is therefore optional, and the 39
                            ' total is the same with or without it. An Access Integer column maps
                            ' to Int16 and so fails the INT32 test.
                            Case "GRADE", "PRESSURE_TYPE", "INVERT_SILPHON", "SERVICELIFE", _
                                 "PLAN", "PIPE_TYPE", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            ' Double columns. A Single-precision column reads "SINGLE" and is
                            ' reported as the wrong type.
                            Case "S_DEEP", "IN_ELEV", "E_DEEP", "OUT_ELEV", "PIPELENGTH"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            ' Date columns must map to DateTime. They, like the double and
                            ' long-integer groups, have no width rule.
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            ' Any name not on the lists is reported as an invalid field. It raises
                            ' WrongCount but not ValidColumnCount.
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: all 39 names plus LJM plus an extra column FOO give ColumnCount 41,
                    ' one invalid-field finding and ValidColumnCount 39, so no count finding is
                    ' added and the summary shows 41 fields and 1 error. If PSIZE were missing
                    ' instead, ValidColumnCount is 38 and this finding is added. Missing names are
                    ' never listed one by one, only the shortfall.
                    If ValidColumnCount <> 39 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        ' This finding follows a blank line and uses "." after its number instead
                        ' of "、", which sets it apart from the per-column findings. It also raises
                        ' WrongCount, so the summary total can exceed the number of column
                        ' findings by one.
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为39" & vbCrLf)
                    End If
                ' Conduit tables expect 26 text, 5 long-integer, 9 double and 3 date columns, 43
                ' in all. CONDUIT_STYLE1/2 are added and PSIZE is dropped from the text list.
                ' Otherwise the text rules match the pipe group.
                Case "HS_CONDUIT", "YS_CONDUIT", "WS_CONDUIT", "PS_CONDUIT"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            Case "PRJ_NO", "PRJ_NAME", "LNO", "S_POINT", "E_POINT", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "CONDUIT_STYLE1", "CONDUIT_STYLE2", _
                                 "TYPE", "CODE", "MATERIAL", "SHAPETYPE", _
                                 "FLOWDIR", "EMBED", "INTERFACE", "ADDRESS", _
                                 "DATASOURCE", "SUNIT", "STATUS", "ENAME", _
                                 "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "FLOWDIR" Or ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    ' CONDUIT_STYLE1 shares the 4-character rule with TYPE, and
                                    ' CONDUIT_STYLE2 later shares the 20-character rule with
                                    ' MATERIAL and INTERFACE.
                                    If (ColumnName = "CONDUIT_STYLE1" Or ColumnName = "TYPE") And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If ColumnName = "EMBED" And ColumnWidth <> 8 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NO" Or ColumnName = "SHAPETYPE") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (ColumnName = "S_POINT" Or ColumnName = "E_POINT") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (ColumnName = "CONDUIT_STYLE2" Or ColumnName = "MATERIAL" Or ColumnName = "INTERFACE") And ColumnWidth <> 20 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If ColumnName = "LNO" And ColumnWidth <> 23 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为23" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            ' SHAPE_XYDATA and CONDUIT_TYPE replace the pipe group's
                            ' PRESSURE_TYPE, INVERT_SILPHON and PIPE_TYPE. LJM is again optional
                            ' and uncounted.
                            Case "GRADE", "SERVICELIFE", "SHAPE_XYDATA", "PLAN", "CONDUIT_TYPE", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            ' The four SHAPE_DATA columns join the pipe group's depth, elevation
                            ' and length columns, giving the 9 doubles.
                            Case "S_DEEP", "IN_ELEV", "E_DEEP", "OUT_ELEV", _
                                 "SHAPE_DATA1", "SHAPE_DATA2", "SHAPE_DATA3", "SHAPE_DATA4", "PIPELENGTH"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: a conduit table built from the pipe standard keeps 24 text, 3 long,
                    ' 5 double and 3 date names, so ValidColumnCount is 35. PSIZE, PRESSURE_TYPE,
                    ' INVERT_SILPHON and PIPE_TYPE each give an invalid-field finding, and this
                    ' check adds a fifth.
                    If ValidColumnCount <> 43 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为43" & vbCrLf)
                    End If
                ' River tables match a Case with no body. No column is examined, WrongCount stays
                ' 0, and the name is not listed as extra, so the section reports its fields with
                ' no error. VB Select Case does not fall through, so an empty Case simply does
                ' nothing.
                Case "HS_RIVER", "YS_RIVER", "WS_RIVER", "PS_RIVER"
                ' Manhole tables expect 24 text, 3 long-integer, 7 double and 3 date columns, 37
                ' in all. They are point features, with MAPCODE and EXP_NO in place of the pipe
                ' group's line and end-point columns.
                Case "HS_MANHOLE", "YS_MANHOLE", "WS_MANHOLE", "PS_MANHOLE"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", _
                                 "CODE", "MODEL", "WELLSHAPE", "WELLSIZE", _
                                 "WELLMATERIAL", "ADDRESS", "DATASOURCE", "VISIBILITY", _
                                 "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", _
                                 "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    ' VISIBILITY shares the 4-character rule with TYPE in every
                                    ' point-type group.
                                    If (ColumnName = "TYPE" Or ColumnName = "VISIBILITY") And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If ColumnName = "WELLSHAPE" And ColumnWidth <> 8 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NO" Or ColumnName = "WELLMATERIAL") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    ' MAPCODE shares the 11-character rule with the two system
                                    ' identifiers.
                                    If (ColumnName = "MAPCODE" Or ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    ' EXP_NO and OFFSET take 18 characters here, the width given
                                    ' to S_POINT and E_POINT in the line groups.
                                    If (ColumnName = "EXP_NO" Or ColumnName = "OFFSET") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (ColumnName = "MODEL" Or ColumnName = "WELLSIZE") And ColumnWidth <> 20 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            ' WELLPIPES, POINTPOSITION and MANHOLE_TYPE make the 3 counted long
                            ' integers; LJM is optional as before.
                            Case "WELLPIPES", "POINTPOSITION", "MANHOLE_TYPE", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            ' The seven doubles include the X and Y coordinates, which must be
                            ' Double rather than Single or Decimal to pass.
                            Case "X", "Y", "HIGH", "WELLDEEP", _
                                 "ROTATION", "WATERDEEP", "MUDDEEP"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查双精度型结束
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查日期型结束
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: a manhole table with WATERDEEP and MUDDEEP removed has
                    ' ValidColumnCount 35, so only this one finding appears, while the summary
                    ' shows the two fewer columns in ColumnCount.
                    If ValidColumnCount <> 37 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为37" & vbCrLf)
                    End If
                ' Comb tables expect 24 text, 4 long-integer, 5 double and 3 date columns, 36 in
                ' all. The empty string in the text list is not among the 24 named columns.
                Case "HS_COMB", "YS_COMB", "WS_COMB", "PS_COMB"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", _
                                 "CODE", "WELLSHAPE", "WELLSIZE", "WELLMATERIAL", _
                                 "MODEL", "ADDRESS", "DATASOURCE", "VISIBILITY", _
                                 "SUNIT", "", "STATUS", "ENAME", _
                                 "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (ColumnName = "TYPE" Or ColumnName = "VISIBILITY") And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If ColumnName = "WELLSHAPE" And ColumnWidth <> 8 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NO" Or ColumnName = "WELLMATERIAL") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "MAPCODE" Or ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (ColumnName = "EXP_NO" Or ColumnName = "OFFSET") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (ColumnName = "MODEL" Or ColumnName = "WELLSIZE") And ColumnWidth <> 20 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            ' INLET_TYPE and COMB_TYPE join WELLPIPES and POINTPOSITION as the 4
                            ' counted long integers.
                            Case "INLET_TYPE", "WELLPIPES", "POINTPOSITION", "COMB_TYPE", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            ' Unlike manholes, comb tables list no WATERDEEP or MUDDEEP, so such
                            ' columns here fall to Case Else as invalid.
                            Case "X", "Y", "HIGH", "WELLDEEP", "ROTATION"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查双精度型结束
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查日期型结束
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: a comb table copied from the manhole standard loses MANHOLE_TYPE,
                    ' WATERDEEP and MUDDEEP as invalid fields and lacks INLET_TYPE and COMB_TYPE.
                    ' That gives ValidColumnCount 34 and four findings in all.
                    If ValidColumnCount <> 36 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为36" & vbCrLf)
                    End If
                ' Outfall tables expect 23 named text, 4 long-integer, 8 double and 3 date
                ' columns, 38 in all. The empty string in the text list does not count toward the
                ' 23.
                Case "HS_OUTFALL", "YS_OUTFALL", "WS_OUTFALL", "PS_OUTFALL"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OUTFALLSHAPE", _
                                 "OFFSET", "CODE", "FLAP_MATERAIL", "RECEIVEWATER", _
                                 "ADDRESS", "DATASOURCE", "VISIBILITY", "SUNIT", _
                                 "", "STATUS", "ENAME", "DESIGN_DEPT", _
                                 "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (ColumnName = "TYPE" Or ColumnName = "VISIBILITY") And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    ' Three names share the 10-character rule here. Names must
                                    ' match character for character after upper-casing, so a
                                    ' database column spelled any other way lands in Case Else.
                                    If (ColumnName = "PRJ_NO" Or ColumnName = "OUTFALLSHAPE" Or ColumnName = "FLAP_MATERAIL") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "MAPCODE" Or ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (ColumnName = "EXP_NO" Or ColumnName = "OFFSET") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If ColumnName = "RECEIVEWATER" And ColumnWidth <> 20 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            ' OUTFALLTYPE and OUTFALL_TYPE are distinct names, and both are
                            ' expected as separate long-integer columns.
                            Case "OUTFALLTYPE", "POINTPOSITION", "OUTFALL_TYPE", "FLAP", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            ' FLAP_DIAMETER, FLAP_TOPELE and FLAP_BOTELE describe the flap and go
                            ' with the FLAP and FLAP_MATERAIL columns above.
                            Case "X", "Y", "HIGH", "BOTTOM_ELEV", _
                                 "ROTATION", "FLAP_DIAMETER", "FLAP_TOPELE", "FLAP_BOTELE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查双精度型结束
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                                '检查日期型结束
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' The 38 counts each listed name once. A missing flap column lowers the count
                    ' by one and adds only this finding.
                    If ValidColumnCount <> 38 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为38" & vbCrLf)
                    End If
                ' Plain point tables expect 20 text, 3 long-integer, 7 double and 3 date columns,
                ' 33 in all. They are the manhole standard without MODEL, WELLSHAPE, WELLSIZE and
                ' WELLMATERIAL, with POINT_TYPE in place of MANHOLE_TYPE.
                Case "HS_POINT", "YS_POINT", "WS_POINT", "PS_POINT"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", _
                                 "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", _
                                 "CODE", "ADDRESS", "DATASOURCE", "VISIBILITY", _
                                 "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", _
                                 "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If (ColumnName = "DATASOURCE" Or ColumnName = "STATUS") And ColumnWidth <> 1 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (ColumnName = "TYPE" Or ColumnName = "VISIBILITY") And ColumnWidth <> 4 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If ColumnName = "CODE" And ColumnWidth <> 6 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    ' Only PRJ_NO keeps the 10-character rule here, since this
                                    ' group has no WELLMATERIAL.
                                    If ColumnName = "PRJ_NO" And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "MAPCODE" Or ColumnName = "SEWAGESYSTEM_ID" Or ColumnName = "STORMSYSTEM_ID") And ColumnWidth <> 11 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (ColumnName = "EXP_NO" Or ColumnName = "OFFSET") And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (ColumnName = "PRJ_NAME" Or ColumnName = "SUNIT" Or ColumnName = "ENAME" Or ColumnName = "DESIGN_DEPT" Or ColumnName = "CONSTER_DEPT" Or ColumnName = "BELONG" Or ColumnName = "OPERATOR") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If ColumnName = "ADDRESS" And ColumnWidth <> 80 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If ColumnName = "NOTE" And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                '检查文本类型结束
                                ValidColumnCount += 1
                            Case "WELLPIPES", "POINTPOSITION", "POINT_TYPE", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            Case "X", "Y", "HIGH", "WELLDEEP", _
                                 "ROTATION", "WATERDEEP", "MUDDEEP"
                                '检查类型和宽度
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            Case "SDATE", "UPDATETIME", "MDATE"
                                '检查类型和宽度
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: a manhole table checked as a point table reports its four well text
                    ' columns and MANHOLE_TYPE as invalid. Its count is 32, lacking POINT_TYPE, so
                    ' this adds a sixth finding.
                    If ValidColumnCount <> 33 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为33" & vbCrLf)
                    End If
                ' Weir tables, and each group on the following lines down to dischargers, match an
                ' empty Case. Their columns are not checked and they are not listed as extra.
                Case "HS_WEIR", "YS_WEIR", "WS_WEIR", "PS_WEIR"
                Case "HS_GATE", "YS_GATE", "WS_GATE", "PS_GATE"
                Case "HS_VALVE", "YS_VALVE", "WS_VALVE", "PS_VALVE"
                Case "HS_PUMPSTATION", "YS_PUMPSTATION", "WS_PUMPSTATION", "PS_PUMPSTATION"
                Case "HS_RETENTION", "YS_RETENTION", "WS_RETENTION", "PS_RETENTION"
                Case "HS_WWTP", "YS_WWTP", "WS_WWTP", "PS_WWTP"
                Case "HS_STP", "YS_STP", "WS_STP", "PS_STP"
                Case "HS_RIVERNODE", "YS_RIVERNODE", "WS_RIVERNODE", "PS_RIVERNODE"
                Case "HS_FLOOD", "YS_FLOOD", "WS_FLOOD", "PS_FLOOD"
                ' The discharger Case is separate from the detection group below. Since Select
                ' Case never falls through, discharger tables get no column checks.
                Case "HS_DISCHARGER", "YS_DISCHARGER", "WS_DISCHARGER", "PS_DISCHARGER"
                ' Detection-result tables use their own vocabulary: 14 text, 3 long-integer, 2
                ' double and 2 date columns, 21 in all. They have no SDATE, UPDATETIME or MDATE.
                ' S_POINT and E_POINT take 14 characters here rather than 18, and EXP_NO takes 26.
                Case "HS_DETECT_ZY", "YS_DETECT_ZY", "WS_DETECT_ZY", "PS_DETECT_ZY"
                    For i = 0 To ColumnCount - 1
                        ColumnName = Dtable.Columns(i).ColumnName.ToUpper
                        ColumnTypeName = Dtable.Columns(i).DataType.Name.ToUpper
                        ColumnWidth = Dtable.Columns(i).MaxLength
                        Select Case ColumnName
                            ' DETECT_METHOD has no width rule below, so only its text type is
                            ' checked.
                            Case "WORKID", "EXP_NO", "S_POINT", "E_POINT", _
                                 "DETECTDEP", "DETECT_PERSON", "DETECT_METHOD", "PIPE_BLOCK", _
                                 "FUNC_DEFECT", "STRUCT_DEFECT", "PROBLEM", "VIDEO_FILENAME", _
                                 "REPORT_DEPT", "NOTE"
                                '检查类型和宽度
                                If ColumnTypeName = "STRING" Then
                                    If ColumnName = "DETECT_DIR" And ColumnWidth <> 8 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (ColumnName = "FUNC_DEFECT" Or ColumnName = "STRUCT_DEFECT") And ColumnWidth <> 10 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (ColumnName = "S_POINT" Or ColumnName = "E_POINT") And ColumnWidth <> 14 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为14" & vbCrLf)
                                    End If
                                    If ColumnName = "WORKID" And ColumnWidth <> 18 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If ColumnName = "EXP_NO" And ColumnWidth <> 26 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为26" & vbCrLf)
                                    End If
                                    If ColumnName = "DETECT_PERSON" And ColumnWidth <> 30 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为30" & vbCrLf)
                                    End If
                                    If (ColumnName = "DETECTDEP" Or ColumnName = "REPORT_DEPT") And ColumnWidth <> 50 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If (ColumnName = "PIPE_BLOCK" Or ColumnName = "VIDEO_FILENAME" Or ColumnName = "NOTE") And ColumnWidth <> 100 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                    ' PROBLEM is held to 255 characters, the largest size an
                                    ' Access Text field takes.
                                    If ColumnName = "PROBLEM" And ColumnWidth <> 255 Then
                                        WrongCount += 1
                                        Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",宽度" & ColumnWidth & "是错误的，标准值为255" & vbCrLf)
                                    End If
                                Else
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            ' DETECT_DIR, FUNC_CLASS and STRUCT_CLASS are the 3 counted long
                            ' integers; LJM stays optional.
                            Case "DETECT_DIR", "FUNC_CLASS", "STRUCT_CLASS", "LJM"
                                '检查类型和宽度
                                If ColumnTypeName <> "INT32" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If ColumnName <> "LJM" Then
                                    ValidColumnCount += 1
                                End If
                            Case "REPAIR_INDEX", "MAINTAIN_INDEX"
                                If ColumnTypeName <> "DOUBLE" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            ' SAMPLETIME and REPORTDATE are the only date columns here; the SDATE,
                            ' UPDATETIME and MDATE used elsewhere fall to Case Else in this group.
                            Case "SAMPLETIME", "REPORTDATE"
                                If ColumnTypeName <> "DATETIME" Then
                                    WrongCount += 1
                                    Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidColumnCount += 1
                            Case Else
                                InvalidColumnCount += 1
                                WrongCount += 1
                                Print(1, WrongCount.ToString & "、字段：" & ColumnName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next i
                    ' Example: a detection table holding the 21 names plus LJM and SDATE gives one
                    ' invalid-field finding, no count finding, and a summary of 23 fields with 1
                    ' error.
                    If ValidColumnCount <> 21 Then
                        WrongCount += 1
                        Print(1, vbCrLf)
                        Print(1, WrongCount.ToString & ".数据库表<" & TableNameStr & ">有效字段数量为" & ValidColumnCount.ToString & "是错误的，标准的有效字段数应为21" & vbCrLf)
                    End If
                Case Else
                    ' Ungrouped names are joined with a line break before each one except the
                    ' first. For example, "ABC" then "DEF" builds "ABC", then "ABC" & vbCrLf &
                    ' "DEF".
                    OtherTableNameStr = IIf(OtherTableNameStr = "", "", OtherTableNameStr & vbCrLf) & TableNameStr
            End Select
            ' The summary is written for every table that loaded, including ungrouped and
            ' empty-Case ones, which always show their ColumnCount and no errors.
            Print(1, vbCrLf)
            ' Example: a pipe table with two width findings and a count finding prints
            ' "检查字段数40个，发现3个错误字段。", counting the table-level finding along with the column ones.
            If WrongCount = 0 Then
                Print(1, "检查字段数" & ColumnCount.ToString & "个，没有发现错误字段。" & vbCrLf)
            Else
                Print(1, "检查字段数" & ColumnCount.ToString & "个，发现" & WrongCount.ToString & "个错误字段。" & vbCrLf)
            End If
            Print(1, vbCrLf & vbCrLf)
        Next
        ' The footer appears only when some selected name fell into no group. Otherwise the report
        ' ends after the last table's section, with no closing rule.
        If OtherTableNameStr <> "" Then
            Print(1, vbCrLf & vbCrLf)
            Print(1, "----------------------------------------------------------------------" & vbCrLf)
            Print(1, "数据库多余的表名称：" & vbCrLf & OtherTableNameStr & vbCrLf)
            Print(1, "======================================================================")
        End If
        ' Closing file number 1 flushes the report and frees the number for other file use in the
        ' program.
        FileClose(1)
        ' The connection is closed but stays in the Conn field, so later code that reuses Conn
        ' must open it again.
        Conn.Close()
        ' True means the report was written, not that the database matched the standard. The
        ' findings exist only in the file at WrongFileNameStr.
        ExameDatabaseStructure = True
    End Function

End Class
