''' <summary>
''' Splash screen that waits two one-second timer ticks, then hides itself and shows frmMain.
''' Clicking the picture skips the wait.
''' </summary>
Public Class frmLogin

    Private tCount As Integer
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tCount = 2
        Timer1.Interval = 1000
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        tCount = tCount - 1
        If tCount < 1 Then
            ' Stopping the timer keeps later ticks from showing frmMain again.
            Timer1.Enabled = False
            Me.Hide()
            frmMain.Show()
        End If
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Timer1.Enabled = False
        Me.Hide()
        frmMain.Show()
    End Sub
End Class
