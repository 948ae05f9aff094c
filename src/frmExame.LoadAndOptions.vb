' Sets up the options form for the pipe-data checks. On load it fills the threshold lists with
' fixed choices, opens the configured database file and lists its user tables, then decides
' whether ButtonExame may be used. Twelve check boxes choose which checks run: CheckAll sets them
' all at once, and each single box works out whether CheckAll should still be ticked. Every
' handler applies the same rule to ButtonExame: at least one table is listed, the file exists on
' disk, and at least one check is ticked. ComboBoxGDNL follows Check4, ComboBoxGDCC and
' ComboBoxGDCD follow Check5, and SaveExameMenuMess writes these settings to the registry.
Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form opens. The order matters: the lists and defaults are filled first,
    ''' then the three helper calls, and only then is SysPipeFileNameStrFull read. The early Exit
    ''' Sub paths skip the label texts and the ButtonExame rule at the end, so in those cases both
    ''' stay as the designer left them.
    ''' </summary>
    Private Sub frmExame_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim m_DataTable As DataTable
        Dim objRow As DataRow

        ' Makes sure the path ends in exactly one backslash, so file names can be appended
        ' directly. For example, "C:\App" becomes "C:\App\", and "D:\" stays "D:\".
        CurrentPathStr = Application.StartupPath & IIf(Application.StartupPath.EndsWith("\"), "", "\")
        Me.ToolStripStatusLabel2.Text = "等待命令..."
        ' Each list is cleared before it is filled, so its items are never added twice. The
        ' default is set through Text, which only has to match one of the listed strings.
        Me.ComboBoxGDNL.Items.Clear()
        Me.ComboBoxGDNL.Items.Add("0.2")
        Me.ComboBoxGDNL.Items.Add("0.3")
        Me.ComboBoxGDNL.Items.Add("0.4")
        Me.ComboBoxGDNL.Items.Add("0.5")
        Me.ComboBoxGDNL.Items.Add("0.6")
        Me.ComboBoxGDNL.Items.Add("0.7")
        Me.ComboBoxGDNL.Items.Add("0.8")
        Me.ComboBoxGDNL.Items.Add("0.9")
        Me.ComboBoxGDNL.Items.Add("1.0")
        ' The default of "0.3" is one of the listed items, so the box opens showing a real choice.
        Me.ComboBoxGDNL.Text = "0.3"

        Me.ComboBoxGDCC.Items.Clear()
        Me.ComboBoxGDCC.Items.Add("30")
        Me.ComboBoxGDCC.Items.Add("35")
        Me.ComboBoxGDCC.Items.Add("40")
        Me.ComboBoxGDCC.Items.Add("45")
        Me.ComboBoxGDCC.Items.Add("50")
        Me.ComboBoxGDCC.Items.Add("55")
        Me.ComboBoxGDCC.Items.Add("60")
        Me.ComboBoxGDCC.Items.Add("65")
        Me.ComboBoxGDCC.Items.Add("70")
        Me.ComboBoxGDCC.Items.Add("75")
        Me.ComboBoxGDCC.Items.Add("80")
        ' The default of "50" lies inside the listed range, which runs from 30 to 80 in steps of
        ' 5.
        Me.ComboBoxGDCC.Text = "50"

        Me.ComboBoxGDCD.Items.Clear()
        Me.ComboBoxGDCD.Items.Add("0.5")
        Me.ComboBoxGDCD.Items.Add("1.0")
        Me.ComboBoxGDCD.Items.Add("1.5")
        Me.ComboBoxGDCD.Items.Add("2.0")
        Me.ComboBoxGDCD.Items.Add("2.5")
        Me.ComboBoxGDCD.Items.Add("3.0")
        Me.ComboBoxGDCD.Items.Add("3.5")
        Me.ComboBoxGDCD.Items.Add("4.0")
        Me.ComboBoxGDCD.Items.Add("4.5")
        Me.ComboBoxGDCD.Items.Add("5.0")
        ' The default of "1.0" is the second of ten choices, which run from 0.5 to 5.0 in steps of
        ' 0.5.
        Me.ComboBoxGDCD.Text = "1.0"

        ' The data-type list has two choices and defaults to the first one.
        Me.ComboDataType.Items.Add("新建排水管道")
        Me.ComboDataType.Items.Add("存量排水管道")
        Me.ComboDataType.Text = "新建排水管道"

        ' These calls run before the file path is read below. Anything they change in
        ' SysPipeFileNameStrFull is what the text box shows.
        OpenSysPipeMess()

        '初始化数据标识
        InitPipeDataMess()

        GetExameMenuMess()

        ' The shared path is copied into TextBoxFile. Later, the ButtonExame rule tests the text
        ' box, not the shared field.
        Me.TextBoxFile.Text = SysPipeFileNameStrFull
        ' With no file configured, loading stops here and no database is opened.
        If TextBoxFile.Text = "" Then
            Exit Sub
        End If
        ' Dir returns an empty string when the file does not exist. A path that is set but points
        ' to no file therefore skips the database block, leaving both lists as they are.
        If ((SysPipeFileNameStrFull <> "") And (Dir(SysPipeFileNameStrFull) <> "")) Then

            '创建ADO连接到标准sql样本库
            Conn = New OleDb.OleDbConnection()
            ' The Jet 4.0 provider is tried first. If Open throws, the ACE 12.0 provider is tried
            ' on the same connection object, which covers systems where only one of the two is
            ' installed.
            Try
                '初始化连接对象用于修改时连接数据源
                Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & SysPipeFileNameStrFull & "';Persist Security Info=False"
                Conn.Open()
            Catch
                ' This is the second and last attempt. Nothing else is tried after ACE fails.
                Try
                    Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & SysPipeFileNameStrFull & "';Persist Security Info=False"
                    Conn.Open()
                Catch
                    ' If both providers fail, the load stops here with the lists empty and the
                    ' button disabled, and says so in the status bar.
                    Conn.Close()
                    ToolStripStatusLabel2.Text = "无法打开数据库【" & SysPipeFileNameStrFull & "】！"
                    Exit Sub
                End Try

            End Try

            ' Both lists are rebuilt from scratch. This is why table names from a previously
            ' opened file never remain.
            Me.ListBoxAll.Items.Clear()
            Me.ListBoxSelect.Items.Clear()
            ' The OLE DB "Tables" schema returns one row per object. Column 2 is TABLE_NAME and
            ' column 3 is TABLE_TYPE.
            m_DataTable = Conn.GetSchema("Tables")
            For Each objRow In m_DataTable.Rows
                ' Only rows of type "TABLE" are kept. This drops the system tables, views and
                ' other object types the schema also reports.
                If objRow(3).ToString = "TABLE" Then
                    ' Each name goes into both lists, so every user table starts out selected.
                    ' FieldNameStr is a shared field that is overwritten on each row.
                    FieldNameStr = objRow(2).ToString
                    Me.ListBoxAll.Items.Add(FieldNameStr)
                    Me.ListBoxSelect.Items.Add(FieldNameStr)
                End If
            Next
            ' The connection is closed once the names are read. Conn itself is kept, so later code
            ' can reopen it with the connection string that worked.
            Conn.Close()

        End If

        ' These captions are assigned after the helper calls above, so this fixed text is what the
        ' user sees for checks 4 and 5.
        Me.Check4.Text = "4.检查排水管段逆流/倒坡的记录"
        Me.Check5.Text = "5.检查排水管段超长、超短的记录"

        ' This is the enabling rule repeated in every handler below, so any change must be made in
        ' all copies. Example: three tables listed, the file present and only Check7 ticked gives
        ' True. Unticking Check7 makes the Or chain False, which disables the button.
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)

    End Sub

    ''' <summary>
    ''' Copies the master box's state to all twelve checks. Setting Checked in code does not raise
    ''' the checks' Click events, so the combo boxes and button state have to be synced here
    ''' instead.
    ''' </summary>
    Private Sub CheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckAll.Click
        Me.Check1.Checked = CheckAll.Checked
        Me.Check2.Checked = CheckAll.Checked
        Me.Check3.Checked = CheckAll.Checked
        Me.Check4.Checked = CheckAll.Checked
        Me.Check5.Checked = CheckAll.Checked
        Me.Check6.Checked = CheckAll.Checked
        Me.Check7.Checked = CheckAll.Checked
        Me.Check8.Checked = CheckAll.Checked
        Me.Check9.Checked = CheckAll.Checked
        Me.Check10.Checked = CheckAll.Checked
        Me.Check11.Checked = CheckAll.Checked
        Me.Check12.Checked = CheckAll.Checked
        ' The combo boxes follow checks 4 and 5 after the bulk change: all enabled when CheckAll
        ' is ticked, all disabled when it is cleared.
        Me.ComboBoxGDNL.Enabled = Me.Check4.Checked
        Me.ComboBoxGDCC.Enabled = Me.Check5.Checked
        Me.ComboBoxGDCD.Enabled = Me.Check5.Checked

        ' This is the same enabling rule as on load. Clearing CheckAll always disables the button,
        ' because no check is then ticked.
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)

    End Sub

    ''' <summary>
    ''' The handlers for Check1 to Check12 share one pattern: recompute the master box, then
    ''' recompute the button.
    ''' </summary>
    Private Sub Check1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.Click
        ' CheckAll is ticked only when all twelve checks are ticked. For example, with eleven
        ' ticked, ticking the twelfth sets it True, and unticking any one sets it False. Setting
        ' it in code does not fire CheckAll_Click, so the individual boxes are not overwritten.
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        ' This is the button rule again, evaluated after this box's new state has taken effect.
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    ''' <summary>
    ''' Check4 also controls ComboBoxGDNL, the list whose default is 0.3.
    ''' </summary>
    Private Sub Check4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
        ' The list is usable only while Check4 is ticked, matching the sync done in
        ' CheckAll_Click.
        Me.ComboBoxGDNL.Enabled = Me.Check4.Checked
    End Sub

    ''' <summary>
    ''' Check5 controls two lists together: ComboBoxGDCC (30 to 80) and ComboBoxGDCD (0.5 to 5.0).
    ''' </summary>
    Private Sub Check5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check5.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
        ' Both lists share Check5's state, so they are always enabled or disabled together.
        Me.ComboBoxGDCC.Enabled = Me.Check5.Checked
        Me.ComboBoxGDCD.Enabled = Me.Check5.Checked
    End Sub

    Private Sub Check6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check6.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check7.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check8.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check9.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check10.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check11.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    Private Sub Check12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check12.Click
        Me.CheckAll.Checked = IIf(Me.Check1.Checked And Me.Check2.Checked And Me.Check3.Checked And Me.Check4.Checked And Me.Check5.Checked And Me.Check6.Checked And Me.Check7.Checked And Me.Check8.Checked And Me.Check9.Checked And Me.Check10.Checked And Me.Check11.Checked And Me.Check12.Checked, True, False)
        Me.ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And (Dir(TextBoxFile.Text) <> "") And (Me.Check1.Checked Or Me.Check2.Checked Or Me.Check3.Checked Or Me.Check4.Checked Or Me.Check5.Checked Or Me.Check6.Checked Or Me.Check7.Checked Or Me.Check8.Checked Or Me.Check9.Checked Or Me.Check10.Checked Or Me.Check11.Checked Or Me.Check12.Checked), True, False)
    End Sub

    ''' <summary>
    ''' Writes every option to one fixed key under HKEY_CURRENT_USER through AddNewRegedit. Each
    ''' value name matches its control's name, so any code that reads them back must use the same
    ''' names. Returns True only if every write finishes without an exception.
    ''' </summary>
    Public Function SaveExameMenuMess() As Boolean
        Try
            ' The master box is saved as well, even though it can be derived from the twelve
            ' checks.
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckAll", CheckAll.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check1", Check1.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check2", Check2.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check3", Check3.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check4", Check4.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check5", Check5.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check6", Check6.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check7", Check7.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check8", Check8.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check9", Check9.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check10", Check10.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check11", Check11.Checked)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check12", Check12.Checked)

            ' The captions of checks 4 and 5 are stored as text, alongside the Boolean Checked
            ' values.
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckText4", Check4.Text)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckText5", Check5.Text)
            ' The Enabled flags are saved separately from the chosen values that follow.
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDNL", ComboBoxGDNL.Enabled)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCC", ComboBoxGDCC.Enabled)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCD", ComboBoxGDCD.Enabled)
            ' The selected threshold strings are saved with a TXT suffix, which keeps them apart
            ' from the Enabled flags saved under the plain control names.
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDNLTXT", ComboBoxGDNL.Text)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCCTXT", ComboBoxGDCC.Text)
            AddNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCDTXT", ComboBoxGDCD.Text)
            ' This point is reached only when all 21 writes have succeeded.
            SaveExameMenuMess = True
        Catch
            ' The first failing write ends the sequence. Values written before it stay in the
            ' registry, and the ones after it are not written.
            SaveExameMenuMess = False
        End Try

    End Function
End Class
