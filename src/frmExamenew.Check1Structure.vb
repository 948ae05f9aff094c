Imports System.Data.Oledb
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when neither OLE DB provider can open NewFileStr, and in that case no folder
    ''' or report is created. True means the report was written and closed. It says nothing about
    ''' whether structural errors were found, so callers must read the report for that.
    ''' </summary>
    Function ExameDatabaseStructure(ByVal NewFileStr As String) As Boolean
        Dim BaseFileName As String = ""
        Dim BaseFilePathStr As String = "" ' 当前数据库文件的目录

        Dim TableName1 As String = ""
        Dim WrongTableStr As String = ""

        Dim WrongFieldCount As Long
        Dim FieldCount As Integer
        Dim AllFieldCount As Long

        Dim da As System.Data.OleDb.OleDbDataAdapter
        Dim dt As System.Data.DataTable
        Dim TableNum, FieldWidth As Integer
        Dim FieldName, FieldType As String
        Dim InvalidFieldCount, ValidFieldCount As Integer

        ' The three counters are reset again for every table inside the loop. These first
        ' assignments only give them a defined value before the loop.
        WrongFieldCount = 0
        InvalidFieldCount = 0
        ValidFieldCount = 0
        ExameTimeStr = ""
        ' BaseFilePathStr is joined directly to "检查结果\" below with no separator between them. It
        ' must therefore already end with a path separator for the result folder to sit inside the
        ' database's folder.
        BaseFileName = ReturnFileName(NewFileStr)
        BaseFilePathStr = ReturnFilePathStr(NewFileStr)

        ' ExameTimeStr ends up in the report file name, so the time uses full-width colons, since
        ' the ASCII colon is not allowed in Windows file names. Parts are not zero-padded: at
        ' 9:05:07 the text is DateStr, a space, then 9：5：7.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString
        ' Conn is a form-level connection. The same object is reused for the second provider
        ' attempt and for every table query below, and it is closed at the end.
        Conn = New System.Data.OleDb.OleDbConnection
        Try
            ' The Jet 4.0 provider is tried first. The path is wrapped in single quotes, so a path
            ' containing a single quote breaks the connection string and falls through to the next
            ' attempt.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                ' The ACE 12.0 provider is the fallback, tried only after Jet fails to open the
                ' file with the same connection string format.
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' Both providers failed. The function returns False before any folder or report
                ' file is touched, so a failed open leaves nothing on disk.
                Conn.Close()
                ExameDatabaseStructure = False
                Exit Function
            End Try
        End Try

        ' MkDir throws when a folder already exists, so this cascade steps down one level per
        ' failure. First the result root, then the per-file folder, then the DateStr folder. On a
        ' fresh path all three are created in the first attempt.
        Try
            MkDir(BaseFilePathStr & "检查结果\")
            MkDir(BaseFilePathStr & "检查结果\" & BaseFileName & "\")
            MkDir(BaseFilePathStr & "检查结果\" & BaseFileName & "\" & DateStr & "\")
        Catch
            ' The result root already existed (or could not be made), so creation resumes at the
            ' per-file folder and then the DateStr folder.
            Try
                MkDir(BaseFilePathStr & "检查结果\" & BaseFileName & "\")
                MkDir(BaseFilePathStr & "检查结果\" & BaseFileName & "\" & DateStr & "\")
            Catch
                ' The per-file folder also exists, so only the DateStr folder is attempted. If it
                ' exists too, the empty Catch lets the run continue and the report goes into that
                ' existing folder.
                Try
                    MkDir(BaseFilePathStr & "检查结果\" & BaseFileName & "\" & DateStr & "\")
                Catch
                End Try
            End Try

        End Try
        ' For path P\ and file name B, the report is
        ' P\检查结果\B\<DateStr>\【1.检查数据库结构-<ExameTimeStr>】.TXT. WrongFileNameStr is form-level, so
        ' the path stays available after this method returns.
        WrongFileNameStr = BaseFilePathStr & "检查结果\" & BaseFileName & "\" & DateStr & "\【1.检查数据库结构-" & ExameTimeStr & "】.TXT" ' 检查结果文本文件的路径
        ' OpenMode.Output creates the file or truncates an existing one. Two runs on the same file
        ' within the same second share a name, and the later one replaces the earlier report. File
        ' number 1 stays in use until FileClose at the end.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write) ' 打开检查结果记录文件
        ' Print writes its text without adding a line break, so every report line carries its own
        ' vbCrLf.
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "数据库文件<" & BaseFileName & ">，数据库结构情况如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)
        ' WrongTableStr collects the names of tables that match no known group, separated by line
        ' breaks. It is printed once after all tables are checked.
        WrongTableStr = ""
        ' Only the tables listed in ListBoxSelect are checked, in list order. An empty list
        ' produces a report with only the header.
        For TableNum = 0 To ListBoxSelect.Items.Count - 1 ' 开始检查各表
            ' Resetting WrongFieldCount per table restarts the numbering of each table's messages
            ' at 1. It also makes the per-table summary count only that table's problems.
            WrongFieldCount = 0 ' 表错误字段数
            ValidFieldCount = 0 ' 表有效字段数
            InvalidFieldCount = 0 ' 表无效字段数
            ' The list item is upper-cased so that the Select Case on table groups matches
            ' regardless of how the name was typed or stored. The same upper-cased name is used in
            ' the query, which Access resolves without regard to case.
            TableName1 = UCase(ListBoxSelect.Items(TableNum))
            ' Pending window messages are processed here so the status label repaints between
            ' tables. Other event handlers of the form can therefore run during the check.
            Application.DoEvents()
            ToolStripStatusLabel2.Text = "正在检查数据库结构，请稍候...【" & TableName1 & "】"
            ' The table name is bracketed so names with spaces or reserved words still form a
            ' valid query. A name containing a closing bracket would still break it.
            da = New System.Data.OleDb.OleDbDataAdapter("Select * From [" & TableName1 & "]", Conn)
            dt = New DataTable
            ' AddWithKey makes Fill copy key and column constraints, including MaxLength for text
            ' columns. Without it every text column would keep MaxLength -1, and each width rule
            ' below would report an error.
            da.MissingSchemaAction = System.Data.MissingSchemaAction.AddWithKey
            ' A table that cannot be read is noted and skipped, so the report and connection
            ' are still closed at the end.
            Try
                ' Fill reads all rows as well as the schema, though only dt.Columns is used
                ' afterwards. A large table therefore costs time here.
                da.Fill(dt)
            Catch
                Call PrintExameError(TableName1, Nothing)
                Continue For
            End Try
            ' AllFieldCount counts every column, including LJM and unrecognised names. The
            ' per-table summary reports this total, not ValidFieldCount.
            AllFieldCount = dt.Columns.Count
            FieldName = ""
            FieldType = ""
            FieldWidth = 0
            ' The table header is written only after a successful Fill, so a table that could not
            ' be read gets no header or summary from this method.
            Print(1, "----------------------------------------------------------------------" & vbCrLf)
            Print(1, "检查数据库表【" + TableName1 & "】" & vbCrLf)

            ' Dispatch is by the full upper-cased table name. Each group accepts the same suffix
            ' with any of the four prefixes HS_, YS_, WS_ and PS_, and all four share one rule
            ' set.
            Select Case TableName1
                ' Line-table group for pipes: 25 text, 6 long-integer (LJM aside), 5 double and 3
                ' date names, giving the 39 checked after the loop.
                Case "HS_PIPE", "YS_PIPE", "WS_PIPE", "PS_PIPE"
                    ' Each column is classified by name. Only names listed in one of the cases
                    ' below count toward ValidFieldCount.
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        ' Names are upper-cased so that a column called "Prj_No" still matches the
                        ' "PRJ_NO" case.
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        ' The check compares .NET type names. An Access Text column gives STRING,
                        ' Long Integer gives INT32, Double gives DOUBLE and Date/Time gives
                        ' DATETIME. A 16-bit integer or single-precision column gives INT16 or
                        ' SINGLE and fails its check.
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        ' MaxLength is only meaningful for text columns, where it holds the
                        ' declared width. It is read for every column but compared only in the
                        ' text branch.
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        ' A name falls into exactly one case here, so each column gets at most one
                        ' type-or-width message, or one invalid-name message.
                        Select Case FieldName
                            ' Text fields. Each name in this list has exactly one width rule
                            ' below, so a correctly typed text field yields at most one width
                            ' message.
                            Case "PRJ_NO", "PRJ_NAME", "LNO", "S_POINT", "E_POINT", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "CODE", "MATERIAL", "SHAPETYPE", "PSIZE", "FLOWDIR", "EMBED", "INTERFACE", "ADDRESS", "DATASOURCE", "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                ' A text-listed field stored as another type is reported once as
                                ' the wrong type, and its width is not checked.
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    ' Width 1 applies to the single-character code fields. For
                                    ' example, FLOWDIR declared as width 2 prints message
                                    ' "n、字段：FLOWDIR,宽度2是错误的，标准值为1" and raises WrongFieldCount by
                                    ' one.
                                    If (FieldName = "FLOWDIR" Or FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If FieldName = "TYPE" And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If FieldName = "EMBED" And FieldWidth <> 8 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    ' PRJ_NO and SHAPETYPE share width 10. The rules are grouped
                                    ' by width value, not by field, so changing one field's width
                                    ' means moving its name to another condition.
                                    If (FieldName = "PRJ_NO" Or FieldName = "SHAPETYPE") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (FieldName = "S_POINT" Or FieldName = "E_POINT") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    ' PSIZE appears only in the pipe group. The conduit group uses
                                    ' CONDUIT_STYLE2 at this width instead.
                                    If (FieldName = "MATERIAL" Or FieldName = "PSIZE" Or FieldName = "INTERFACE") And FieldWidth <> 20 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If FieldName = "LNO" And FieldWidth <> 23 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为23" & vbCrLf)
                                    End If
                                    ' The seven name and department fields share width 50 in every
                                    ' point, pipe and conduit group of this method.
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    ' The message numbering comes from WrongFieldCount itself,
                                    ' which is incremented before each Print. Messages within a
                                    ' table therefore run 1, 2, 3 in the order found.
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ' ValidFieldCount counts recognised names, not correct ones. A
                                ' listed field with a wrong type or width is reported but still
                                ' counts toward the expected total.
                                ValidFieldCount = ValidFieldCount + 1
                            ' Long-integer fields. LJM is accepted and type-checked here, but it
                            ' is kept out of the valid count.
                            Case "GRADE", "PRESSURE_TYPE", "INVERT_SILPHON", "SERVICELIFE", "PLAN", "PIPE_TYPE", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                ' Excluding LJM means a table passes the count check whether or
                                ' not it has an LJM column. LJM is also never reported as an
                                ' invalid name.
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' Double fields for depths, elevations and length. A Single or Decimal
                            ' column fails here even though it holds numbers.
                            Case "S_DEEP", "IN_ELEV", "E_DEEP", "OUT_ELEV", "PIPELENGTH" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' The three date fields are shared by the pipe, conduit, manhole,
                            ' comb, outfall and point groups.
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' Any unlisted name is reported as invalid. It adds to WrongFieldCount
                            ' but not to ValidFieldCount, so an extra column alone does not
                            ' trigger the count message.
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' After the loop, if the valid total is not 39 this adds one more numbered
                    ' entry. It uses "." rather than "、". For example, a table missing only NOTE
                    ' ends with ValidFieldCount 38, so WrongFieldCount rises by one and the
                    ' summary counts that entry as an error.
                    If ValidFieldCount <> 39 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为39" & vbCrLf)
                    End If
                ' Conduit group: 26 text, 5 long-integer (LJM aside), 9 double and 3 date names,
                ' giving the 43 checked after the loop.
                Case "HS_CONDUIT", "YS_CONDUIT", "WS_CONDUIT", "PS_CONDUIT"
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' Same text fields as the pipe group without PSIZE, plus
                            ' CONDUIT_STYLE1 and CONDUIT_STYLE2.
                            Case "PRJ_NO", "PRJ_NAME", "LNO", "S_POINT", "E_POINT", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "CONDUIT_STYLE1", "CONDUIT_STYLE2", "TYPE", "CODE", "MATERIAL", "SHAPETYPE", "FLOWDIR", "EMBED", "INTERFACE", "ADDRESS", "DATASOURCE", "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    If (FieldName = "FLOWDIR" Or FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    ' CONDUIT_STYLE1 takes the width-4 rule alongside TYPE.
                                    If (FieldName = "CONDUIT_STYLE1" Or FieldName = "TYPE") And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If FieldName = "EMBED" And FieldWidth <> 8 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NO" Or FieldName = "SHAPETYPE") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (FieldName = "S_POINT" Or FieldName = "E_POINT") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    ' CONDUIT_STYLE2 takes width 20 alongside MATERIAL and
                                    ' INTERFACE.
                                    If (FieldName = "CONDUIT_STYLE2" Or FieldName = "MATERIAL" Or FieldName = "INTERFACE") And FieldWidth <> 20 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If FieldName = "LNO" And FieldWidth <> 23 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为23" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' SHAPE_XYDATA and CONDUIT_TYPE are long integers here. The pipe-only
                            ' integer fields (PRESSURE_TYPE, INVERT_SILPHON, PIPE_TYPE) would fall
                            ' to Case Else in this group.
                            Case "GRADE", "SERVICELIFE", "SHAPE_XYDATA", "PLAN", "CONDUIT_TYPE", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' The four SHAPE_DATA fields raise the double list to nine names,
                            ' compared with five in the pipe group.
                            Case "S_DEEP", "IN_ELEV", "E_DEEP", "OUT_ELEV", "SHAPE_DATA1", "SHAPE_DATA2", "SHAPE_DATA3", "SHAPE_DATA4", "PIPELENGTH" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 26 + 5 + 9 + 3 = 43. A conduit table with all listed fields and nothing else
                    ' passes this check regardless of how many of them had type or width errors.
                    If ValidFieldCount <> 43 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为43" & vbCrLf)
                    End If
                ' River tables are recognised but have no rules. VB Case blocks do not fall
                ' through, so they get only the header and a summary with zero errors, and they
                ' are not listed as extra tables.
                Case "HS_RIVER", "YS_RIVER", "WS_RIVER", "PS_RIVER"
                ' Manhole group: 24 text, 3 long-integer (LJM aside), 7 double and 3 date names,
                ' giving the 37 checked after the loop.
                Case "HS_MANHOLE", "YS_MANHOLE", "WS_MANHOLE", "PS_MANHOLE"
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' Point-style text fields replace the line fields. There are no
                            ' S_POINT, E_POINT, LNO or FLOWDIR here, and MAPCODE, EXP_NO, OFFSET,
                            ' VISIBILITY and the well fields are added.
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", "CODE", "MODEL", "WELLSHAPE", "WELLSIZE", "WELLMATERIAL", "ADDRESS", "DATASOURCE", "VISIBILITY", "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    ' Without FLOWDIR, only DATASOURCE and STATUS remain at width
                                    ' 1 in this group.
                                    If (FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (FieldName = "TYPE" Or FieldName = "VISIBILITY") And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If FieldName = "WELLSHAPE" And FieldWidth <> 8 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NO" Or FieldName = "WELLMATERIAL") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    ' MAPCODE shares width 11 with the two system ID fields in
                                    ' every point-style group.
                                    If (FieldName = "MAPCODE" Or FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    ' EXP_NO and OFFSET take width 18 in the point-style groups,
                                    ' the width that S_POINT and E_POINT have in the line groups.
                                    If (FieldName = "EXP_NO" Or FieldName = "OFFSET") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (FieldName = "MODEL" Or FieldName = "WELLSIZE") And FieldWidth <> 20 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' WELLPIPES, POINTPOSITION and the group's own type field are long
                            ' integers. Only these three count toward the total.
                            Case "WELLPIPES", "POINTPOSITION", "MANHOLE_TYPE", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' X, Y, HIGH, WELLDEEP and ROTATION plus the water and mud depths are
                            ' doubles. Coordinates stored as text fail here.
                            Case "X", "Y", "HIGH", "WELLDEEP", "ROTATION", "WATERDEEP", "MUDDEEP" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 24 + 3 + 7 + 3 = 37 recognised names are expected for a manhole table.
                    If ValidFieldCount <> 37 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为37" & vbCrLf)
                    End If
                ' Comb group: the manhole text fields in a different order, 4 long integers
                ' including INLET_TYPE and COMB_TYPE, and 5 doubles without WATERDEEP or MUDDEEP,
                ' giving the 36 checked after the loop.
                Case "HS_COMB", "YS_COMB", "WS_COMB", "PS_COMB"
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' The named text fields and their widths match the manhole group. Only
                            ' list order differs, and order has no effect on matching.
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", "CODE", "WELLSHAPE", "WELLSIZE", "WELLMATERIAL", "MODEL", "ADDRESS", "DATASOURCE", "VISIBILITY", "SUNIT", "", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    If (FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (FieldName = "TYPE" Or FieldName = "VISIBILITY") And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    If FieldName = "WELLSHAPE" And FieldWidth <> 8 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NO" Or FieldName = "WELLMATERIAL") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (FieldName = "MAPCODE" Or FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (FieldName = "EXP_NO" Or FieldName = "OFFSET") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (FieldName = "MODEL" Or FieldName = "WELLSIZE") And FieldWidth <> 20 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' INLET_TYPE is a long integer only in this group. In any other group
                            ' a column of that name falls to Case Else.
                            Case "INLET_TYPE", "WELLPIPES", "POINTPOSITION", "COMB_TYPE", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' WATERDEEP and MUDDEEP are absent, so in a comb table they are
                            ' reported as invalid names.
                            Case "X", "Y", "HIGH", "WELLDEEP", "ROTATION" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 24 named text + 4 long integers + 5 doubles + 3 dates = 36 expected
                    ' recognised names.
                    If ValidFieldCount <> 36 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为36" & vbCrLf)
                    End If
                ' Outfall group: 23 named text, 4 long-integer (LJM aside), 8 double and 3 date
                ' names, giving the 38 checked after the loop.
                Case "HS_OUTFALL", "YS_OUTFALL", "WS_OUTFALL", "PS_OUTFALL"
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' OUTFALLSHAPE, FLAP_MATERAIL and RECEIVEWATER replace the well fields
                            ' of the manhole group. The names are matched exactly as written here.
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OUTFALLSHAPE", "OFFSET", "CODE", "FLAP_MATERAIL", "RECEIVEWATER", "ADDRESS", "DATASOURCE", "VISIBILITY", "SUNIT", "", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    If (FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (FieldName = "TYPE" Or FieldName = "VISIBILITY") And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    ' Three fields share width 10 in this group: PRJ_NO,
                                    ' OUTFALLSHAPE and FLAP_MATERAIL.
                                    If (FieldName = "PRJ_NO" Or FieldName = "OUTFALLSHAPE" Or FieldName = "FLAP_MATERAIL") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (FieldName = "MAPCODE" Or FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (FieldName = "EXP_NO" Or FieldName = "OFFSET") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    ' RECEIVEWATER is the only width-20 text field in this group.
                                    If FieldName = "RECEIVEWATER" And FieldWidth <> 20 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为20" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' Both OUTFALLTYPE and OUTFALL_TYPE are listed as separate
                            ' long-integer names, so a table carrying both counts two toward the
                            ' total.
                            Case "OUTFALLTYPE", "POINTPOSITION", "OUTFALL_TYPE", "FLAP", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' The flap measurements and bottom elevation add to the usual X, Y,
                            ' HIGH and ROTATION doubles, for eight in all.
                            Case "X", "Y", "HIGH", "BOTTOM_ELEV", "ROTATION", "FLAP_DIAMETER", "FLAP_TOPELE", "FLAP_BOTELE" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 23 + 4 + 8 + 3 = 38 expected recognised names for an outfall table.
                    If ValidFieldCount <> 38 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为38" & vbCrLf)
                    End If
                ' Point group: 20 text, 3 long-integer (LJM aside), 7 double and 3 date names,
                ' giving the 33 checked after the loop.
                Case "HS_POINT", "YS_POINT", "WS_POINT", "PS_POINT"
                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' This is the manhole text list without MODEL and the well shape, size
                            ' and material fields.
                            Case "PRJ_NO", "PRJ_NAME", "MAPCODE", "EXP_NO", "SEWAGESYSTEM_ID", "STORMSYSTEM_ID", "TYPE", "OFFSET", "CODE", "ADDRESS", "DATASOURCE", "VISIBILITY", "SUNIT", "STATUS", "ENAME", "DESIGN_DEPT", "CONSTER_DEPT", "BELONG", "OPERATOR", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    If (FieldName = "DATASOURCE" Or FieldName = "STATUS") And FieldWidth <> 1 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为1" & vbCrLf)
                                    End If
                                    If (FieldName = "TYPE" Or FieldName = "VISIBILITY") And FieldWidth <> 4 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为4" & vbCrLf)
                                    End If
                                    If FieldName = "CODE" And FieldWidth <> 6 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为6" & vbCrLf)
                                    End If
                                    ' Only PRJ_NO is checked at width 10 here, since the well
                                    ' material field is not part of this group.
                                    If FieldName = "PRJ_NO" And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    If (FieldName = "MAPCODE" Or FieldName = "SEWAGESYSTEM_ID" Or FieldName = "STORMSYSTEM_ID") And FieldWidth <> 11 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为11" & vbCrLf)
                                    End If
                                    If (FieldName = "EXP_NO" Or FieldName = "OFFSET") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    If (FieldName = "PRJ_NAME" Or FieldName = "SUNIT" Or FieldName = "ENAME" Or FieldName = "DESIGN_DEPT" Or FieldName = "CONSTER_DEPT" Or FieldName = "BELONG" Or FieldName = "OPERATOR") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    If FieldName = "ADDRESS" And FieldWidth <> 80 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为80" & vbCrLf)
                                    End If
                                    If FieldName = "NOTE" And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' POINT_TYPE replaces MANHOLE_TYPE. Otherwise the integer set matches
                            ' the manhole group.
                            Case "WELLPIPES", "POINTPOSITION", "POINT_TYPE", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' The same seven doubles as the manhole group, including WATERDEEP and
                            ' MUDDEEP.
                            Case "X", "Y", "HIGH", "WELLDEEP", "ROTATION", "WATERDEEP", "MUDDEEP" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case "SDATE", "UPDATETIME", "MDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 20 + 3 + 7 + 3 = 33 expected recognised names for a point table.
                    If ValidFieldCount <> 33 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为33" & vbCrLf)
                    End If
                ' Weir through discharger tables are recognised with no rules. Each gets only a
                ' header and a zero-error summary, and none is added to the extra-table list.
                Case "HS_WEIR", "YS_WEIR", "WS_WEIR", "PS_WEIR"
                Case "HS_GATE", "YS_GATE", "WS_GATE", "PS_GATE"
                Case "HS_VALVE", "YS_VALVE", "WS_VALVE", "PS_VALVE"
                Case "HS_PUMPSTATION", "YS_PUMPSTATION", "WS_PUMPSTATION", "PS_PUMPSTATION"
                Case "HS_RETENTION", "YS_RETENTION", "WS_RETENTION", "PS_RETENTION"
                Case "HS_WWTP", "YS_WWTP", "WS_WWTP", "PS_WWTP"
                Case "HS_STP", "YS_STP", "WS_STP", "PS_STP"
                Case "HS_RIVERNODE", "YS_RIVERNODE", "WS_RIVERNODE", "PS_RIVERNODE"
                Case "HS_FLOOD", "YS_FLOOD", "WS_FLOOD", "PS_FLOOD"
                Case "HS_DISCHARGER", "YS_DISCHARGER", "WS_DISCHARGER", "PS_DISCHARGER"
                ' Detection attribute group: its own field set with no shared project fields.
                ' There are 14 text, 3 long-integer (LJM aside), 2 double and 2 date names, giving
                ' the 21 checked after the loop.
                Case "HS_DETECT_ZY", "YS_DETECT_ZY", "WS_DETECT_ZY", "PS_DETECT_ZY" ' 实体检测属性表

                    For FieldCount = 0 To AllFieldCount - 1 ' 逐字段检查
                        FieldName = dt.Columns(FieldCount).ColumnName.ToUpper
                        FieldType = dt.Columns(FieldCount).DataType.Name.ToUpper
                        FieldWidth = dt.Columns(FieldCount).MaxLength
                        Select Case FieldName
                            ' DETECT_METHOD is in this text list but has no width rule below, so
                            ' only its type is checked.
                            Case "WORKID", "EXP_NO", "S_POINT", "E_POINT", "DETECTDEP", "DETECT_PERSON", "DETECT_METHOD", "PIPE_BLOCK", "FUNC_DEFECT", "STRUCT_DEFECT", "PROBLEM", "VIDEO_FILENAME", "REPORT_DEPT", "NOTE"
                                If FieldType = "STRING" Then ' 字段类型为文本的字段
                                    If (FieldName = "DETECT_DIR") And FieldWidth <> 8 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为8" & vbCrLf)
                                    End If
                                    ' FUNC_DEFECT and STRUCT_DEFECT share width 10.
                                    If (FieldName = "FUNC_DEFECT" Or FieldName = "STRUCT_DEFECT") And FieldWidth <> 10 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为10" & vbCrLf)
                                    End If
                                    ' S_POINT and E_POINT must be 14 wide in this group, while the
                                    ' pipe and conduit groups require 18. The rules are per group,
                                    ' not per field name.
                                    If (FieldName = "S_POINT" Or FieldName = "E_POINT") And FieldWidth <> 14 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为14" & vbCrLf)
                                    End If
                                    ' WORKID takes width 18 here.
                                    If (FieldName = "WORKID") And FieldWidth <> 18 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为18" & vbCrLf)
                                    End If
                                    ' EXP_NO must be 26 wide here, compared with 18 in the
                                    ' point-style groups.
                                    If FieldName = "EXP_NO" And FieldWidth <> 26 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为26" & vbCrLf)
                                    End If
                                    ' DETECT_PERSON is the only width-30 rule in the method.
                                    If FieldName = "DETECT_PERSON" And FieldWidth <> 30 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为30" & vbCrLf)
                                    End If
                                    ' DETECTDEP and REPORT_DEPT share width 50.
                                    If (FieldName = "DETECTDEP" Or FieldName = "REPORT_DEPT") And FieldWidth <> 50 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为50" & vbCrLf)
                                    End If
                                    ' Three fields share width 100 here, where other groups apply
                                    ' 100 only to NOTE.
                                    If (FieldName = "PIPE_BLOCK" Or FieldName = "VIDEO_FILENAME" Or FieldName = "NOTE") And FieldWidth <> 100 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为100" & vbCrLf)
                                    End If
                                    ' PROBLEM must be 255 wide, the widest text rule in the
                                    ' method.
                                    If FieldName = "PROBLEM" And FieldWidth <> 255 Then ' 字段宽度错误
                                        WrongFieldCount = WrongFieldCount + 1
                                        Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",宽度" & FieldWidth & "是错误的，标准值为255" & vbCrLf)
                                    End If
                                Else ' 字段类型不为文本的字段
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为文本型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' DETECT_DIR is a long integer in this group, so a text DETECT_DIR
                            ' column gets a type message rather than a width message.
                            Case "DETECT_DIR", "FUNC_CLASS", "STRUCT_CLASS", "LJM" ' 长整型
                                If FieldType <> "INT32" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为长整型" & vbCrLf)
                                End If
                                If FieldName <> "LJM" Then
                                    ValidFieldCount = ValidFieldCount + 1
                                End If
                            ' Only the two index fields are doubles in this group.
                            Case "REPAIR_INDEX", "MAINTAIN_INDEX" ' 双精度数据
                                If FieldType <> "DOUBLE" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为双精度型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            ' This group uses SAMPLETIME and REPORTDATE instead of SDATE,
                            ' UPDATETIME and MDATE. Those three names would be reported as invalid
                            ' in a detection table.
                            Case "SAMPLETIME", "REPORTDATE" ' 日期型的字段
                                If FieldType <> "DATETIME" Then
                                    WrongFieldCount = WrongFieldCount + 1
                                    Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",类型是错误的，标准为日期型" & vbCrLf)
                                End If
                                ValidFieldCount = ValidFieldCount + 1
                            Case Else
                                InvalidFieldCount = InvalidFieldCount + 1
                                WrongFieldCount = WrongFieldCount + 1
                                Print(1, WrongFieldCount.ToString & "、字段：" & FieldName & ",名称不标准，为无效字段" & vbCrLf)
                        End Select
                    Next
                    ' 14 + 3 + 2 + 2 = 21 expected recognised names for a detection table.
                    If ValidFieldCount <> 21 Then
                        WrongFieldCount = WrongFieldCount + 1
                        Print(1, vbCrLf)
                        Print(1, WrongFieldCount.ToString & ".数据库表<" & TableName1 & ">有效字段数量为" & ValidFieldCount.ToString & "是错误的，标准的有效字段数应为21" & vbCrLf)
                    End If
                ' A table name matching no group gets no field checks. It still gets a header and
                ' a zero-error summary, and its name is queued for the extra-table list at the
                ' end.
                Case Else
                    ' Names are joined with line breaks and no leading break. Unknown tables "ABC"
                    ' then "XYZ" give "ABC", a line break, then "XYZ".
                    WrongTableStr = IIf(WrongTableStr = "", "", WrongTableStr & vbCrLf) & TableName1
            End Select
            ' The per-table summary is written for every table that loaded, including recognised
            ' groups without rules.
            Print(1, vbCrLf)
            ' The error total includes the count-mismatch entry. A pipe table with 40 columns, one
            ' of them unknown, prints 40 fields checked and 1 error. A table of 38 correct columns
            ' prints 38 checked and 1 error for the count.
            If WrongFieldCount = 0 Then
                Print(1, "检查字段数" & AllFieldCount.ToString & "个，没有发现错误字段。" & vbCrLf)
            Else
                Print(1, "检查字段数" & AllFieldCount.ToString & "个，发现" & WrongFieldCount.ToString & "个错误字段。" & vbCrLf)
            End If
            Print(1, vbCrLf & vbCrLf)
        Next

        ' The extra-table section and the closing rule line appear only when at least one
        ' unrecognised table name was found. Otherwise the report ends after the last table's
        ' summary.
        If WrongTableStr <> "" Then
            Print(1, vbCrLf & vbCrLf)
            Print(1, "----------------------------------------------------------------------" & vbCrLf)
            Print(1, "数据库多余的表名称：" & vbCrLf & WrongTableStr & vbCrLf)
            Print(1, "======================================================================")
        End If
        ' Closing file number 1 flushes the report and frees the number for other file I/O in the
        ' program.
        FileClose(1)

        ' The connection is closed once after all tables, since every adapter above shared it.
        Conn.Close()
        ' True is returned even when tables were skipped or errors were reported. The findings are
        ' only in the report at WrongFileNameStr.
        ExameDatabaseStructure = True
    End Function

End Class
