''' <summary>
''' Shows the splash form and pumps messages until a visible main menu appears, then checks that the
''' splash has hidden itself and that the menu's four buttons carry the expected captions.
''' </summary>
Public Class StartTests

    <Fact>
    Sub SplashHandsOverToTheMenu()
        Dim Splash As New dallenia.frmLogin()
        Splash.Show()
        Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of dallenia.frmMain)().Any(Function(f) f.Visible)))
        Assert.False(Splash.Visible)
        Dim Menu As dallenia.frmMain = Application.OpenForms.OfType(Of dallenia.frmMain)().First()
        Assert.Equal({"新建项目数据检查", "存量设施数据检查", "用户自定义数据检查", "退出"}, {Menu.ButtonNew.Text, Menu.ButtonUsed.Text, Menu.ButtonUser.Text, Menu.ButtonExit.Text})
        Menu.Close()
    End Sub
End Class
