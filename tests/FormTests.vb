''' <summary>The menu, the table lists, the button state and what the forms remember.</summary>
Public Class FormTests

    ''' <summary>
    ''' WaitFor's result is asserted so a form that never appears fails here with a clear message,
    ''' before First would throw on an empty sequence.
    ''' </summary>
    Private Shared Function Shown(Of T As Form)() As T
        Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of T)().Any(Function(f) f.Visible)))
        Return Application.OpenForms.OfType(Of T)().First(Function(f) f.Visible)
    End Function

    ''' <summary>
    ''' Items are turned into strings so Assert.Equal can compare them with string arrays.
    ''' </summary>
    Private Shared Function Items(ByVal List As ListBox) As String()
        Return List.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
    End Function

    <Fact>
    Sub MenuOpensEachCheckForm()
        Dim Menu As New dallenia.frmMain()
        For Each Choice In {New With {.Button = Menu.ButtonNew, .Title = "新建排水管网入库检查", .Kind = "新建排水管道"},
                            New With {.Button = Menu.ButtonUsed, .Title = "存量排水管网入库检查", .Kind = "存量排水管道"}}
            ' The menu is shown again on each pass because opening a check form hides it.
            Menu.Show()
            Choice.Button.PerformClick()
            Dim F As dallenia.frmExamenew = Shown(Of dallenia.frmExamenew)()
            Assert.False(Menu.Visible)
            Assert.Equal({Choice.Title, Choice.Kind}, {F.Text, F.ComboDataType.Text})
            F.Close()
        Next
        Menu.Show()
        Menu.ButtonUser.PerformClick()
        Shown(Of dallenia.frmExame)().Close()
        Menu.Close()
    End Sub

    <Fact>
    Sub ExamenewListsTablesAndFollowsTheChoice()
        Dim Db As String = NewDb("lists", PipeTable("YS_PIPE"), ManholeTable("YS_MANHOLE"))
        dallenia.Module1.ExameTypeStr = "新建排水管网入库检查"
        Using F As New dallenia.frmExamenew()
            F.Show()
            F.TextBoxFile.Text = Db
            ' Tables come back in name order, YS_MANHOLE before YS_PIPE, and setting the path
            ' alone fills both lists and enables the run button.
            Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(F.ListBoxAll))
            Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(F.ListBoxSelect))
            Assert.True(F.ButtonExame.Enabled)
            ' A path that does not open leaves the lists as they were.
            F.TextBoxFile.Text = Db & "x"
            Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(F.ListBoxAll))
            ' The path is set back so ChooseTables starts from both tables chosen.
            F.TextBoxFile.Text = Db
            ChooseTables(F.ListBoxAll, F.ListBoxSelect, F.ButtonAddAll, F.ButtonClearAll, F.ButtonExame)
        End Using
    End Sub

    <Fact>
    Sub ExameListsTablesAndFollowsTheChoice()
        Dim Db As String = NewDb("lists", PipeTable("YS_PIPE"), ManholeTable("YS_MANHOLE"))
        Using F As New dallenia.frmExame()
            F.Show()
            F.TextBoxFile.Text = Db
            Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(F.ListBoxSelect))
            ' Ticking CheckAll and pressing it leaves no check chosen, so the run stays disabled
            ' until Check3 is pressed.
            F.CheckAll.Checked = True
            Press(F.CheckAll)
            Assert.False(F.ButtonExame.Enabled)
            Press(F.Check3)
            Assert.True(F.ButtonExame.Enabled)
            ' A missing file leaves the full list untouched.
            F.TextBoxFile.Text = "/nowhere/x.mdb"
            Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(F.ListBoxAll))
            F.TextBoxFile.Text = Db
            ChooseTables(F.ListBoxAll, F.ListBoxSelect, F.ButtonAddAll, F.ButtonClearAll, F.ButtonExame)
            ' A database gone by the time the run opens it leaves the form ready for another.
            BesideTheExe()
            Press(F.Check4)
            ' The file is moved only after the button is enabled, so the form thinks the file
            ' exists until the run tries to open it.
            File.Move(Db, Db & ".gone")
            F.ButtonExame.PerformClick()
            Assert.True(F.ButtonExame.Enabled)
            Assert.Contains("无法打开数据库", F.ToolStripStatusLabel2.Text)
        End Using
    End Sub

    ''' <summary>Double-click adds without duplicates and removes; ">>" adds all, "<<" clears.</summary>
    Private Shared Sub ChooseTables(ByVal All As ListBox, ByVal Chosen As ListBox, ByVal AddAll As Button, ByVal ClearAll As Button, ByVal Run As Button)
        ' Removing index 0 drops YS_MANHOLE and leaves {YS_PIPE}.
        Chosen.SelectedIndex = 0
        Press(Chosen, True)
        Assert.Equal({"YS_PIPE"}, Items(Chosen))
        ' Index 1 is YS_PIPE, already chosen, so the add handler exits and nothing changes.
        All.SelectedIndex = 1
        Press(All, True)
        Assert.Equal({"YS_PIPE"}, Items(Chosen))
        All.SelectedIndex = 0
        Press(All, True)
        ' Double-click appends, so YS_MANHOLE lands after YS_PIPE rather than in name order.
        Assert.Equal({"YS_PIPE", "YS_MANHOLE"}, Items(Chosen))
        ClearAll.PerformClick()
        Assert.Empty(Items(Chosen))
        Assert.False(Run.Enabled)
        AddAll.PerformClick()
        ' Add-all clears first and copies the full list in its own order, restoring name order and
        ' re-enabling the run.
        Assert.Equal({"YS_MANHOLE", "YS_PIPE"}, Items(Chosen))
        Assert.True(Run.Enabled)
    End Sub

    <Fact>
    Sub ExameRunsOnlyTheTickedChecksAndRemembersThem()
        Dim Db As String = SurveyDb()
        Using F As New dallenia.frmExame()
            F.Show()
            BesideTheExe()
            F.TextBoxFile.Text = Db
            F.CheckAll.Checked = True
            Press(F.CheckAll)
            ' After CheckAll leaves nothing ticked, pressing 4, 5, 10 and 2 chooses exactly four
            ' checks, hence four report files below.
            Press(F.Check4)
            Press(F.Check5)
            Press(F.Check10)
            Press(F.Check2)
            F.ComboDataType.Text = "存量排水管道"
            F.ComboBoxGDCC.Text = "80"
            F.ComboBoxGDCD.Text = "0.5"
            ' Removing YS_CONDUIT from the chosen list is what keeps it out of the check 5 report.
            F.ListBoxSelect.Items.Remove("YS_CONDUIT")
            F.ButtonExame.PerformClick()
        End Using
        Dim Folder As String = Path.Combine(Path.GetDirectoryName(Db), "检查结果", "survey", dallenia.Module1.DateStr)
        Assert.Equal(4, Directory.GetFiles(Folder).Length)
        Assert.Contains("污水分区名称及编码错误:" & vbTab & "Z9", Report(Db, "【10."))
        Assert.DoesNotContain("ServiceLife", Report(Db, "【2."))
        Dim Lengths As String = Report(Db, "【5.")
        Assert.Contains("排水管道超长范围：≥80.0米，超短范围：≤0.5米", Lengths)
        Assert.Contains("检查4条记录，没有发现超长记录。", Lengths)
        Assert.DoesNotContain("YS_CONDUIT", Lengths)

        ' A new form restores the path, chosen tables, ticks and length limits from the run above,
        ' and the three combo boxes are enabled with their checks ticked.
        Using F As New dallenia.frmExame()
            F.Show()
            Assert.Equal(Db, F.TextBoxFile.Text)
            Assert.Contains("YS_PIPE", Items(F.ListBoxSelect))
            Assert.Equal({False, True, True, False, True}, {F.Check1.Checked, F.Check2.Checked, F.Check5.Checked, F.Check6.Checked, F.Check10.Checked})
            Assert.Equal({"80", "0.5"}, {F.ComboBoxGDCC.Text, F.ComboBoxGDCD.Text})
            Assert.Equal({True, True, True}, {F.ComboBoxGDNL.Enabled, F.ComboBoxGDCC.Enabled, F.ComboBoxGDCD.Enabled})
        End Using
        dallenia.Module1.ExameTypeStr = "存量排水管网入库检查"
        ' frmExamenew restores the same path, so the remembered file is shared between the two
        ' forms.
        Using F As New dallenia.frmExamenew()
            F.Show()
            Assert.Equal(Db, F.TextBoxFile.Text)
            Assert.Contains("YS_MANHOLE", Items(F.ListBoxAll))
        End Using
    End Sub
End Class
