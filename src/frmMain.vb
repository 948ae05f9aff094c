''' <summary>
''' Start menu for the checks. The first two buttons each store a different check-type text in the
''' shared ExameTypeStr before showing frmExamenew, so that form can tell which check was chosen.
''' The third button opens frmExame and leaves ExameTypeStr unchanged.
''' </summary>
Public Class frmMain

    Private Sub ButtonNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNew.Click
        Me.Hide()
        ExameTypeStr = "新建排水管网入库检查"
        frmExamenew.Show()
    End Sub
    Private Sub ButtonUsed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUsed.Click
        Me.Hide()
        ExameTypeStr = "存量排水管网入库检查"
        frmExamenew.Show()
    End Sub
    Private Sub ButtonUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUser.Click
        Me.Hide()
        frmExame.Show()
    End Sub
    Private Sub frmMain_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape ends the whole application at once through End, the same way ButtonExit does.
        If e.KeyValue = Keys.Escape Then
            End
        End If
    End Sub

    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click
        End
    End Sub
End Class
