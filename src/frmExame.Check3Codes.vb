Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NewFileStr is the full path of the database, and its folder and file name also decide where
    ''' the report goes. The function returns False only when neither OLE DB provider can open the
    ''' file, and in that case no folder or report is made.
    ''' </summary>
    Public Function ExamePipePSBM(ByVal NewFileStr As String) As Boolean
        Dim GDType, FileNameStr, MdbFilePath As String
        Dim ExameCode As String

        ''街道代码，总主要排序，检查时候，防止特殊街道的代码录错
        Dim StretCodeStr As String
        GDType = ""
        FileNameStr = ""
        MdbFilePath = ""
        ExameCode = ""
        ' The list starts with a comma and each code is followed by one, forming a single string.
        ' The five street-code characters of each record are searched for in this string, so
        ' repeated entries such as 10002 make no difference to the test.
        StretCodeStr = ","
        StretCodeStr += "03001," '南山街道
        StretCodeStr += "03002," '前海街道 福海街道合并
        StretCodeStr += "03003," '南头桃源街道-原来沙河街道取消 
        StretCodeStr += "03004," '粤海街道-南山区增加
        StretCodeStr += "03005," '沙河街道-
        StretCodeStr += "03006," '招商街道-
        StretCodeStr += "03007," '蛇口街道
        StretCodeStr += "03008," '西丽街道
        StretCodeStr += "03009," '南头关口街道
        StretCodeStr += "03010," '南山区街道城管大队--2017年11月20日新增标识码
        StretCodeStr += "04001," '福田区新洲街道
        StretCodeStr += "04002," '福田区益田街道
        StretCodeStr += "04004," '福田区福田街道
        StretCodeStr += "04005," '福田区人民南街道
        StretCodeStr += "04006," '福田区莲花街道
        StretCodeStr += "04007," '福田区福田保税区管理局 
        StretCodeStr += "04008," '福田区华强北街道 
        StretCodeStr += "04009," '福田区沙头街道  
        StretCodeStr += "04010," '福田区梅林街道
        StretCodeStr += "04011," '福田区香蜜湖街道、原来皇岗街道的村和东海街道的村合并，新成立街道
        StretCodeStr += "05001," '罗湖区蔡屋围街
        StretCodeStr += "05002," '罗湖区翠竹街道  
        StretCodeStr += "05003," '罗湖区桂园街道
        StretCodeStr += "05005," '罗湖区南湖街道  
        StretCodeStr += "05006," '罗湖区东门街道
        StretCodeStr += "05007," '罗湖区东湖街道 
        StretCodeStr += "05008," '罗湖区北头街道  
        StretCodeStr += "05009," '罗湖区黄贝街道
        StretCodeStr += "06017," '盐田区梅沙街道 
        StretCodeStr += "06018," '盐田区沙头角街道
        StretCodeStr += "06019," '盐田区海山街道
        StretCodeStr += "06020," '盐田区盐田街道
        StretCodeStr += "06021," '盐田区大梅沙街道
        StretCodeStr += "06022," '盐田区三洲田街道
        StretCodeStr += "06023," '盐田区大鹏办事处-
        StretCodeStr += "06024," '盐田区葵涌街道
        StretCodeStr += "06025," '盐田区南澳街道
        StretCodeStr += "06026," '盐田办第一城市管理大队 
        StretCodeStr += "06027,"
        StretCodeStr += "06028,"
        StretCodeStr += "06029,"
        StretCodeStr += "06030,"
        StretCodeStr += "06031,"
        StretCodeStr += "06032,"

        StretCodeStr += "07003," '龙岗区龙岗街道
        StretCodeStr += "07006," '龙岗区平湖街道  
        StretCodeStr += "07009," '龙岗区横岗街道
        StretCodeStr += "07010," '龙岗区南湾街道 
        StretCodeStr += "07011," '龙岗区布吉街道  
        StretCodeStr += "07012," '龙岗区坂田街道
        StretCodeStr += "07013," '龙岗区园山街道
        StretCodeStr += "07014," '龙岗区坪地街道
        StretCodeStr += "07015," '龙岗区坪山街道
        StretCodeStr += "07016," '龙岗区坪山新区办事处
        StretCodeStr += "07017," '龙岗区龙城街道
        StretCodeStr += "07018," '龙岗区葵涌街道
        StretCodeStr += "07020," '龙岗区大鹏办事处-2016年7月12日 标识码

        StretCodeStr += "08001," '宝安区石岩街道
        StretCodeStr += "08002," '宝安区西乡街道
        StretCodeStr += "08003," '宝安区新安街道
        StretCodeStr += "08004," '宝安区福永街道

        StretCodeStr += "09001," '光明新区  
        StretCodeStr += "09002," '坪山新区
        StretCodeStr += "09003," '龙华新区  
        StretCodeStr += "09004," '坪山新区
        StretCodeStr += "09005," '龙华新区  
        StretCodeStr += "09006," '坪山新区

        StretCodeStr += "10001," '上线交换93
        StretCodeStr += "10002," '上线临时定位编码
        StretCodeStr += "10002," '上线交换94
        StretCodeStr += "10003," '机械化融合改造区域
        StretCodeStr += "10004," '上线交换95
        StretCodeStr += "10005," '佛山-转过来的数据，按代码检查
        StretCodeStr += "10006," '遥控船导入的数据区域
        FileNameStr = ReturnFileName(NewFileStr)
        ''获取文件所在路径
        MdbFilePath = ReturnFilePathStr(NewFileStr)
        ''检查的时间
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        ' The Jet 4.0 provider is tried first and the ACE 12.0 provider only if Open throws, so
        ' both older and newer Access files can be read with the same connection object.
        Conn = New OleDb.OleDbConnection
        Try
            ' Access 2000
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
            Conn.Open()
        Catch ex As Exception
            Try
                '   Access 2007
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & NewFileStr & "';Persist Security Info=False"
                Conn.Open()
            Catch ex1 As Exception
                ' Both providers failed here, and the report file is not open yet, so only the
                ' connection has to be closed before leaving.
                Conn.Close()
                ExamePipePSBM = False
                Exit Function
            End Try
        End Try
        ''if no error

        ''创建目录
        '' 检查结果 目录
        Try
            ' MkDir throws when a folder already exists, so each nested Catch retries from the
            ' next deeper level. For example, when 检查结果 already exists, the first call fails and
            ' the inner block makes the file-name and date folders. A failure at the date level is
            ' ignored, and FileOpen below then relies on that folder being there.
            MkDir(MdbFilePath & "检查结果\")
            MkDir(MdbFilePath & "检查结果\" & FileNameStr & "\")
            MkDir(MdbFilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
        Catch ex As Exception
            Try
                '已经存在，则在建立一次
                MkDir(MdbFilePath & "检查结果\" & FileNameStr & "\")
                MkDir(MdbFilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
            Catch ex1 As Exception
                Try
                    '已经存在，则在建立一次
                    MkDir(MdbFilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\")
                Catch ex2 As Exception
                End Try
            End Try
        End Try
        ''全域错误描述Str
        WrongFileNameStr = MdbFilePath & "检查结果\" & FileNameStr & "\" & DateStr & "\" & "【3.检查排水编码-" & ExameTimeStr & "】.TXT"
        ' File number 1 is the target of every Print call until FileClose, and Output mode starts
        ' a new file. The name includes the check time, which is built with full-width colons
        ' because an ASCII colon is not allowed in Windows file names, so each run to the second
        ' writes its own report.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "一、排水管点编码问题" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Dim ErrRecCount As Long
        Dim j, k As Integer

        ''先检查管点
        For j = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items(j).ToString.ToUpper
            GDType = Mid(TabNameStr, 4)
            ' The type name is everything after the first three characters of the table name, and
            ' it must be a whole entry of this list. The first two characters are kept as the type
            ' prefix that each code must start with.
            Select Case ",MANHOLE,COMB,OUTFALL,POINT,WEIR,GATE,VALVE,PUMPSTATION,RETENTION,WWTP,STP,RIVERNODE,FLOOD,DISCHARGER,".Contains("," & GDType & ",")
                Case True
                    Try
                        ErrRecCount = 0
                        ' Any ] is removed from the table name so that it cannot close the
                        ' bracket-quoted identifier early.
                        objCmd = New OleDb.OleDbCommand("Select * From [" & TabNameStr.Replace("]", "") & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        ''各个图幅的第一个循环ID
                        RecID = 1
                        While objRd.Read
                            ' DoEvents lets the status label repaint and keeps the form responding
                            ' while a long table is scanned.
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查【" & TabNameStr & "】排水管点编码问题，请稍候...<" & RecID.ToString & ">"
                            PDH = objRd("Exp_No")
                            ' 检查条件1：
                            ExameCode = ""
                            '  描述使用中文句号代替“，”
                            '字符串描述中不能有英文逗号
                            If Mid(PDH, 1, 2) <> Mid(TabNameStr, 1, 2) Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "排水管点表名称和管点编码类型不符"
                            End If
                            ''if error
                            '排水管点编码第2、3、4、5位 检查
                            If Val(Mid(PDH, 3, 4)) < 2000 Or Val(Mid(PDH, 3, 4)) > 2050 Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "年份【" & Mid(PDH, 3, 4) & "】错误"
                            End If

                            '排水管点编码第6、7、8、9、10位 检查
                            If Not StretCodeStr.Contains(Mid(PDH, 7, 5)) Then
                                '要都不包含，才是错误
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "街道代码【" & Mid(PDH, 7, 5) & "】不存在"
                            End If

                            '编码额外 检查
                            If PDH.Length <> 18 Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "编码位数【" & PDH.Length.ToString & "】不正确，应为18位"
                            End If
                            ' Each failing record gets the next error number. The table heading is
                            ' printed only when the first error appears, so a table with no errors
                            ' gets its heading later, in the summary branch.
                            If ExameCode <> "" Then
                                ErrRecCount += 1
                                Select Case ErrRecCount
                                    Case 1
                                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                        Print(1, "【" & TabNameStr & "】排水管点编码问题如下：" & vbCrLf)
                                End Select
                                ' Each report line holds the error number, the raw code and the
                                ' joined messages, separated by tabs.
                                ExameCode = PDH & vbTab & ExameCode
                                Print(1, Format(ErrRecCount, "") & vbTab & ExameCode & vbCrLf)
                            End If
                            RecID += 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)
                        ' A table with no rows also ends up here, which keeps the percentage
                        ' branch from dividing by zero.
                        If ErrRecCount <= 0 Then

                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管点编码问题如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & (RecID - 1).ToString & "条记录，没有发现编码错误的记录！" & vbCrLf)
                        Else

                            ' Example: 3 bad codes among 200 rows gives 100 * 3 / 200, printed as
                            ' 1.50%.
                            Print(1, "检查" & (RecID - 1).ToString & "条记录，一共发现" & ErrRecCount.ToString & "条记录编码错误，占" & Format(100 * ErrRecCount / (RecID - 1), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch ex As Exception
                        ' Any failure while reading, such as a missing Exp_No column, ends only
                        ' this table, and the loop moves on to the next selected table.
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    Print(1, vbCrLf & vbCrLf)
            End Select
        Next j

        Print(1, vbCrLf & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        Print(1, "二、排水管线编码问题" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf)
        ''再检查管线
        For k = 0 To ListBoxSelect.Items.Count - 1
            TabNameStr = ListBoxSelect.Items(k).ToString.ToUpper
            GDType = Mid(TabNameStr, 4)
            ' Line tables use the same prefix and type-name layout in their table names as point
            ' tables, but the type name is matched against this shorter list.
            Select Case ",PIPE,CONDUIT,RIVER,".Contains("," & GDType & ",")
                Case True
                    Try
                        ErrRecCount = 0
                        objCmd = New OleDb.OleDbCommand("Select * From [" & TabNameStr.Replace("]", "") & "]", Conn)
                        objRd = objCmd.ExecuteReader()
                        ''各个图幅的第一个循环ID
                        RecID = 1
                        While objRd.Read
                            System.Windows.Forms.Application.DoEvents()
                            ToolStripStatusLabel2.Text = "正在检查【" & TabNameStr & "】排水管线编码问题，请稍候...<" & RecID.ToString & ">"
                            ' Line codes read from Lno go through the same prefix, year and
                            ' street-code tests as point codes. The only difference is the
                            ' required length, which is 23 characters instead of 18.
                            PDH = objRd("Lno")
                            ' 检查条件1：
                            ExameCode = ""
                            '  描述使用中文句号代替“，”
                            '字符串描述中不能有英文逗号
                            If Mid(PDH, 1, 2) <> Mid(TabNameStr, 1, 2) Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "排水管线表名称和管线编码类型不符"
                            End If
                            ''if error
                            '排水管线编码第2、3、4、5位 检查
                            If Val(Mid(PDH, 3, 4)) < 2000 Or Val(Mid(PDH, 3, 4)) > 2050 Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "年份【" & Mid(PDH, 3, 4) & "】错误"
                            End If

                            '排水管线编码第6、7、8、9、10位 检查
                            If Not StretCodeStr.Contains(Mid(PDH, 7, 5)) Then
                                '要都不包含，才是错误
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "街道代码【" & Mid(PDH, 7, 5) & "】不存在"
                            End If

                            '编码额外 检查
                            If PDH.Length <> 23 Then
                                ExameCode = IIf(ExameCode = "", "", ExameCode & ",") & "编码位数【" & PDH.Length.ToString & "】不正确，应为23位"
                            End If

                            If ExameCode <> "" Then
                                ErrRecCount += 1
                                Select Case ErrRecCount
                                    Case 1
                                        Print(1, "----------------------------------------------------------------------" & vbCrLf)
                                        Print(1, "【" & TabNameStr & "】排水管线编码问题如下：" & vbCrLf)
                                End Select
                                ExameCode = PDH & vbTab & ExameCode
                                Print(1, Format(ErrRecCount, "") & vbTab & ExameCode & vbCrLf)
                            End If
                            RecID += 1
                        End While
                        objRd.Close()
                        Print(1, vbCrLf)
                        If ErrRecCount <= 0 Then
                           
                            Print(1, "----------------------------------------------------------------------" & vbCrLf)
                            Print(1, "【" & TabNameStr & "】排水管线编码问题如下：" & vbCrLf & vbCrLf)
                            Print(1, "检查" & (RecID - 1).ToString & "条记录，没有发现编码错误的记录！" & vbCrLf)
                        Else
                           
                            Print(1, "检查" & (RecID - 1).ToString & "条记录，一共发现" & ErrRecCount.ToString & "条记录编码错误，占" & Format(100 * ErrRecCount / (RecID - 1), "#0.00") & "%。" & vbCrLf)
                        End If
                    Catch ex As Exception
                        Call PrintExameError(TabNameStr, objRd)
                    End Try
                    ' Line tables are followed by one blank line, where point tables are followed
                    ' by two.
                    Print(1, vbCrLf)
            End Select
        Next k
        ' Closing file number 1 here frees it, so a later check can open its own report with the
        ' same number.
        FileClose(1)
        Conn.Close()
        ' True means only that the database opened and the report was written. Tables that failed
        ' inside the loop are noted in the report and do not change this result.
        ExamePipePSBM = True
    End Function
End Class
