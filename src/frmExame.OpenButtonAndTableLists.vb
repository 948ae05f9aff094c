Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    Private Sub ButtonOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpenFile.Click
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        TextBoxFile.Text = OpenFileDialog1.FileName
        ' Dir returns an empty string when no file exists at the path, so a missing file keeps the
        ' button disabled.
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub

    Private Sub ListBoxSelect_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxSelect.DoubleClick
        ListBoxSelect.Items.Remove(ListBoxSelect.SelectedItem)
        ' Removing the last selected table leaves the count at 0, which disables the button.
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub

    Private Sub ListBoxAll_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxAll.DoubleClick
        ' A double-click on empty space in the list leaves SelectedItem as Nothing.
        If ListBoxAll.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' An item already chosen is not added a second time.
        If ListBoxSelect.Items.Contains(ListBoxAll.SelectedItem) Then
            Exit Sub
        End If
        ListBoxSelect.Items.Add(ListBoxAll.SelectedItem)
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub

    Private Sub ButtonAddAll_Click(sender As Object, e As EventArgs) Handles ButtonAddAll.Click
        ' Clearing first makes the selection an exact copy of ListBoxAll in the same order, with
        ' no duplicates from earlier picks.
        ListBoxSelect.Items.Clear()
        For i = 0 To ListBoxAll.Items.Count - 1
            ListBoxSelect.Items.Add(ListBoxAll.Items.Item(i))
        Next
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        ListBoxSelect.Items.Clear()
        ' The list is now empty, so this always sets the button to disabled.
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text) <> "" And (Check1.Checked Or Check2.Checked Or Check3.Checked Or Check4.Checked Or Check5.Checked Or Check6.Checked Or Check7.Checked Or Check8.Checked Or Check9.Checked Or Check10.Checked Or Check11.Checked Or Check12.Checked), True, False)
    End Sub
End Class
