' Picks an input file and builds a selection in ListBoxSelect from the entries of ListBoxAll. Each
' handler that changes the path or the selection then re-evaluates ButtonExame. It enables the
' button only when ListBoxSelect is non-empty and Dir finds the file named in TextBoxFile.
Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cancelling the dialog keeps the path that was chosen before.
    ''' </summary>
    Private Sub ButtonOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpenFile.Click
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        TextBoxFile.Text = OpenFileDialog1.FileName
        ' Dir returns an empty string when no file matches the path, so an empty selection or a
        ' file removed after it was chosen leaves the button disabled.
        ButtonExame.Enabled = IIf((ListBoxSelect.Items.Count > 0) And (Dir(TextBoxFile.Text) <> ""), True, False)
    End Sub

    Private Sub ListBoxSelect_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxSelect.DoubleClick
        ListBoxSelect.Items.Remove(ListBoxSelect.SelectedItem)
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text, vbNormal) <> "", True, False)
    End Sub

    Private Sub ListBoxAll_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxAll.DoubleClick
        Dim i As Integer = 0
        If ListBoxAll.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' Scans the current selection so that an entry already present is not added a second time.
        If ListBoxSelect.Items.Count > 0 Then
            For i = 0 To ListBoxSelect.Items.Count - 1
                If ListBoxSelect.Items.Item(i) = ListBoxAll.SelectedItem Then
                    Exit Sub
                End If
            Next
        End If
        ListBoxSelect.Items.Add(ListBoxAll.SelectedItem)
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text, vbNormal) <> "", True, False)
    End Sub

    Private Sub ButtonAddAll_Click(sender As Object, e As EventArgs) Handles ButtonAddAll.Click
        ' Clearing first keeps already selected entries from being duplicated, so the selection
        ' becomes a copy of ListBoxAll in its own order.
        ListBoxSelect.Items.Clear()
        For i = 0 To ListBoxAll.Items.Count - 1
            ListBoxSelect.Items.Add(ListBoxAll.Items.Item(i))
        Next
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text, vbNormal) <> "", True, False)
    End Sub

    Private Sub ButtonClearAll_Click(sender As Object, e As EventArgs) Handles ButtonClearAll.Click
        ListBoxSelect.Items.Clear()
        ButtonExame.Enabled = IIf(ListBoxSelect.Items.Count > 0 And Dir(TextBoxFile.Text, vbNormal) <> "", True, False)
    End Sub
End Class
