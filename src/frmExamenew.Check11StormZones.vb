' Checks each selected table with the YS prefix in an Access pipe-network database for records
' whose StormSystem_ID is neither a known storm-zone name nor a known zone code, and writes the
' findings to a text report. ExamePipePSYSFQ first builds two comma-terminated lists, one of names
' and one of codes, from the 雨水分区名称及编码 table of a standards database in the program folder. Either
' list falls back to a built-in set when nothing could be read for it. The method then opens the
' file under check, creates a dated result folder beside it, and for each table in ListBoxSelect
' counts the rows, runs a parameterized lookup query and prints every flagged record with a
' summary. Form-level fields such as Conn, ConnCS, objCmd, objRd, PDH, TabNameStr, ExameTimeStr
' and WrongFileNameStr carry state between these steps.
Imports System.Data.OleDb
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

#Region "检查 11.检查雨水分区名称及编码"
    'g2.函数
    Public Function ExamePipePSYSFQ(ByVal NewFileStr As String) As Boolean
        Dim FilePath As String = ""
        Dim FileNameStr As String = ""
        Dim RecNum As Long = 0
        ' FileNameTrue gathers zone names and FileNameFalse gathers zone codes, each entry
        ' followed by a comma, as in "A,B,". The leading comma that completes the delimiting is
        ' added only when the list is passed to the query.
        Dim FileNameTrue As String = ""
        Dim FileNameFalse As String = ""
        Dim TabName As String = ""
        Dim TabNameAll As String = ""
        Dim RecNumWrong As Long = 0

        ' The checked file's name and folder, as split by these helpers, make up the result folder
        ' and report path built below.
        FileNameStr = ReturnFileName(NewFileStr)
        FilePath = ReturnFilePathStr(NewFileStr)
        ' The time parts are joined with full-width colons because this string becomes part of the
        ' report file name, and an ASCII colon is not valid in a Windows file name.
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        '判断是否存在排水设施数据标准，不存在，则前面已经提示了；存在，则读取分区等信息
        If Dir(CurrentPathStr & "排水设施数据标准.mdb").ToString <> "" Then
            'Open Access ConnString
            ConnCS = New OleDbConnection
            ' The Jet 4.0 provider is tried first, then ACE 12.0. If both fail, the error is
            ' swallowed, the query below throws into its own empty Catch, and the lists stay empty
            ' so the built-in sets are used.
            Try
                'Create Access ConnString
                ConnCS.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                ConnCS.Open()
            Catch
                Try
                    'Create ACE ConnString 
                    ConnCS.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & CurrentPathStr & "排水设施数据标准.mdb';Persist Security Info=False"
                    ConnCS.Open()
                Catch
                End Try
            End Try

            '提取分区名称及编码
            Try
                ' Each row adds its name to one list and its code to the other. The two lists are
                ' searched separately, so a record passes if it matches any name or any code, and
                ' no pairing between them is checked.
                objCmd = New OleDbCommand("Select * From 雨水分区名称及编码", ConnCS)
                objRd = objCmd.ExecuteReader
                Do While objRd.Read
                    ' DoEvents lets the status label repaint and keeps the form responsive while
                    ' rows are read.
                    System.Windows.Forms.Application.DoEvents()
                    ToolStripStatusLabel2.Text = "正在初始化雨水分区名称及编码检查参数，请稍候..."
                    FileNameTrue = FileNameTrue & objRd("雨水分区名称") & ","
                    FileNameFalse = FileNameFalse & objRd("雨水分区编码") & ","

                Loop
                ' If the query or a column read throws, any entries appended before the error stay
                ' in the lists and are used as they are.
                objRd.Close()
            Catch
            End Try
            ' Calling Close on a connection that never opened does not throw, so this line is
            ' reached on every path through the block.
            ConnCS.Close()
        End If

        ' The built-in name set is used only when no name was read, for example when the standards
        ' file is absent or its table cannot be queried.
        If FileNameTrue = "" Then
            FileNameTrue = FileNameTrue & "新陂头北分区,"
            FileNameTrue = FileNameTrue & "新陂头南分区,"
            FileNameTrue = FileNameTrue & "楼村水分区,"
            FileNameTrue = FileNameTrue & "木墩河分区,"
            FileNameTrue = FileNameTrue & "东坑水分区,"
            FileNameTrue = FileNameTrue & "鹅颈水分区,"
            FileNameTrue = FileNameTrue & "石岩河分区,"
            FileNameTrue = FileNameTrue & "玉田河分区,"
            FileNameTrue = FileNameTrue & "新桥河分区,"
            FileNameTrue = FileNameTrue & "上寮河分区,"
            FileNameTrue = FileNameTrue & "排涝河分区,"
            FileNameTrue = FileNameTrue & "沙井河分区,"
            FileNameTrue = FileNameTrue & "松岗河分区,"
            FileNameTrue = FileNameTrue & "公明排洪渠分区,"
            FileNameTrue = FileNameTrue & "上下村分区,"
            FileNameTrue = FileNameTrue & "西田水分区,"
            FileNameTrue = FileNameTrue & "白沙坑分区,"
            FileNameTrue = FileNameTrue & "罗田水分区,"
            FileNameTrue = FileNameTrue & "龟岭东分区,"
            FileNameTrue = FileNameTrue & "老虎坑分区,"
            FileNameTrue = FileNameTrue & "塘下涌分区,"
            FileNameTrue = FileNameTrue & "沙埔分区,"
            FileNameTrue = FileNameTrue & "大空港分区,"
            FileNameTrue = FileNameTrue & "沙福流域分区,"
            FileNameTrue = FileNameTrue & "机场分区,"
            FileNameTrue = FileNameTrue & "铁岗西乡流域分区,"
            FileNameTrue = FileNameTrue & "新圳河分区,"
            FileNameTrue = FileNameTrue & "前海分区,"
            FileNameTrue = FileNameTrue & "百花河分区,"
            FileNameTrue = FileNameTrue & "大布巷水分区,"
            FileNameTrue = FileNameTrue & "牛湖水分区,"
            FileNameTrue = FileNameTrue & "君子布河分区,"
            FileNameTrue = FileNameTrue & "山厦河分区,"
            FileNameTrue = FileNameTrue & "鹅公河分区,"
            FileNameTrue = FileNameTrue & "木古河分区,"
            FileNameTrue = FileNameTrue & "樟坑径河分区,"
            FileNameTrue = FileNameTrue & "长坑水分区,"
            FileNameTrue = FileNameTrue & "横坑仔河分区,"
            FileNameTrue = FileNameTrue & "岗头河分区,"
            FileNameTrue = FileNameTrue & "黄泥塘河分区,"
            FileNameTrue = FileNameTrue & "坂田河分区,"
            FileNameTrue = FileNameTrue & "油松河分区,"
            FileNameTrue = FileNameTrue & "上芬水分区,"
            FileNameTrue = FileNameTrue & "龙华河分区,"
            FileNameTrue = FileNameTrue & "清湖水分区,"
            FileNameTrue = FileNameTrue & "茜坑水分区,"
            FileNameTrue = FileNameTrue & "丹坑水分区,"
            FileNameTrue = FileNameTrue & "大沙河分区,"
            FileNameTrue = FileNameTrue & "蛇口分区,"
            FileNameTrue = FileNameTrue & "后海分区,"
            FileNameTrue = FileNameTrue & "华侨城分区,"
            FileNameTrue = FileNameTrue & "凤塘河分区,"
            FileNameTrue = FileNameTrue & "新洲河分区,"
            FileNameTrue = FileNameTrue & "内伶仃岛分区,"
            FileNameTrue = FileNameTrue & "保税区分区,"
            FileNameTrue = FileNameTrue & "皇岗河分区,"
            FileNameTrue = FileNameTrue & "福田河分区,"
            FileNameTrue = FileNameTrue & "笔架山河分区,"
            FileNameTrue = FileNameTrue & "荔枝湖及周边分区,"
            FileNameTrue = FileNameTrue & "水径水流域分区,"
            FileNameTrue = FileNameTrue & "布吉河分区,"
            FileNameTrue = FileNameTrue & "沙湾河分区,"
            FileNameTrue = FileNameTrue & "正坑水分区,"
            FileNameTrue = FileNameTrue & "水库排洪河分区,"
            FileNameTrue = FileNameTrue & "梧桐山河分区（深圳河）,"
            FileNameTrue = FileNameTrue & "莲塘河分区,"
            FileNameTrue = FileNameTrue & "龙西河分区,"
            FileNameTrue = FileNameTrue & "丁山河分区,"
            FileNameTrue = FileNameTrue & "黄沙河分区,"
            FileNameTrue = FileNameTrue & "爱联河分区,"
            FileNameTrue = FileNameTrue & "龙岗河干流分区,"
            FileNameTrue = FileNameTrue & "田脚水分区,"
            FileNameTrue = FileNameTrue & "田坑水分区,"
            FileNameTrue = FileNameTrue & "南约河分区,"
            FileNameTrue = FileNameTrue & "梧桐山河分区（龙岗河）,"
            FileNameTrue = FileNameTrue & "大康河分区,"
            FileNameTrue = FileNameTrue & "大鹏湾排海一号分区,"
            FileNameTrue = FileNameTrue & "盐田河分区,"
            FileNameTrue = FileNameTrue & "大鹏湾排海二号分区,"
            FileNameTrue = FileNameTrue & "大鹏湾排海三号分区,"
            FileNameTrue = FileNameTrue & "葵涌河分区,"
            FileNameTrue = FileNameTrue & "大鹏湾排海四号分区,"
            FileNameTrue = FileNameTrue & "三洲田河分区,"
            FileNameTrue = FileNameTrue & "碧岭水分区,"
            FileNameTrue = FileNameTrue & "汤坑水分区,"
            FileNameTrue = FileNameTrue & "赤坳水分区,"
            FileNameTrue = FileNameTrue & "坪山河干流分区,"
            FileNameTrue = FileNameTrue & "坝光分区,"
            FileNameTrue = FileNameTrue & "鹏城河分区,"
            FileNameTrue = FileNameTrue & "王母河分区,"
            FileNameTrue = FileNameTrue & "新大河分区,"
            FileNameTrue = FileNameTrue & "大亚湾排海一号分区,"
            FileNameTrue = FileNameTrue & "大亚湾排海二号分区,"
        End If
        ' The code fallback is decided independently of the name fallback, so one list may come
        ' from the database while the other comes from the built-in set.
        If FileNameFalse = "" Then
            FileNameFalse = FileNameFalse & "A0100000051,"
            FileNameFalse = FileNameFalse & "A0100000052,"
            FileNameFalse = FileNameFalse & "A0100000053,"
            FileNameFalse = FileNameFalse & "A0100000054,"
            FileNameFalse = FileNameFalse & "A0100000055,"
            FileNameFalse = FileNameFalse & "A0100000056,"
            FileNameFalse = FileNameFalse & "A0100000057,"
            FileNameFalse = FileNameFalse & "A0100000058,"
            FileNameFalse = FileNameFalse & "A0100000059,"
            FileNameFalse = FileNameFalse & "A0100000060,"
            FileNameFalse = FileNameFalse & "A0100000061,"
            FileNameFalse = FileNameFalse & "A0100000062,"
            FileNameFalse = FileNameFalse & "A0100000063,"
            FileNameFalse = FileNameFalse & "A0100000064,"
            FileNameFalse = FileNameFalse & "A0100000065,"
            FileNameFalse = FileNameFalse & "A0100000066,"
            FileNameFalse = FileNameFalse & "A0100000067,"
            FileNameFalse = FileNameFalse & "A0100000068,"
            FileNameFalse = FileNameFalse & "A0100000069,"
            FileNameFalse = FileNameFalse & "A0100000070,"
            FileNameFalse = FileNameFalse & "A0100000071,"
            FileNameFalse = FileNameFalse & "A0100000072,"
            FileNameFalse = FileNameFalse & "A0100000073,"
            FileNameFalse = FileNameFalse & "A0100000074,"
            FileNameFalse = FileNameFalse & "A0100000075,"
            FileNameFalse = FileNameFalse & "A0100000076,"
            FileNameFalse = FileNameFalse & "A0100000077,"
            FileNameFalse = FileNameFalse & "A0100000078,"
            FileNameFalse = FileNameFalse & "A0100000079,"
            FileNameFalse = FileNameFalse & "A0100000080,"
            FileNameFalse = FileNameFalse & "A0100000081,"
            FileNameFalse = FileNameFalse & "A0100000082,"
            FileNameFalse = FileNameFalse & "A0100000083,"
            FileNameFalse = FileNameFalse & "A0100000084,"
            FileNameFalse = FileNameFalse & "A0100000085,"
            FileNameFalse = FileNameFalse & "A0100000086,"
            FileNameFalse = FileNameFalse & "A0100000087,"
            FileNameFalse = FileNameFalse & "A0100000088,"
            FileNameFalse = FileNameFalse & "A0100000089,"
            FileNameFalse = FileNameFalse & "A0100000090,"
            FileNameFalse = FileNameFalse & "A0100000091,"
            FileNameFalse = FileNameFalse & "A0100000092,"
            FileNameFalse = FileNameFalse & "A0100000093,"
            FileNameFalse = FileNameFalse & "A0100000094,"
            FileNameFalse = FileNameFalse & "A0100000095,"
            FileNameFalse = FileNameFalse & "A0100000096,"
            FileNameFalse = FileNameFalse & "A0100000097,"
            FileNameFalse = FileNameFalse & "A0100000098,"
            FileNameFalse = FileNameFalse & "A0100000099,"
            FileNameFalse = FileNameFalse & "A0100000100,"
            FileNameFalse = FileNameFalse & "A0100000101,"
            FileNameFalse = FileNameFalse & "A0100000102,"
            FileNameFalse = FileNameFalse & "A0100000103,"
            FileNameFalse = FileNameFalse & "A0100000104,"
            FileNameFalse = FileNameFalse & "A0100000105,"
            FileNameFalse = FileNameFalse & "A0100000106,"
            FileNameFalse = FileNameFalse & "A0100000107,"
            FileNameFalse = FileNameFalse & "A0100000108,"
            FileNameFalse = FileNameFalse & "A0100000109,"
            FileNameFalse = FileNameFalse & "A0100000110,"
            FileNameFalse = FileNameFalse & "A0100000111,"
            FileNameFalse = FileNameFalse & "A0100000112,"
            FileNameFalse = FileNameFalse & "A0100000113,"
            FileNameFalse = FileNameFalse & "A0100000114,"
            FileNameFalse = FileNameFalse & "A0100000115,"
            FileNameFalse = FileNameFalse & "A0100000116,"
            FileNameFalse = FileNameFalse & "A0100000117,"
            FileNameFalse = FileNameFalse & "A0100000118,"
            FileNameFalse = FileNameFalse & "A0100000119,"
            FileNameFalse = FileNameFalse & "A0100000120,"
            FileNameFalse = FileNameFalse & "A0100000121,"
            FileNameFalse = FileNameFalse & "A0100000122,"
            FileNameFalse = FileNameFalse & "A0100000123,"
            FileNameFalse = FileNameFalse & "A0100000124,"
            FileNameFalse = FileNameFalse & "A0100000125,"
            FileNameFalse = FileNameFalse & "A0100000126,"
            FileNameFalse = FileNameFalse & "A0100000127,"
            FileNameFalse = FileNameFalse & "A0100000128,"
            FileNameFalse = FileNameFalse & "A0100000129,"
            FileNameFalse = FileNameFalse & "A0100000130,"
            FileNameFalse = FileNameFalse & "A0100000131,"
            FileNameFalse = FileNameFalse & "A0100000132,"
            FileNameFalse = FileNameFalse & "A0100000133,"
            FileNameFalse = FileNameFalse & "A0100000134,"
            FileNameFalse = FileNameFalse & "A0100000135,"
            FileNameFalse = FileNameFalse & "A0100000136,"
            FileNameFalse = FileNameFalse & "A0100000137,"
            FileNameFalse = FileNameFalse & "A0100000138,"
            FileNameFalse = FileNameFalse & "A0100000139,"
            FileNameFalse = FileNameFalse & "A0100000140,"
            FileNameFalse = FileNameFalse & "A0100000141,"
            FileNameFalse = FileNameFalse & "A0100000142,"
            FileNameFalse = FileNameFalse & "A0100000143,"
        End If

        '定义连接文件
        Conn = New OleDbConnection()
        ' The same Jet-then-ACE fallback is used for the file under check. If both providers fail,
        ' the method returns False before any folder or report is created.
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


        '判断待检查文件的路径下，是否存在检查结果路径，若没有则新建
        Try
            ' MkDir throws when a folder already exists, so each nested Try starts one level
            ' deeper. If 检查结果 exists, the outer calls fail and the inner Try creates the file and
            ' date folders. If those exist too, only the date folder is attempted, and its failure
            ' is ignored.
            MkDir(FilePath & "检查结果\")
            MkDir(FilePath & "检查结果\" & FileNameStr & "\")
            MkDir(FilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePath & "检查结果\" & FileNameStr & "\")
                MkDir(FilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try
        ' Yields a path of the form folder\检查结果\name\DateStr\【11.检查雨水分区名称及编码-time】.TXT. A second
        ' run within the same second reuses the same name and overwrites it, because Output mode
        ' truncates the file.
        WrongFileNameStr = FilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\【" & "11.检查雨水分区名称及编码-" & ExameTimeStr & "】.TXT"
        'Print the Result Header  
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' File number 1 is assumed to be free. Print adds no line break of its own, so every line
        ' ends with an explicit CR LF.
        Print(1, "检查时间：" & Now.ToString & Chr(13) & Chr(10))
        Print(1, "======================================================================" & Chr(13) & Chr(10))
        Print(1, "雨水分区名称及编码存在问题如下：" & Chr(13) & Chr(10))
        Print(1, "======================================================================" & Chr(13) & Chr(10))
        ' Each list entry is treated as a table name such as YS_PIPE. The first two characters
        ' give the prefix ("YS") and the text from the fourth character on gives the feature type
        ' ("PIPE"); the third character is skipped as a separator.
        For id As Integer = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items(id).ToString.ToUpper
            TabName = Mid(TabNameStr, 4)
            TabNameAll = Mid(TabNameStr, 1, 2)
            ' Reset so a failed count does not carry the previous table's total.
            RecNum = 0
            ' The count feeds only the summary lines. If it fails, RecNum stays 0 from the reset
            ' above.
            Try
                '首先要检查的内容
                objCmd = New OleDbCommand("Select Count(*) as RecNumMax  From " & TabNameStr, Conn)
                objRd = objCmd.ExecuteReader
                If objRd.Read Then
                    RecNum = objRd("RecNumMax")
                End If
                objRd.Close()
            Catch
            End Try

            '第一步：判断表格名称是否对应；
            '约束检查
            '符合检查条件的记录
            If TabNameAll = "YS" Then
                ' Only tables with the YS prefix are checked. Tables with other prefixes are still
                ' counted but get no section in the report.
                Try
                    ' A record is flagged when its StormSystem_ID is empty or Null, or is a whole
                    ' entry of neither the name list nor the code list, passed as parameters. So one
                    ' field may hold either a zone name or a zone code.
                    objCmd = New OleDbCommand("Select *  From " & TabNameStr & " Where (Instr(1,?,','+StormSystem_ID+',')=0 And Instr(1,?,','+StormSystem_ID+',')=0) Or StormSystem_ID Is Null", Conn)
                    ' OLE DB parameters bind by position, so the names must be added before the
                    ' codes to match the order of the ? marks. With a name list ",A,B," the value
                    ' B is searched as ",B," and found, while AB becomes ",AB," and is not found,
                    ' so the record is flagged.
                    objCmd.Parameters.AddWithValue("@Names", "," & FileNameTrue)
                    objCmd.Parameters.AddWithValue("@Codes", "," & FileNameFalse)
                    objRd = objCmd.ExecuteReader
                    ' Resetting the counter per table drives both the lazy section header and the
                    ' per-table summary.
                    RecNumWrong = 0
                    Do While objRd.Read
                        System.Windows.Forms.Application.DoEvents()
                        RecNumWrong = RecNumWrong + 1
                        ToolStripStatusLabel2.Text = "正在提取点【" & TabNameStr & "】雨水分区名称及编码错误的记录，请稍候...<" & RecNumWrong.ToString & ">"
                        ' Point-type tables are identified by Exp_No and line-type tables by Lno.
                        ' For a type in neither group, PDH is not assigned here and keeps whatever
                        ' value it already held.
                        Select Case TabName
                            Case "MANHOLE", "COMB", "OUTFALL", "POINT", "WEIR", "GATE", "VALVE", "PUMPSTATION", "RETENTION", "WWTP", "STP", "RIVERNODE", "FLOOD", "DISCHARGER"
                                PDH = objRd("Exp_No")
                            Case "PIPE", "CONDUIT", "RIVER"
                                PDH = objRd("Lno")
                        End Select
                        ' The section header is printed only on the first flagged record. Tables
                        ' with no flagged records get their header in the summary branch below
                        ' instead.
                        If RecNumWrong = 1 Then
                            Print(1, "----------------------------------------------------------------------" & Chr(13) & Chr(10))
                            Print(1, "【" & TabNameStr & "】雨水分区名称及编码错误的记录如下：" & Chr(13) & Chr(10))
                        End If
                        '得到错误类型消息
                        Print(1, Format(RecNumWrong, "") & Chr(9) & PDH & Chr(9) & "雨水分区名称及编码错误:" & Chr(9) & objRd("StormSystem_ID") & Chr(13) & Chr(10))
                    Loop
                    objRd.Close()
                    Print(1, Chr(13) & Chr(10))
                    ' A table with no flagged records gets the same header, then a line giving how
                    ' many records were checked.
                    If RecNumWrong <= 0 Then
                        Print(1, "----------------------------------------------------------------------" & Chr(13) & Chr(10))
                        Print(1, "【" & TabNameStr & "】雨水分区名称及编码错误的记录如下：" & Chr(13) & Chr(10) & Chr(13) & Chr(10))
                        Print(1, "检查" & RecNum.ToString & "条记录，没有发现雨水分区名称及编码错误的记录！" & Chr(13) & Chr(10))
                    Else
                        ' The share is flagged/counted × 100, formatted to two decimals. For
                        ' example, 5 flagged out of 200 counted prints 2.50%.
                        Print(1, "检查" & RecNum.ToString & "条记录，一共发现" & RecNumWrong.ToString & "条记录雨水分区名称及编码错误，占" & Format((100 * RecNumWrong / RecNum), "#0.00") & "%。" & Chr(13) & Chr(10))
                    End If
                Catch
                    ' Any failure in the query, in reading Exp_No, Lno or StormSystem_ID, or in
                    ' printing lands here. The header is written and the table name and current
                    ' reader are passed to PrintExameError.
                    Print(1, "----------------------------------------------------------------------" & Chr(13) & Chr(10))
                    Print(1, "【" & TabNameStr & "】雨水分区名称及编码错误的记录如下：" & Chr(13) & Chr(10) & Chr(13) & Chr(10))
                    Call PrintExameError(TabNameStr, objRd)
                End Try
                ' Two blank lines close every checked table's section, whether the check succeeded
                ' or failed.
                Print(1, Chr(13) & Chr(10) & Chr(13) & Chr(10))
            End If
        Next
        ' The report is closed only after all tables are processed. True means the report was
        ' written, whatever number of records was flagged.
        FileClose(1)
        Conn.Close()
        Return True
    End Function
#End Region
End Class
