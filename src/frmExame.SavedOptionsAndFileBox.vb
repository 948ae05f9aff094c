' Restores saved check-box and combo-box options from a fixed per-user registry key, and lets the
' user pick an Access database whose user tables then fill two list boxes. GetExameMenuMess turns
' each stored string into a Checked or Enabled state and restores captions and combo values.
' Double-clicking the file box runs a file dialog, and a changed path raises TextChanged, which
' opens the file through OLE DB and lists its tables. Both handlers enable ButtonExame by one
' rule: at least one selected table, a file that exists, and at least one of the twelve boxes
' checked.
Imports System.Data.OleDb

Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    Function GetExameMenuMess() As Boolean
        Try
            Dim MessTxt As String

            ' An empty result or the exact text "False" leaves the box unchecked, and any other
            ' text, such as "True", checks it; every option below is read with the same rule.
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckAll")
            CheckAll.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check1")
            Check1.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check2")
            Check2.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check3")
            Check3.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check4")
            Check4.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check5")
            Check5.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check6")
            Check6.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check7")
            Check7.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check8")
            Check8.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check9")
            Check9.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check10")
            Check10.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check11")
            Check11.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "Check12")
            Check12.Checked = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            ' These two captions are copied as stored with no default, so an empty value gives
            ' Check4 or Check5 a blank caption.
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckText4")
            Check4.Text = MessTxt
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "CheckText5")
            Check5.Text = MessTxt

            ' These three values set whether each combo box can be edited, not its content, using
            ' the same empty-or-"False" rule as the check boxes.
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDNL")
            ComboBoxGDNL.Enabled = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCC")
            ComboBoxGDCC.Enabled = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCD")
            ComboBoxGDCD.Enabled = IIf(MessTxt = "" Or MessTxt = "False", False, True)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDNLTXT")
            ' Each combo value falls back to a default when nothing is stored: 0.3, 50 and 1.0
            ' respectively.
            ComboBoxGDNL.Text = IIf(MessTxt = "", "0.3", MessTxt)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCCTXT")
            ComboBoxGDCC.Text = IIf(MessTxt = "", "50", MessTxt)
            MessTxt = ReadNewRegedit("HKEY_CURRENT_USER", "Software\Classes\Tencent\DefaultIcon\PipePS\PipeExameMess", "ComboBoxGDCDTXT")
            ComboBoxGDCD.Text = IIf(MessTxt = "", "1.0", MessTxt)

            ' True means every value was read and applied without an exception.
            Return True
        Catch ex As Exception
            ' Any exception returns False, and controls already set before the failure keep their
            ' new values.
            Return False
        End Try
    End Function

    Private Sub TextBoxFile_DoubleClick(sender As Object, e As EventArgs) Handles TextBoxFile.DoubleClick
        ' Cancelling the dialog keeps the path that was chosen before.
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' A different path raises TextChanged, which reloads the tables. Picking the same file
        ' again leaves Text unchanged and raises no event.
        TextBoxFile.Text = OpenFileDialog1.FileName

        ' And and Or here do not short-circuit, so Dir always runs, and Dir returns "" for a
        ' missing file. Example: three tables, an existing file and only Check7 ticked gives True,
        ' while the same case with no boxes ticked gives False.
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub

    Private Sub TextBoxFile_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFile.TextChanged
        Dim FileName As String
        FileName = TextBoxFile.Text

        ' A fresh connection object replaces the shared Conn on every change of the text,
        ' including each keystroke if the path is typed.
        Conn = New OleDbConnection
        Try
            ' Jet 4.0 is tried first and ACE 12.0 only if it fails, so .mdb files open through Jet
            ' and .accdb files reach ACE. If both fail, the sub exits with the old table lists and
            ' checking disabled.
            Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & FileName & "';Persist Security Info=False"
            Conn.Open()
        Catch ex As Exception
            Try
                Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & FileName & "';Persist Security Info=False"
                Conn.Open()
            Catch ex1 As Exception
                ' Disabling the button stops a check from running against a file that could not be
                ' opened.
                Conn.Close()
                ButtonExame.Enabled = False
                Exit Sub
            End Try
        End Try

        ' The lists are cleared only after a provider has opened the file, so a bad path leaves
        ' the earlier table lists in place.
        ListBoxAll.Items.Clear()
        ListBoxSelect.Items.Clear()

        Dim Dt As DataTable
        ' In the OLE DB Tables schema, column 2 holds the table name and column 3 the table type.
        ' Keeping only "TABLE" leaves out views and system tables, which have other type strings.
        Dt = Conn.GetSchema("Tables")
        Dim dr As DataRow
        For Each dr In Dt.Rows
            If dr(3).ToString = "TABLE" Then
                ' FieldNameStr is a shared field, and after the loop it holds the last table name
                ' listed.
                FieldNameStr = dr(2).ToString
                ListBoxAll.Items.Add(FieldNameStr)
                ' Both lists receive the same names, so every user table starts out selected.
                ListBoxSelect.Items.Add(FieldNameStr)
            End If
        Next

        ' The connection is needed only to read the schema, so it is closed before the button
        ' state is worked out.
        Conn.Close()

        ' This is the same enabling rule as after the file dialog. Here it uses the freshly loaded
        ' list, so a database with no user tables disables the button.
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)

    End Sub

End Class
