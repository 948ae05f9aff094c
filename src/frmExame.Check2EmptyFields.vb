Imports System.Data.OleDb
Partial Public Class frmExame
    Inherits Form

    ''' <summary>
    ''' NewFileStr is the full path of the database file. It goes straight into the connection
    ''' string and is also split by ReturnFileName and ReturnFilePathStr to place the report. The
    ''' result is False only when neither OLE DB provider can open the file, and then no folder or
    ''' report is made. Otherwise it is True once the report has been closed, whatever the report
    ''' holds.
    ''' </summary>
    Public Function ExamePipePSZDNull(ByVal NewFileStr As String) As Boolean
        Dim IsNewPipe As Boolean
        Dim FileName As String = ""
        Dim FilePathStr As String = ""
        Dim TabName As String = ""
        Dim i As Integer
        ' ErrTabStr collects, for one row, the comma-separated names of the empty required
        ' columns. An empty ErrTabStr after the tests means the row passed.
        Dim ErrTabStr As String = ""
        Dim TabNameStr As String = ""
        ' JLS counts the rows with at least one empty column in the current table and numbers
        ' their report lines. It is reset at the start of each table, so numbering restarts at 1
        ' in every section.
        Dim JLS As Long = 0
        ' ExaRecordSum runs one ahead of the rows read. It is set to 1 before the first row and
        ' raised after each, so the number of rows checked is always ExaRecordSum - 1.
        Dim ExaRecordSum As Long = 0
        ' IsNewPipe is False only when the data-type combo reads exactly 存量排水管道. Any other text,
        ' including an empty one, makes it True and turns on the extra field checks inside each
        ' "If IsNewPipe" block.
        IsNewPipe = IIf(ComboDataType.Text = "存量排水管道", False, True) '根据需求区分是否为存量管道


        ' The two parts taken from NewFileStr are used only to build the report folder and file
        ' name below. The database itself is opened with the full NewFileStr.
        FileName = ReturnFileName(NewFileStr)
        FilePathStr = ReturnFilePathStr(NewFileStr)



        ' ExameTimeStr joins DateStr with the current hour, minute and second, separated by
        ' full-width colons (：). The string becomes part of the report's file name, and an ASCII
        ' colon is not allowed in a Windows file name. The parts are not zero-padded, so 9:05:03
        ' gives "9：5：3".
        ExameTimeStr = DateStr & " " & _
          Now.Hour.ToString & "：" & _
          Now.Minute.ToString & "：" & _
          Now.Second.ToString

        '打开access数据库
        Conn = New OleDbConnection
        ' Jet 4.0 is tried first and ACE 12.0 second. Jet reads .mdb files, while .accdb files
        ' need the ACE provider, so either kind of Access file can be checked. The path is wrapped
        ' in single quotes inside the connection string.
        Try
            Conn.ConnectionString = _
        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & "'" & NewFileStr & "'" & ";" & "Persist Security Info=False"
            Conn.Open()
        Catch ex As Exception
            Try
                Conn.ConnectionString = _
  "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & "'" & NewFileStr & "'" & ";" & "Persist Security Info=False"
                Conn.Open()
            Catch
                ' Any failure of the second provider, whatever its cause, ends here. The
                ' connection is closed and False is returned before any folder or report file
                ' exists, so a failed open leaves no output on disk.
                Conn.Close()
                ExamePipePSZDNull = False
                Exit Function
            End Try
        End Try

        ' MkDir raises an error when a folder already exists, so the three levels are made in a
        ' fall-through chain. If 检查结果 exists, the first call fails and the inner block starts
        ' again at the file-name level. If that level exists too, only the date level is made. An
        ' error at the last level is ignored, and FileOpen below then raises an error if the date
        ' folder is still missing.
        Try
            MkDir(FilePathStr & "检查结果\")
            MkDir(FilePathStr & "检查结果\" & FileName & "\")
            MkDir(FilePathStr & "检查结果\" & FileName & "\" & DateStr & "\")

        Catch
            Try
                MkDir(FilePathStr & "检查结果\" & FileName & "\")
                MkDir(FilePathStr & "检查结果\" & FileName & "\" & DateStr & "\")
            Catch ex As Exception
                Try
                    MkDir(FilePathStr & "检查结果\" & FileName & "\" & DateStr & "\")
                Catch
                End Try
            End Try
        End Try

        ' Because ExameTimeStr is part of the name, each run normally writes a new file in the
        ' date folder. Two runs within the same second produce the same name, and the second run
        ' replaces the first one's report. WrongFileNameStr keeps the full report path after the
        ' function returns.
        WrongFileNameStr = FilePathStr & "检查结果\" & FileName & "\" & DateStr & "\" & "【2.检查排水字段为空的记录-" & ExameTimeStr & "】.TXT"
        ' File number 1 is used by every Print below and is closed only after the last table. No
        ' other code may hold file number 1 while this runs. OpenMode.Output creates the file or
        ' empties an existing one, and the call sits outside any Try, so an error here propagates
        ' to the caller.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' Now.ToString formats the check time in the current culture's date format, unlike
        ' ExameTimeStr, which builds its own text.
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "排水字段为空的记录明细如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)
        ' Tables are checked in list order. An empty list gives a report with only the three
        ' header lines, and the function still returns True.
        For i = 0 To ListBoxSelect.Items.Count - 1
            JLS = 0
            ' Upper-casing makes both the Case match and the HS/WS prefix test independent of how
            ' the name was typed in the list. The upper-cased name is also what the query and the
            ' report use.
            TabName = UCase(ListBoxSelect.Items(i))
            ' The Case below is chosen from the table in hand with its first three characters
            ' dropped. For example, "PS_MANHOLE" gives "MANHOLE".
            TabNameStr = Mid(TabName, 4)
            ' DoEvents lets the form repaint the status label and handle input while the long
            ' check runs on the UI thread. It runs once per table here and once per row below.
            Application.DoEvents()
            ' The status label names the table being checked. The per-row update below adds the
            ' row number inside angle brackets.
            ToolStripStatusLabel2.Text = "正在检查字段不能为空的记录，请稍候..." & "【" & TabName & "】"



            ' Any error in this block ends the table's section with a note of the error. Examples
            ' are a missing table, or a checked column the table lacks. Lines already printed stay,
            ' the summary line is not written, and the loop moves on to the next table.
            Try
                '打开表
                objCmd = New OleDbCommand("Select * From [" & TabName & "]", Conn)
                ' objRd stays assigned after the loop and is handed to PrintExameError if anything
                ' below fails. The table name is put in square brackets in the SQL, so names with
                ' spaces or reserved words are still read as one table name.
                objRd = objCmd.ExecuteReader()
                ' ExaRecordSum is set inside the Try, after the reader opened. It therefore
                ' restarts at 1 for every table.
                ExaRecordSum = 1
                ' The section header is printed only after ExecuteReader succeeds. A table that
                ' cannot be opened gets no header, only what the Catch writes.
                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                Print(1, "【" & TabName & "】字段为空的记录如下：" & vbCrLf)
                ' Rows are read forward-only, and nothing is kept per table beyond JLS and
                ' ExaRecordSum. Memory use therefore does not grow with the size of the table.
                While objRd.Read() = True
                    Application.DoEvents()
                    ' The label shows the 1-based number of the row being checked, because
                    ' ExaRecordSum starts at 1 and is raised only after the row's tests.
                    ToolStripStatusLabel2.Text = "正在检查字段不能为空的记录，请稍候..." & "【" & TabName & "<" & ExaRecordSum.ToString & ">】"
                    ' ErrTabStr is reset for every row, so names collected for one row never carry
                    ' into the next row's report line.
                    ErrTabStr = ""
                    ' Select Case compares TabNameStr with each label exactly. HS_PIPE matches
                    ' PIPE, but HSPIPE gives IPE and matches nothing. A name that matches no label
                    ' has its rows read and counted with no column tested, and its summary reports
                    ' no empty fields.
                    Select Case TabNameStr

                        Case "PIPE"

                            ' The key printed on the report line is read before any test. Lno
                            ' itself is not among PIPE's tested columns, so an empty Lno shows
                            ' only as an empty key in a row's line.
                            BDH = objRd("Lno")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ' Each test uses ToString. A database Null (DBNull, whose ToString
                                ' is "") and a zero-length string both count as empty, while a
                                ' single space or a 0 does not. The IIf adds a comma only before
                                ' the second and later names, so an empty Prj_No and Grade give
                                ' "Prj_No,Grade".
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'Grade      市政管线等级（REQUIRED）
                            If objRd("Grade").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Grade", ErrTabStr & ",Grade")
                            End If

                            'S_Point      起点编码（REQUIRED）
                            If objRd("S_Point").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "S_Point", ErrTabStr & ",S_Point")
                            End If

                            'S_Deep      起点埋深（M）（REQUIRED）
                            If objRd("S_Deep").ToString = "" Then
                                ' Depth and elevation columns are tested only for presence. A
                                ' value of 0 or a negative number passes, and no range is checked
                                ' here.
                                ErrTabStr = IIf(ErrTabStr = "", "S_Deep", ErrTabStr & ",S_Deep")
                            End If

                            'In_Elev      起点管内底高程（M）（REQUIRED）
                            If objRd("In_Elev").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "In_Elev", ErrTabStr & ",In_Elev")
                            End If

                            'E_Point      末点编码（REQUIRED）
                            If objRd("E_Point").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "E_Point", ErrTabStr & ",E_Point")
                            End If

                            'E_Deep      末点埋深（M）（REQUIRED）
                            If objRd("E_Deep").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "E_Deep", ErrTabStr & ",E_Deep")
                            End If

                            'Out_Elev      末点管内底高程（M）（REQUIRED）
                            If objRd("Out_Elev").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Out_Elev", ErrTabStr & ",Out_Elev")
                            End If

                            'Type        设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'Code        设施编号（REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Pressure_Type      排水管道性质（REQUIRED）
                            If objRd("Pressure_Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Pressure_Type", ErrTabStr & ",Pressure_Type")
                            End If

                            'Invert_Silphon      起点是否倒虹吸管（REQUIRED）
                            If objRd("Invert_Silphon").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Invert_Silphon", ErrTabStr & ",Invert_Silphon")
                            End If

                            'Material      管段材质（REQUIRED）
                            If objRd("Material").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Material", ErrTabStr & ",Material")
                            End If

                            'ShapeType      形状（REQUIRED）
                            If objRd("ShapeType").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "ShapeType", ErrTabStr & ",ShapeType")
                            End If

                            'PSize      管道尺寸（mm）（REQUIRED）
                            If objRd("PSize").ToString = "" Then
                                ' PSize is tested only for presence. Any stored size, even 0,
                                ' satisfies the check.
                                ErrTabStr = IIf(ErrTabStr = "", "PSize", ErrTabStr & ",PSize")
                            End If

                            'PipeLength      管段长度（M）（REQUIRED）
                            If objRd("PipeLength").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "PipeLength", ErrTabStr & ",PipeLength")
                            End If

                            'FlowDir      管段水流方向（REQUIRED）
                            If objRd("FlowDir").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "FlowDir", ErrTabStr & ",FlowDir")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ' Date columns follow the same rule. Any stored date passes, and
                                ' only Null or a zero-length text is reported.
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ' Names are added in the order the tests run, so a row's report
                                ' line lists its empty columns in this order, not in the table's
                                ' column order.
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Plan      规划（REQUIRED）
                            If objRd("Plan").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Plan", ErrTabStr & ",Plan")
                            End If

                            'Pipe_Type      管线类型（REQUIRED）
                            If objRd("Pipe_Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Pipe_Type", ErrTabStr & ",Pipe_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ' The prefix test reads TabName, the full upper-cased name,
                                    ' not TabNameStr, so HS_PIPE and WS_PIPE need SewageSystem_ID.
                                    ' For HS and WS tables StormSystem_ID is never read, so that
                                    ' column may be absent from them without sending the table to
                                    ' the Catch.
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                ' Reached for every table whose prefix is not HS or WS. Such
                                ' tables need StormSystem_ID, and SewageSystem_ID is not checked
                                ' for them.
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            ' These fields are required only when IsNewPipe is True, that is, for any
                            ' data type other than 存量排水管道.
                            If IsNewPipe = True Then

                                ' These columns are read only inside this block. A table that
                                ' lacks ServiceLife, EmBed, Interface, Ename, Design_Dept,
                                ' Conster_Dept or Belong therefore passes under 存量排水管道, but jumps
                                ' to the Catch for any other data type.
                                If objRd("ServiceLife").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "ServiceLife", ErrTabStr & ",ServiceLife")
                                End If

                                If objRd("EmBed").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "EmBed", ErrTabStr & ",EmBed")
                                End If

                                If objRd("Interface").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Interface", ErrTabStr & ",Interface")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            ' A row line is written only when at least one name was collected. JLS
                            ' is raised first, so the first such row in a table is numbered 1, for
                            ' example "1,管段编号<key>记录为空的字段包括：Grade,Material". Format with an empty
                            ' format string writes the number in its general form.
                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        Case "CONDUIT"

                            ' CONDUIT uses the same Lno key and report wording as PIPE. Its list
                            ' adds Conduit_Style1/2 and Shape_Data1/2 and uses Conduit_Type
                            ' instead of Pipe_Type. It requires EmBed on every row rather than
                            ' only when IsNewPipe is True. Pressure_Type, Invert_Silphon and PSize are
                            ' not checked.
                            BDH = objRd("Lno")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ' The project, geometry and audit columns tested for CONDUIT match
                                ' PIPE's one for one. Only the type, size and classification
                                ' columns differ between the two lists.
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'Grade      市政管线等级（REQUIRED）
                            If objRd("Grade").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Grade", ErrTabStr & ",Grade")
                            End If

                            'S_Point      起点编码（REQUIRED）
                            If objRd("S_Point").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "S_Point", ErrTabStr & ",S_Point")
                            End If

                            'S_Deep      起点埋深（M）（REQUIRED）
                            If objRd("S_Deep").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "S_Deep", ErrTabStr & ",S_Deep")
                            End If

                            'In_Elev      起点管内底高程（M）（REQUIRED）
                            If objRd("In_Elev").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "In_Elev", ErrTabStr & ",In_Elev")
                            End If

                            'E_Point      末点编码（REQUIRED）
                            If objRd("E_Point").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "E_Point", ErrTabStr & ",E_Point")
                            End If

                            'E_Deep      末点埋深（M）（REQUIRED）
                            If objRd("E_Deep").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "E_Deep", ErrTabStr & ",E_Deep")
                            End If

                            'Out_Elev      末点管内底高程（M）（REQUIRED）
                            If objRd("Out_Elev").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Out_Elev", ErrTabStr & ",Out_Elev")
                            End If

                            'Conduit_Style1      设施类型1（REQUIRED）
                            If objRd("Conduit_Style1").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Conduit_Style1", ErrTabStr & ",Conduit_Style1")
                            End If

                            'Conduit_Style2      设施类型2（REQUIRED）
                            If objRd("Conduit_Style2").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Conduit_Style2", ErrTabStr & ",Conduit_Style2")
                            End If

                            'Type      设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'Code      设施编码（REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Material      材质（REQUIRED）
                            If objRd("Material").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Material", ErrTabStr & ",Material")
                            End If

                            'ShapeType      形状（REQUIRED）
                            If objRd("ShapeType").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "ShapeType", ErrTabStr & ",ShapeType")
                            End If

                            'Shape_Data1      尺寸参数1（REQUIRED）
                            If objRd("Shape_Data1").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Shape_Data1", ErrTabStr & ",Shape_Data1")
                            End If

                            'Shape_Data2      尺寸参数2（REQUIRED）
                            If objRd("Shape_Data2").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Shape_Data2", ErrTabStr & ",Shape_Data2")
                            End If

                            'PipeLength      管线长度　（M）（REQUIRED）
                            If objRd("PipeLength").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "PipeLength", ErrTabStr & ",PipeLength")
                            End If

                            'FlowDir      水流流向（REQUIRED）
                            If objRd("FlowDir").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "FlowDir", ErrTabStr & ",FlowDir")
                            End If

                            'EmBed      埋设方式（REQUIRED）
                            If objRd("EmBed").ToString = "" Then
                                ' Because EmBed is tested for every CONDUIT row, the column must
                                ' exist in every conduit table, whatever the data type.
                                ErrTabStr = IIf(ErrTabStr = "", "EmBed", ErrTabStr & ",EmBed")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Plan      规划（REQUIRED）
                            If objRd("Plan").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Plan", ErrTabStr & ",Plan")
                            End If

                            'Conduit_Type      类型（REQUIRED）
                            If objRd("Conduit_Type").ToString = "" Then
                                ' Conduit_Type takes the place of PIPE's Pipe_Type. A conduit
                                ' table lacking Conduit_Type goes to the Catch even when Pipe_Type
                                ' is present.
                                ErrTabStr = IIf(ErrTabStr = "", "Conduit_Type", ErrTabStr & ",Conduit_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                ' Same rule as for pipes: only tables prefixed HS or WS check
                                ' SewageSystem_ID; all others check StormSystem_ID.
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            ' This set matches PIPE's except for EmBed, which CONDUIT already
                            ' tests for every row above. Each column name therefore appears at
                            ' most once in a row's line.
                            If IsNewPipe = True Then


                                If objRd("ServiceLife").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "ServiceLife", ErrTabStr & ",ServiceLife")
                                End If

                                If objRd("Interface").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Interface", ErrTabStr & ",Interface")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            ' The line format is the same as PIPE's, and the key is again Lno,
                            ' read before the tests.
                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        ' An empty Case still ends the Select, so a RIVER table never falls into
                        ' another list. Its rows only raise ExaRecordSum.
                        Case "RIVER"

                        Case "MANHOLE"

                            ' MANHOLE, COMB, OUTFALL and POINT key their report lines on Exp_No
                            ' and also test it as a required column. A row with a zero-length
                            ' Exp_No lists Exp_No and shows an empty key between the angle
                            ' brackets.
                            BDH = objRd("Exp_No")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'MapCode    地图编号（REQUIRED）
                            If objRd("MapCode").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MapCode", ErrTabStr & ",MapCode")
                            End If

                            'Exp_No      设施编号（REQUIRED）
                            If objRd("Exp_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Exp_No", ErrTabStr & ",Exp_No")
                            End If

                            'Type      设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'X      X坐标（m）（REQUIRED）
                            If objRd("X").ToString = "" Then
                                ' Coordinates are tested only for presence. A stored 0 passes, and
                                ' no bounds are checked here.
                                ErrTabStr = IIf(ErrTabStr = "", "X", ErrTabStr & ",X")
                            End If

                            'Y      Y坐标（m）（REQUIRED）
                            If objRd("Y").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Y", ErrTabStr & ",Y")
                            End If

                            'High      地面高程（m）（REQUIRED）
                            If objRd("High").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "High", ErrTabStr & ",High")
                            End If

                            'WellDeep      井深（m）（REQUIRED）
                            If objRd("WellDeep").ToString = "" Then
                                ' WellDeep is required only in MANHOLE. COMB, OUTFALL and POINT
                                ' never read it.
                                ErrTabStr = IIf(ErrTabStr = "", "WellDeep", ErrTabStr & ",WellDeep")
                            End If

                            'Code      井编号（REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Model      井模型（REQUIRED）
                            If objRd("Model").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Model", ErrTabStr & ",Model")
                            End If

                            'WellShape      井断面形状（REQUIRED）
                            If objRd("WellShape").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellShape", ErrTabStr & ",WellShape")
                            End If

                            'WellSize      井规格（REQUIRED）
                            If objRd("WellSize").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellSize", ErrTabStr & ",WellSize")
                            End If

                            'WellMaterial      井材料（REQUIRED）
                            If objRd("WellMaterial").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellMaterial", ErrTabStr & ",WellMaterial")
                            End If

                            'WellPipes      井管道连接数量（REQUIRED）
                            If objRd("WellPipes").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellPipes", ErrTabStr & ",WellPipes")
                            End If

                            'WaterDeep      管道上游水深（M）（REQUIRED）
                            If objRd("WaterDeep").ToString = "" Then
                                ' WaterDeep and MudDeep must hold a value even where there is no
                                ' water or silt. A recorded 0 satisfies the test, while Null does
                                ' not.
                                ErrTabStr = IIf(ErrTabStr = "", "WaterDeep", ErrTabStr & ",WaterDeep")
                            End If

                            'MudDeep      泥深（M）（REQUIRED）
                            If objRd("MudDeep").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MudDeep", ErrTabStr & ",MudDeep")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'Visibility      地上可见（REQUIRED）
                            If objRd("Visibility").ToString = "" Then
                                ' Visibility is required for every MANHOLE row. A manhole table
                                ' without the column raises an error for both data types.
                                ErrTabStr = IIf(ErrTabStr = "", "Visibility", ErrTabStr & ",Visibility")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Manhole_Type      类型（REQUIRED）
                            If objRd("Manhole_Type").ToString = "" Then
                                ' Manhole_Type is the MANHOLE counterpart of Pipe_Type,
                                ' Conduit_Type, Comb_Type, Outfall_Type and Point_Type in the
                                ' other lists.
                                ErrTabStr = IIf(ErrTabStr = "", "Manhole_Type", ErrTabStr & ",Manhole_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                ' The same prefix rule as for pipes.
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            ' WellPipes and Visibility are required on every manhole row above, so
                            ' only the remaining fields depend on IsNewPipe here.
                            If IsNewPipe = True Then

                                ' PointPosition is read only in this block. A manhole table
                                ' without it passes under 存量排水管道 and goes to the Catch otherwise.
                                If objRd("PointPosition").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "PointPosition", ErrTabStr & ",PointPosition")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                ' The report line is the same for every table type, and each row
                                ' gets at most one line, however many of its columns are empty.
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        ' Compared with MANHOLE, COMB does not test WellDeep, WaterDeep or MudDeep
                        ' and adds Inlet_Type. Its other well columns (WellShape, WellMaterial,
                        ' WellSize, Model) are required on every row.
                        Case "COMB"

                            ' COMB requires Visibility on every row but checks WellPipes only when
                            ' IsNewPipe is True, the reverse of MANHOLE for WellPipes.
                            BDH = objRd("Exp_No")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'MapCode    地图编号（REQUIRED）
                            If objRd("MapCode").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MapCode", ErrTabStr & ",MapCode")
                            End If

                            'Exp_No      设施编号（REQUIRED）
                            If objRd("Exp_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Exp_No", ErrTabStr & ",Exp_No")
                            End If

                            'Type      设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'X      X坐标（m）（REQUIRED）
                            If objRd("X").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "X", ErrTabStr & ",X")
                            End If

                            'Y      Y坐标（m）（REQUIRED）
                            If objRd("Y").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Y", ErrTabStr & ",Y")
                            End If

                            'High      顶部高程（m）（REQUIRED）
                            If objRd("High").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "High", ErrTabStr & ",High")
                            End If

                            'Code      设施编号(REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Inlet_Type      入口类型（REQUIRED）
                            If objRd("Inlet_Type").ToString = "" Then
                                ' Inlet_Type is read only for COMB tables. A COMB table lacking it
                                ' ends its section in the Catch on the first row.
                                ErrTabStr = IIf(ErrTabStr = "", "Inlet_Type", ErrTabStr & ",Inlet_Type")
                            End If

                            'WellShape      井断面形状（REQUIRED）
                            If objRd("WellShape").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellShape", ErrTabStr & ",WellShape")
                            End If

                            'WellMaterial      井材料（REQUIRED）
                            If objRd("WellMaterial").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellMaterial", ErrTabStr & ",WellMaterial")
                            End If

                            'WellSize      井规格（REQUIRED）
                            If objRd("WellSize").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "WellSize", ErrTabStr & ",WellSize")
                            End If

                            'Model      井模型（REQUIRED）
                            If objRd("Model").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Model", ErrTabStr & ",Model")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'Visibility      地上可见（REQUIRED）
                            If objRd("Visibility").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Visibility", ErrTabStr & ",Visibility")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Comb_Type      类型（REQUIRED）
                            If objRd("Comb_Type").ToString = "" Then
                                ' Comb_Type is tested for every COMB row, like the type column of
                                ' each other list.
                                ErrTabStr = IIf(ErrTabStr = "", "Comb_Type", ErrTabStr & ",Comb_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            If IsNewPipe = True Then

                                ' WellPipes is read only here for COMB. Under 存量排水管道 a COMB table
                                ' without the column is checked fully, while MANHOLE would fail on
                                ' it.
                                If objRd("WellPipes").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "WellPipes", ErrTabStr & ",WellPipes")
                                End If

                                If objRd("PointPosition").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "PointPosition", ErrTabStr & ",PointPosition")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            ' The COMB report line has the same format as the other lists, with
                            ' Exp_No as the key.
                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        ' OUTFALL is the only list with Bottom_Elev, OutfallShape, OutfallType,
                        ' ReceiveWater and the Flap columns, and it tests none of the well
                        ' columns. Both OutfallType and Outfall_Type are tested, so both columns
                        ' must exist.
                        Case "OUTFALL"

                            ' The Flap, Flap_Diameter, Flap_TopEle, Flap_BotEle and Flap_Materail
                            ' fields are required on every outfall row, whatever Flap holds.
                            BDH = objRd("Exp_No")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'MapCode    地图编号（REQUIRED）
                            If objRd("MapCode").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MapCode", ErrTabStr & ",MapCode")
                            End If

                            'Exp_No      设施编号（REQUIRED）
                            If objRd("Exp_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Exp_No", ErrTabStr & ",Exp_No")
                            End If

                            'Type      设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'X      X坐标（m）（REQUIRED）
                            If objRd("X").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "X", ErrTabStr & ",X")
                            End If

                            'Y      Y坐标（m）（REQUIRED）
                            If objRd("Y").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Y", ErrTabStr & ",Y")
                            End If

                            'High      地面高程（m）（REQUIRED）
                            If objRd("High").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "High", ErrTabStr & ",High")
                            End If

                            'Bottom_Elev      底部高程（m）（REQUIRED）
                            If objRd("Bottom_Elev").ToString = "" Then
                                ' Bottom_Elev is tested only for presence, like High. The two
                                ' values are not compared with each other.
                                ErrTabStr = IIf(ErrTabStr = "", "Bottom_Elev", ErrTabStr & ",Bottom_Elev")
                            End If

                            'OutfallShape      断面形状（REQUIRED）
                            If objRd("OutfallShape").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "OutfallShape", ErrTabStr & ",OutfallShape")
                            End If

                            'OutfallType      出口类型（REQUIRED）
                            If objRd("OutfallType").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "OutfallType", ErrTabStr & ",OutfallType")
                            End If

                            'Code      排口编号（REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Flap      止逆阀（REQUIRED）
                            If objRd("Flap").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Flap", ErrTabStr & ",Flap")
                            End If

                            'Flap_Diameter      止逆阀直径（REQUIRED）
                            If objRd("Flap_Diameter").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Flap_Diameter", ErrTabStr & ",Flap_Diameter")
                            End If

                            'Flap_TopEle        止逆阀顶部高程（REQUIRED）
                            If objRd("Flap_TopEle").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Flap_TopEle", ErrTabStr & ",Flap_TopEle")
                            End If

                            'Flap_BotEle      止逆阀底部高程（REQUIRED）
                            If objRd("Flap_BotEle").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Flap_BotEle", ErrTabStr & ",Flap_BotEle")
                            End If

                            'Flap_Materail      止逆阀材料（REQUIRED）
                            If objRd("Flap_Materail").ToString = "" Then
                                ' The column is read by its name as spelled, Flap_Materail. A
                                ' table whose column carries a different name raises an error, and
                                ' the section ends in the Catch.
                                ErrTabStr = IIf(ErrTabStr = "", "Flap_Materail", ErrTabStr & ",Flap_Materail")
                            End If

                            'ReceiveWater        接受水体（REQUIRED）
                            If objRd("ReceiveWater").ToString = "" Then
                                ' ReceiveWater is required for every outfall row, whether the
                                ' table takes the SewageSystem_ID or the StormSystem_ID branch
                                ' below.
                                ErrTabStr = IIf(ErrTabStr = "", "ReceiveWater", ErrTabStr & ",ReceiveWater")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Outfall_Type      类型（REQUIRED）
                            If objRd("Outfall_Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Outfall_Type", ErrTabStr & ",Outfall_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            ' Visibility is checked for outfalls only when IsNewPipe is True, unlike
                            ' MANHOLE and COMB where it is always required.
                            If IsNewPipe = True Then

                                ' PointPosition is tested first in this block, so for OUTFALL it
                                ' comes before Visibility in a row's list of names.
                                If objRd("PointPosition").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "PointPosition", ErrTabStr & ",PointPosition")
                                End If

                                If objRd("Visibility").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Visibility", ErrTabStr & ",Visibility")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                ' An outfall row with several empty Flap columns lists each one
                                ' separately in this line.
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        ' POINT keeps only the shared project, location, source, date, status and
                        ' operator columns plus Point_Type. It tests no well, outfall or size
                        ' column.
                        Case "POINT"

                            ' POINT has the shortest always-required list. WellPipes and
                            ' Visibility are checked only when IsNewPipe is True.
                            BDH = objRd("Exp_No")

                            'Prj_No    工程编码（REQUIRED）
                            If objRd("Prj_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_No", ErrTabStr & ",Prj_No")
                            End If

                            'Prj_Name      工程名称（REQUIRED）
                            If objRd("Prj_Name").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Prj_Name", ErrTabStr & ",Prj_Name")
                            End If

                            'MapCode    地图编号（REQUIRED）
                            If objRd("MapCode").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MapCode", ErrTabStr & ",MapCode")
                            End If

                            'Exp_No      设施编号（REQUIRED）
                            If objRd("Exp_No").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Exp_No", ErrTabStr & ",Exp_No")
                            End If

                            'Type      设施类型（REQUIRED）
                            If objRd("Type").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Type", ErrTabStr & ",Type")
                            End If

                            'X      X坐标（m）（REQUIRED）
                            If objRd("X").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "X", ErrTabStr & ",X")
                            End If

                            'Y      Y坐标（m）（REQUIRED）
                            If objRd("Y").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Y", ErrTabStr & ",Y")
                            End If

                            'High      地面高程（m）（REQUIRED）
                            If objRd("High").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "High", ErrTabStr & ",High")
                            End If

                            'Code      设施编号（REQUIRED）
                            If objRd("Code").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Code", ErrTabStr & ",Code")
                            End If

                            'Address      详细地址（REQUIRED）
                            If objRd("Address").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Address", ErrTabStr & ",Address")
                            End If

                            'DataSource      数据来源（REQUIRED）
                            If objRd("DataSource").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "DataSource", ErrTabStr & ",DataSource")
                            End If

                            'SUnit      录入单位（REQUIRED）
                            If objRd("SUnit").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SUnit", ErrTabStr & ",SUnit")
                            End If

                            'SDate      调查时间（REQUIRED）
                            If objRd("SDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "SDate", ErrTabStr & ",SDate")
                            End If

                            'UpdateTime      更新时间（REQUIRED）
                            If objRd("UpdateTime").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "UpdateTime", ErrTabStr & ",UpdateTime")
                            End If

                            'MDate      修改时间（REQUIRED）
                            If objRd("MDate").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "MDate", ErrTabStr & ",MDate")
                            End If

                            'Point_Type      类型（REQUIRED）
                            If objRd("Point_Type").ToString = "" Then
                                ' Point_Type is the only type-specific column that every POINT row
                                ' must fill.
                                ErrTabStr = IIf(ErrTabStr = "", "Point_Type", ErrTabStr & ",Point_Type")
                            End If

                            'Status      状态（REQUIRED）
                            If objRd("Status").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Status", ErrTabStr & ",Status")
                            End If

                            'Operator      运行维护单位（REQUIRED）
                            If objRd("Operator").ToString = "" Then
                                ErrTabStr = IIf(ErrTabStr = "", "Operator", ErrTabStr & ",Operator")
                            End If

                            '雨水
                            If Mid(TabName, 1, 2) = "HS" Or Mid(TabName, 1, 2) = "WS" Then
                                '污水
                                If objRd("SewageSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "SewageSystem_ID", ErrTabStr & ",SewageSystem_ID")
                                End If
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "StormSystem_ID", ErrTabStr & ",StormSystem_ID")
                                End If
                            End If

                            If IsNewPipe = True Then

                                ' WellPipes and Visibility are read for POINT only in this block.
                                ' Point tables under 存量排水管道 may lack both columns.
                                If objRd("WellPipes").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "WellPipes", ErrTabStr & ",WellPipes")
                                End If

                                If objRd("Visibility").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Visibility", ErrTabStr & ",Visibility")
                                End If

                                If objRd("Ename").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Ename", ErrTabStr & ",Ename")
                                End If

                                If objRd("Design_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Design_Dept", ErrTabStr & ",Design_Dept")
                                End If

                                If objRd("Conster_Dept").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Conster_Dept", ErrTabStr & ",Conster_Dept")
                                End If

                                If objRd("Belong").ToString = "" Then
                                    ErrTabStr = IIf(ErrTabStr = "", "Belong", ErrTabStr & ",Belong")
                                End If
                            End If

                            If ErrTabStr <> "" Then
                                JLS = JLS + 1
                                ' The key for POINT rows is Exp_No, as for the other point-like
                                ' lists.
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & ErrTabStr & vbCrLf)
                            End If
                        ' WEIR through DISCHARGER have empty Cases like RIVER. Their rows are read
                        ' and counted, but no column is tested, so each such table is summarised
                        ' with no empty fields.
                        Case "WEIR"


                        Case "GATE"


                        Case "VALVE"


                        Case "PUMPSTATION"


                        Case "RETENTION"


                        Case "WWTP"


                        Case "STP"


                        Case "RIVERNODE"


                        Case "FLOOD"


                        Case "DISCHARGER"


                    End Select
                    ' The counter is raised for every row, matched or not, so the summary count
                    ' also includes rows of tables whose Case tests nothing.
                    ExaRecordSum = ExaRecordSum + 1
                End While
                ' The reader is closed before the next table's ExecuteReader. An OleDbConnection
                ' allows only one open reader at a time.
                objRd.Close()

                Print(1, vbCrLf)

                ' The percentage is computed only in the Else branch. There JLS is at least 1, so
                ' at least one row was read and the divisor is never 0. An empty table always
                ' takes this first branch, with a count of 0. For example, 3 faulty rows out of 8
                ' give 100*3/8 = 37.5, printed as 37.50%.
                If JLS <= 0 Then
                    Print(1, "检查【" & TabName & "】表" & (ExaRecordSum - 1).ToString & "条记录，没有发现<非空字段>的内容是空的记录。" & vbCrLf)
                Else

                    Print(1, "检查【" & TabName & "】表" & (ExaRecordSum - 1).ToString & "条记录，一共发现" & JLS.ToString & "条<非空字段>的内容是空的记录，占" & Format(100 * JLS / (ExaRecordSum - 1), "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' If ExecuteReader itself failed, objRd has not been reassigned for this table
                ' when it is passed here.
                Call PrintExameError(TabName, objRd)
            End Try
            ' The blank lines are printed after both the normal summary and the Catch path, so
            ' every table's section is separated from the next.
            Print(1, vbCrLf & vbCrLf)
        Next
        ' Closing file number 1 flushes the report to disk. It happens once, after every listed
        ' table has been handled.
        FileClose(1)

        ' The connection is closed after the report file. True is returned even when some tables
        ' ended early in the Catch above, which notes it in the report; False means only that the
        ' database could not be opened.
        Conn.Close()
        ExamePipePSZDNull = True
    End Function


End Class
