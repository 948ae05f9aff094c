' Scans each table picked in ListBoxSelect of an Access database for records whose required fields
' are empty, and writes the findings to a text report. The database path passed in is opened
' through the Jet provider, or the ACE provider if Jet fails, and a dated results folder is
' created next to it. Each table is read row by row with a data reader. The part of the table name
' after its three-character prefix chooses which field list applies, and ComboDataType decides
' whether a further group of fields is also required. The connection, command, reader, record key,
' time stamp and report path live in form-level fields. DateStr must already be set, and report
' file number 1 must be free, because the run relies on both.
Imports System.Data.OleDb
Imports System.Math

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

#Region "组合函数"

    ''' <summary>
    ''' Returns False only when neither provider can open the database, and in that case no folder
    ''' or report is created. Otherwise it writes one report section per selected table and returns
    ''' True. Nothing is written back to the database. The reader is opened only to run a plain
    ''' Select on each table.
    ''' </summary>
    Public Function ExamePipePSZDNull(ByVal NewFileStr As String) As Boolean '检查排水空间实体为空的记录
        Dim IsNewPipe As Boolean
        Dim FileStr As String = ""
        Dim FilePath As String = ""
        ' RsCount runs one ahead of the number of rows read. It starts at 1 for each table, so
        ' RsCount - 1 is the row count once the loop ends.
        Dim RsCount As Long = 0

        ' IsNewPipe is False only when the combo text is exactly "存量排水管道". Any other text, including
        ' an empty one, adds the extra field groups guarded by IsNewPipe in every branch below.
        IsNewPipe = IIf(ComboDataType.Text = "存量排水管道", False, True)

        ' FileStr names the per-database folder and FilePath is the base the results folder hangs
        ' from. Both come from helpers that work on the same path string given to the connection.
        FileStr = ReturnFileName(NewFileStr)
        FilePath = ReturnFilePathStr(NewFileStr)
        ' Full-width colons separate the time parts because this stamp goes into the report file
        ' name, and a plain colon is not allowed in Windows file names. The parts are not
        ' zero-padded: 9:05:07 gives "9：5：7".
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString


        ' Conn is a form-level field. A new connection object replaces it on every call, so no
        ' earlier connection is reused.
        Conn = New OleDbConnection
        Try
            ' The Jet 4.0 provider is tried first. The path sits inside single quotes, so a path
            ' containing spaces still forms a valid connection string.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
            Conn.Open()
        Catch
            Try
                ' ACE 12.0 is the fallback. It is used whenever the Jet open throws for any
                ' reason, for example when Jet is not available to the process or the file format
                ' needs ACE.
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" + NewFileStr + "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' Closing here leaves Conn in a closed state. The early return happens before
                ' MkDir and FileOpen, so a failed open leaves no empty report behind.
                Conn.Close()
                Return False
            End Try
        End Try


        ' Three nested folders are built: the results folder, one per database file name, and one
        ' per date. MkDir throws when a folder already exists, so each Catch retries from the next
        ' level down. A first run creates all three folders. A second database in the same place
        ' skips the first level. A repeat on the same day reaches the innermost try, and its
        ' failure is ignored.
        Try
            MkDir(FilePath & "检查结果\")
            MkDir(FilePath & "检查结果\" & FileStr & "\")
            MkDir(FilePath & "检查结果\" & FileStr & "\" & DateStr & "\")
        Catch
            Try
                MkDir(FilePath & "检查结果\" & FileStr & "\")
                MkDir(FilePath & "检查结果\" & FileStr & "\" & DateStr & "\")
            Catch
                Try
                    MkDir(FilePath & "检查结果\" & FileStr & "\" & DateStr & "\")
                Catch

                End Try
            End Try
        End Try

        ' The report goes in the date folder. The seconds in ExameTimeStr make each run's name
        ' differ, unless two runs on the same database start within the same second. In that case
        ' the second run's Output mode overwrites the first report.
        WrongFileNameStr = FilePath & "检查结果\" & FileStr & "\" & DateStr & "\" & "【2.检查排水字段为空的记录-" & ExameTimeStr & "】.TXT"
        ' File number 1 is fixed, and every Print below writes to it. FileOpen throws if number 1
        ' is already open elsewhere, so nothing else may hold that number during this call.
        FileOpen(1, WrongFileNameStr, OpenMode.Output, OpenAccess.Write)
        ' Print writes no line ending of its own. Each string therefore carries its own vbCrLf,
        ' and dropping one would run two report lines together.
        Print(1, "检查时间：" & Now.ToString & vbCrLf)
        Print(1, "排水字段为空的记录明细如下：" & vbCrLf)
        Print(1, "======================================================================" & vbCrLf & vbCrLf)

        Dim I As Integer
        ' JLS is the per-table count of records with at least one empty required field. It also
        ' numbers each report line for that table.
        Dim JLS As Long = 0
        Dim Table_Str As String = ""
        Dim FileBh As String = ""
        ' TmpStr gathers the names of the empty fields for the current record as a comma-separated
        ' list.
        Dim TmpStr As String = ""
        ' Tables are checked in list order, and their report sections appear in that order. An
        ' empty selection produces a report with only the header.
        For I = 0 To ListBoxSelect.Items.Count - 1
            ' JLS counts faulty records per table. It is reset here so the per-table count and
            ' percentage cover one table only.
            JLS = 0
            ' UCase makes the Select Case below and the HS/WS prefix tests independent of the
            ' letter case in the list. For example, "ws_manhole" is handled exactly like
            ' "WS_MANHOLE".
            Table_Str = UCase(ListBoxSelect.Items(I))
            ' FileBh picks which field list is checked. It takes the table name from its fourth
            ' character on, so "HS_PIPE" gives "PIPE".
            FileBh = Mid(Table_Str, 4)

            ' DoEvents lets the status label repaint and keeps the form responsive between tables.
            ' It also lets other queued UI events run in the middle of the check.
            Application.DoEvents()
            ToolStripStatusLabel2.Text = "正在检查字段不能为空的记录，请稍候...【" & Table_Str & "】"

            Try
                ' The table name is bracketed so names with spaces or reserved words still form a
                ' valid query. Select * means every column named in the matching branch must
                ' exist. A missing column throws at that record, jumps to the Catch, and that
                ' table gets a note of the error instead of its summary line.
                objCmd = New OleDbCommand("Select * From [" & Table_Str & "]", Conn)
                ' objRd is a form-level reader over every row and column of the table. It is read
                ' forward once, and the check never changes the data.
                objRd = objCmd.ExecuteReader()
                ' RsCount is set at the start of the row loop, so the label shows the number of
                ' the row being examined. For example, a table of 3 rows leaves RsCount at 4, and
                ' the summary reports 3.
                RsCount = 1

                ' The dashed line and table heading are printed before any row is read. They
                ' therefore stay in the report even when this table later fails and goes to the
                ' Catch.
                Print(1, "----------------------------------------------------------------------" & vbCrLf)
                Print(1, "【" & Table_Str & "】字段为空的记录如下：" & vbCrLf)


                ' Every row is visited, including rows of tables whose FileBh has no field list.
                ' This keeps the row count in the summary complete.
                Do While objRd.Read() = True
                    Application.DoEvents()
                    ' The label shows the table name and the current row number. It is refreshed
                    ' on every row, so very large tables spend part of their time on UI updates.
                    ToolStripStatusLabel2.Text = "正在检查字段不能为空的记录，请稍候...【" & Table_Str & "<" & RsCount.ToString & ">】"

                    ' Clearing TmpStr per row keeps one record's empty fields from appearing in
                    ' the next record's line.
                    TmpStr = ""

                    ' Only PIPE, CONDUIT, MANHOLE, COMB, OUTFALL and POINT have field lists.
                    ' Eleven other names jump straight to gotodian1, and any unlisted name falls
                    ' through End Select, so the rows of all these tables are only counted. JLS
                    ' then stays 0, and such tables get the "no empty records" summary.
                    Select Case FileBh
                        Case Is = "PIPE"
                            ' BDH is a form-level field that holds the record's key for the report
                            ' line. Reading Lno first means a table without that column fails at
                            ' its first row, before any field is tested.
                            BDH = objRd("Lno")
                            ' ToString on a DBNull value gives an empty string, so both NULL and
                            ' zero-length text count as empty. A zero or a single space does not.
                            ' The IIf adds a comma only after the first name, so an empty Prj_No
                            ' and S_Deep give "Prj_No,S_Deep". Names appear in the order the
                            ' checks run.
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            If objRd("Grade").ToString = "" Then TmpStr = IIf(TmpStr = "", "Grade", TmpStr & ",Grade")
                            If objRd("S_Point").ToString = "" Then TmpStr = IIf(TmpStr = "", "S_Point", TmpStr & ",S_Point")
                            If objRd("S_Deep").ToString = "" Then TmpStr = IIf(TmpStr = "", "S_Deep", TmpStr & ",S_Deep")
                            If objRd("In_Elev").ToString = "" Then TmpStr = IIf(TmpStr = "", "In_Elev", TmpStr & ",In_Elev")
                            If objRd("E_Point").ToString = "" Then TmpStr = IIf(TmpStr = "", "E_Point", TmpStr & ",E_Point")
                            If objRd("E_Deep").ToString = "" Then TmpStr = IIf(TmpStr = "", "E_Deep", TmpStr & ",E_Deep")
                            If objRd("Out_Elev").ToString = "" Then TmpStr = IIf(TmpStr = "", "Out_Elev", TmpStr & ",Out_Elev")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Pressure_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Pressure_Type", TmpStr & ",Pressure_Type")
                            If objRd("Invert_Silphon").ToString = "" Then TmpStr = IIf(TmpStr = "", "Invert_Silphon", TmpStr & ",Invert_Silphon")
                            If objRd("Material").ToString = "" Then TmpStr = IIf(TmpStr = "", "Material", TmpStr & ",Material")
                            If objRd("ShapeType").ToString = "" Then TmpStr = IIf(TmpStr = "", "ShapeType", TmpStr & ",ShapeType")
                            If objRd("PSize").ToString = "" Then TmpStr = IIf(TmpStr = "", "PSize", TmpStr & ",PSize")
                            If objRd("PipeLength").ToString = "" Then TmpStr = IIf(TmpStr = "", "PipeLength", TmpStr & ",PipeLength")
                            If objRd("FlowDir").ToString = "" Then TmpStr = IIf(TmpStr = "", "FlowDir", TmpStr & ",FlowDir")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Plan").ToString = "" Then TmpStr = IIf(TmpStr = "", "Plan", TmpStr & ",Plan")
                            If objRd("Pipe_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Pipe_Type", TmpStr & ",Pipe_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Only tables prefixed HS or WS are checked for SewageSystem_ID. Every
                            ' other table is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' These fields are required only when IsNewPipe is True, that is, for
                            ' any data type other than "存量排水管道".
                            If IsNewPipe = True Then
                                If objRd("ServiceLife").ToString = "" Then TmpStr = IIf(TmpStr = "", "ServiceLife", TmpStr & ",ServiceLife")
                                If objRd("EmBed").ToString = "" Then TmpStr = IIf(TmpStr = "", "EmBed", TmpStr & ",EmBed")
                                If objRd("Interface").ToString = "" Then TmpStr = IIf(TmpStr = "", "Interface", TmpStr & ",Interface")

                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If


                            ' A record counts once in JLS however many of its fields are empty.
                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                ' Format(JLS, "") writes JLS as a plain number. A record's report line
                                ' looks like "3,管段编号<L12>记录为空的字段包括：Grade,Code".
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        Case Is = "CONDUIT"
                            ' Conduits are identified by Lno like pipes. Their list adds the
                            ' Conduit_Style and Shape_Data fields and drops PSize, Pressure_Type
                            ' and Invert_Silphon. EmBed is required here whatever IsNewPipe is.
                            BDH = objRd("Lno")
                            ' Columns are looked up by these exact names, as in every branch. A
                            ' name that does not match a column in the table throws, and the whole
                            ' table goes to the Catch.
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            If objRd("Grade").ToString = "" Then TmpStr = IIf(TmpStr = "", "Grade", TmpStr & ",Grade")
                            If objRd("S_Point").ToString = "" Then TmpStr = IIf(TmpStr = "", "S_Point", TmpStr & ",S_Point")
                            If objRd("S_Deep").ToString = "" Then TmpStr = IIf(TmpStr = "", "S_Deep", TmpStr & ",S_Deep")
                            If objRd("In_Elev").ToString = "" Then TmpStr = IIf(TmpStr = "", "In_Elev", TmpStr & ",In_Elev")
                            If objRd("E_Point").ToString = "" Then TmpStr = IIf(TmpStr = "", "E_Point", TmpStr & ",E_Point")
                            If objRd("E_Deep").ToString = "" Then TmpStr = IIf(TmpStr = "", "E_Deep", TmpStr & ",E_Deep")
                            If objRd("Out_Elev").ToString = "" Then TmpStr = IIf(TmpStr = "", "Out_Elev", TmpStr & ",Out_Elev")
                            If objRd("Conduit_Style1").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conduit_Style1", TmpStr & ",Conduit_Style1")
                            If objRd("Conduit_Style2").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conduit_Style2", TmpStr & ",Conduit_Style2")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Material").ToString = "" Then TmpStr = IIf(TmpStr = "", "Material", TmpStr & ",Material")
                            If objRd("ShapeType").ToString = "" Then TmpStr = IIf(TmpStr = "", "ShapeType", TmpStr & ",ShapeType")
                            If objRd("Shape_Data1").ToString = "" Then TmpStr = IIf(TmpStr = "", "Shape_Data1", TmpStr & ",Shape_Data1")
                            If objRd("Shape_Data2").ToString = "" Then TmpStr = IIf(TmpStr = "", "Shape_Data2", TmpStr & ",Shape_Data2")
                            If objRd("PipeLength").ToString = "" Then TmpStr = IIf(TmpStr = "", "PipeLength", TmpStr & ",PipeLength")
                            If objRd("FlowDir").ToString = "" Then TmpStr = IIf(TmpStr = "", "FlowDir", TmpStr & ",FlowDir")
                            If objRd("EmBed").ToString = "" Then TmpStr = IIf(TmpStr = "", "EmBed", TmpStr & ",EmBed")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Plan").ToString = "" Then TmpStr = IIf(TmpStr = "", "Plan", TmpStr & ",Plan")
                            If objRd("Conduit_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conduit_Type", TmpStr & ",Conduit_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Any table not prefixed HS or WS is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' For new data, conduits require the same extra fields as pipes, less
                            ' EmBed. EmBed is already required above for every conduit.
                            If IsNewPipe = True Then
                                If objRd("ServiceLife").ToString = "" Then TmpStr = IIf(TmpStr = "", "ServiceLife", TmpStr & ",ServiceLife")
                                If objRd("Interface").ToString = "" Then TmpStr = IIf(TmpStr = "", "Interface", TmpStr & ",Interface")

                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If

                            ' The count and line format match the pipe branch, so a conduit's line
                            ' also carries its Lno inside the angle brackets.
                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        ' River rows are counted but not checked, so a river table always ends
                        ' with the no-empty-records summary, unless reading it throws.
                        Case Is = "RIVER"
                            GoTo gotodian1
                        Case Is = "MANHOLE"
                            ' Point-like tables use Exp_No as the record key, yet the report line
                            ' keeps the same label text as pipes. Exp_No is also tested below. A
                            ' record with an empty Exp_No prints "<>" and lists Exp_No among its
                            ' empty fields.
                            BDH = objRd("Exp_No")
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            ' MapCode, X, Y and High are required for every manhole. A record
                            ' missing its coordinates is reported like any other empty field.
                            If objRd("MapCode").ToString = "" Then TmpStr = IIf(TmpStr = "", "MapCode", TmpStr & ",MapCode")
                            If objRd("Exp_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Exp_No", TmpStr & ",Exp_No")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("X").ToString = "" Then TmpStr = IIf(TmpStr = "", "X", TmpStr & ",X")
                            If objRd("Y").ToString = "" Then TmpStr = IIf(TmpStr = "", "Y", TmpStr & ",Y")
                            If objRd("High").ToString = "" Then TmpStr = IIf(TmpStr = "", "High", TmpStr & ",High")
                            If objRd("WellDeep").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellDeep", TmpStr & ",WellDeep")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Model").ToString = "" Then TmpStr = IIf(TmpStr = "", "Model", TmpStr & ",Model")
                            If objRd("WellShape").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellShape", TmpStr & ",WellShape")
                            If objRd("WellSize").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellSize", TmpStr & ",WellSize")
                            If objRd("WellMaterial").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellMaterial", TmpStr & ",WellMaterial")
                            If objRd("WellPipes").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellPipes", TmpStr & ",WellPipes")
                            If objRd("WaterDeep").ToString = "" Then TmpStr = IIf(TmpStr = "", "WaterDeep", TmpStr & ",WaterDeep")
                            If objRd("MudDeep").ToString = "" Then TmpStr = IIf(TmpStr = "", "MudDeep", TmpStr & ",MudDeep")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("Visibility").ToString = "" Then TmpStr = IIf(TmpStr = "", "Visibility", TmpStr & ",Visibility")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Manhole_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Manhole_Type", TmpStr & ",Manhole_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Any table not prefixed HS or WS is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' For manholes, the new-data group is PointPosition plus the four
                            ' project-party fields Ename, Design_Dept, Conster_Dept and Belong.
                            ' WellPipes and Visibility are already required above in every case.
                            If IsNewPipe = True Then
                                If objRd("PointPosition").ToString = "" Then TmpStr = IIf(TmpStr = "", "PointPosition", TmpStr & ",PointPosition")
                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If

                            ' One line per faulty manhole is printed, numbered by JLS in the order
                            ' the reader returns rows.
                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        ' COMB records share the Exp_No key and coordinate fields with manholes.
                        ' They add Inlet_Type, and the depth and water fields are not checked.
                        Case Is = "COMB"
                            BDH = objRd("Exp_No")
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            If objRd("MapCode").ToString = "" Then TmpStr = IIf(TmpStr = "", "MapCode", TmpStr & ",MapCode")
                            If objRd("Exp_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Exp_No", TmpStr & ",Exp_No")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("X").ToString = "" Then TmpStr = IIf(TmpStr = "", "X", TmpStr & ",X")
                            If objRd("Y").ToString = "" Then TmpStr = IIf(TmpStr = "", "Y", TmpStr & ",Y")
                            If objRd("High").ToString = "" Then TmpStr = IIf(TmpStr = "", "High", TmpStr & ",High")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Inlet_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Inlet_Type", TmpStr & ",Inlet_Type")
                            If objRd("WellShape").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellShape", TmpStr & ",WellShape")
                            If objRd("WellMaterial").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellMaterial", TmpStr & ",WellMaterial")
                            If objRd("WellSize").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellSize", TmpStr & ",WellSize")
                            If objRd("Model").ToString = "" Then TmpStr = IIf(TmpStr = "", "Model", TmpStr & ",Model")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("Visibility").ToString = "" Then TmpStr = IIf(TmpStr = "", "Visibility", TmpStr & ",Visibility")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Comb_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Comb_Type", TmpStr & ",Comb_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Any table not prefixed HS or WS is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' Unlike manholes, COMB requires WellPipes only for new data, and
                            ' PointPosition joins it in this group.
                            If IsNewPipe = True Then
                                If objRd("WellPipes").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellPipes", TmpStr & ",WellPipes")
                                If objRd("PointPosition").ToString = "" Then TmpStr = IIf(TmpStr = "", "PointPosition", TmpStr & ",PointPosition")
                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If
                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        ' OUTFALL adds the bottom elevation, outfall shape and type, the flap
                        ' fields and ReceiveWater. These columns must exist under exactly these
                        ' names, or the table falls into the Catch.
                        Case Is = "OUTFALL"
                            BDH = objRd("Exp_No")
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            If objRd("MapCode").ToString = "" Then TmpStr = IIf(TmpStr = "", "MapCode", TmpStr & ",MapCode")
                            If objRd("Exp_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Exp_No", TmpStr & ",Exp_No")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("X").ToString = "" Then TmpStr = IIf(TmpStr = "", "X", TmpStr & ",X")
                            If objRd("Y").ToString = "" Then TmpStr = IIf(TmpStr = "", "Y", TmpStr & ",Y")
                            If objRd("High").ToString = "" Then TmpStr = IIf(TmpStr = "", "High", TmpStr & ",High")
                            If objRd("Bottom_Elev").ToString = "" Then TmpStr = IIf(TmpStr = "", "Bottom_Elev", TmpStr & ",Bottom_Elev")
                            If objRd("OutfallShape").ToString = "" Then TmpStr = IIf(TmpStr = "", "OutfallShape", TmpStr & ",OutfallShape")
                            If objRd("OutfallType").ToString = "" Then TmpStr = IIf(TmpStr = "", "OutfallType", TmpStr & ",OutfallType")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Flap").ToString = "" Then TmpStr = IIf(TmpStr = "", "Flap", TmpStr & ",Flap")
                            If objRd("Flap_Diameter").ToString = "" Then TmpStr = IIf(TmpStr = "", "Flap_Diameter", TmpStr & ",Flap_Diameter")
                            If objRd("Flap_TopEle").ToString = "" Then TmpStr = IIf(TmpStr = "", "Flap_TopEle", TmpStr & ",Flap_TopEle")
                            If objRd("Flap_BotEle").ToString = "" Then TmpStr = IIf(TmpStr = "", "Flap_BotEle", TmpStr & ",Flap_BotEle")
                            If objRd("Flap_Materail").ToString = "" Then TmpStr = IIf(TmpStr = "", "Flap_Materail", TmpStr & ",Flap_Materail")
                            If objRd("ReceiveWater").ToString = "" Then TmpStr = IIf(TmpStr = "", "ReceiveWater", TmpStr & ",ReceiveWater")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Outfall_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Outfall_Type", TmpStr & ",Outfall_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Any table not prefixed HS or WS is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' Here Visibility is required only for new data, while MANHOLE and
                            ' COMB check it in every case.
                            If IsNewPipe = True Then
                                If objRd("PointPosition").ToString = "" Then TmpStr = IIf(TmpStr = "", "PointPosition", TmpStr & ",PointPosition")
                                If objRd("Visibility").ToString = "" Then TmpStr = IIf(TmpStr = "", "Visibility", TmpStr & ",Visibility")
                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If

                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        ' POINT has the shortest list: key, coordinates, code and record fields
                        ' only, with no well, flap or pipe dimensions.
                        Case Is = "POINT"
                            BDH = objRd("Exp_No")
                            If objRd("Prj_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_No", TmpStr & ",Prj_No")
                            If objRd("Prj_Name").ToString = "" Then TmpStr = IIf(TmpStr = "", "Prj_Name", TmpStr & ",Prj_Name")
                            If objRd("MapCode").ToString = "" Then TmpStr = IIf(TmpStr = "", "MapCode", TmpStr & ",MapCode")
                            If objRd("Exp_No").ToString = "" Then TmpStr = IIf(TmpStr = "", "Exp_No", TmpStr & ",Exp_No")
                            If objRd("Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Type", TmpStr & ",Type")
                            If objRd("X").ToString = "" Then TmpStr = IIf(TmpStr = "", "X", TmpStr & ",X")
                            If objRd("Y").ToString = "" Then TmpStr = IIf(TmpStr = "", "Y", TmpStr & ",Y")
                            If objRd("High").ToString = "" Then TmpStr = IIf(TmpStr = "", "High", TmpStr & ",High")
                            If objRd("Code").ToString = "" Then TmpStr = IIf(TmpStr = "", "Code", TmpStr & ",Code")
                            If objRd("Address").ToString = "" Then TmpStr = IIf(TmpStr = "", "Address", TmpStr & ",Address")
                            If objRd("DataSource").ToString = "" Then TmpStr = IIf(TmpStr = "", "DataSource", TmpStr & ",DataSource")
                            If objRd("SUnit").ToString = "" Then TmpStr = IIf(TmpStr = "", "SUnit", TmpStr & ",SUnit")
                            If objRd("SDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "SDate", TmpStr & ",SDate")
                            If objRd("UpdateTime").ToString = "" Then TmpStr = IIf(TmpStr = "", "UpdateTime", TmpStr & ",UpdateTime")
                            If objRd("MDate").ToString = "" Then TmpStr = IIf(TmpStr = "", "MDate", TmpStr & ",MDate")
                            If objRd("Point_Type").ToString = "" Then TmpStr = IIf(TmpStr = "", "Point_Type", TmpStr & ",Point_Type")
                            If objRd("Status").ToString = "" Then TmpStr = IIf(TmpStr = "", "Status", TmpStr & ",Status")
                            If objRd("Operator").ToString = "" Then TmpStr = IIf(TmpStr = "", "Operator", TmpStr & ",Operator")
                            ' Any table not prefixed HS or WS is checked for StormSystem_ID.
                            If Mid(Table_Str, 1, 2) = "HS" Or Mid(Table_Str, 1, 2) = "WS" Then
                                If objRd("SewageSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "SewageSystem_ID", TmpStr & ",SewageSystem_ID")
                            Else
                                If objRd("StormSystem_ID").ToString = "" Then TmpStr = IIf(TmpStr = "", "StormSystem_ID", TmpStr & ",StormSystem_ID")
                            End If
                            ' For points, WellPipes and Visibility become required only in the
                            ' new-data group, along with the four project-party fields.
                            If IsNewPipe = True Then
                                If objRd("WellPipes").ToString = "" Then TmpStr = IIf(TmpStr = "", "WellPipes", TmpStr & ",WellPipes")
                                If objRd("Visibility").ToString = "" Then TmpStr = IIf(TmpStr = "", "Visibility", TmpStr & ",Visibility")
                                If objRd("Ename").ToString = "" Then TmpStr = IIf(TmpStr = "", "Ename", TmpStr & ",Ename")
                                If objRd("Design_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Design_Dept", TmpStr & ",Design_Dept")
                                If objRd("Conster_Dept").ToString = "" Then TmpStr = IIf(TmpStr = "", "Conster_Dept", TmpStr & ",Conster_Dept")
                                If objRd("Belong").ToString = "" Then TmpStr = IIf(TmpStr = "", "Belong", TmpStr & ",Belong")
                            End If

                            ' The line format matches the other point-like branches, with Exp_No
                            ' in the angle brackets.
                            If TmpStr <> "" Then
                                JLS = JLS + 1
                                Print(1, Format(JLS, "") & ",管段编号<" & BDH & ">记录为空的字段包括：" & TmpStr & vbCrLf)

                            End If
                        ' These ten names, with RIVER above, skip the field checks and go straight
                        ' to counting the row.
                        Case Is = "WEIR"
                            GoTo gotodian1
                        Case Is = "GATE"
                            GoTo gotodian1
                        Case Is = "VALVE"
                            GoTo gotodian1
                        Case Is = "PUMPSTATION"
                            GoTo gotodian1
                        Case Is = "RETENTION"
                            GoTo gotodian1
                        Case Is = "WWTP"
                            GoTo gotodian1
                        Case Is = "STP"
                            GoTo gotodian1
                        Case Is = "RIVERNODE"
                            GoTo gotodian1
                        Case Is = "FLOOD"
                            GoTo gotodian1
                        Case Is = "DISCHARGER"
                            GoTo gotodian1
                    End Select

' Every branch, whether checked, skipped or unlisted, reaches this counter. That makes RsCount - 1
' the full row count used in the summary.
gotodian1:
                    RsCount = RsCount + 1

                Loop

                ' The reader is closed once all rows are read, before the summary and before the
                ' next table's command runs on the same connection.
                objRd.Close()

                ' This blank line closes the list of faulty records, and the one-line summary for
                ' the table follows it.
                Print(1, vbCrLf)
                ' An empty table leaves RsCount - 1 at 0 and JLS at 0, so it takes this branch and
                ' never reaches the division. When JLS > 0, at least one record was read, so the
                ' divisor is at least 1.
                If JLS <= 0 Then
                    ' The summary states how many rows were read, even when the table was skipped
                    ' by the Select Case rather than checked.
                    Print(1, "检查【" & Table_Str & "】表" & (RsCount - 1).ToString & "条记录，没有发现<非空字段>的内容是空的记录。" & vbCrLf)
                Else
                    ' The percentage is 100 * JLS over the records read, formatted with two decimals
                    ' and at least one integer digit. Example: 12 faulty records out of 480 give
                    ' "2.50", and 1 out of 240 gives "0.42".
                    Print(1, "检查【" & Table_Str & "】表" & (RsCount - 1).ToString & "条记录，一共发现" & JLS.ToString & "条<非空字段>的内容是空的记录，占" & Format((100 * JLS) / (RsCount - 1), "#0.00") & "%。" & vbCrLf)
                End If
            Catch
                ' Any exception for this table lands here: a failed query, a missing column or a
                ' read error. Table_Str and the reader are handed on. Lines already printed for
                ' the table stay in the report, and the loop carries on with the next table.
                Call PrintExameError(Table_Str, objRd)
            End Try

            ' Two blank lines separate table sections. They are written after both the success and
            ' the error path.
            Print(1, vbCrLf & vbCrLf)

        Next


        ' Closing number 1 flushes the report and frees the number for the next run. The
        ' connection is closed only after every table is done.
        FileClose(1)
        Conn.Close()

        ' True means the database opened and the report was written. It does not mean every table
        ' was read; per-table errors are noted in the report.
        Return True

    End Function

#End Region

End Class '检查字段的内容，看是否符合要求
