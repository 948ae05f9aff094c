''' <summary>
''' frmExame with every check ticked through 全选, the survey chosen through TextBoxFile, then 开始检查.
''' </summary>
Public Class ExameRun
    Implements IDisposable
    ''' <summary>
    ''' Both databases are made once per test class, since xUnit builds a class fixture once and
    ''' hands the same instance to every test, so all tests read reports from the same two runs.
    ''' </summary>
    Public ReadOnly Db As String = SurveyDb()
    Public ReadOnly Faults As String = FaultsDb()
    Public ReadOnly Left As String()

    Public Sub New()
        ' Each survey gets a new form that is disposed after its run, so the second run does not
        ' reuse the first form's controls.
        For Each Survey As String In {Db, Faults}
            Using F As New dallenia.frmExame()
                F.Show()
                BesideTheExe()
                F.TextBoxFile.Text = Survey
                ' CheckAll is forced unticked before the press because frmExame remembers ticks
                ' between forms, as the remembering test shows, so the press always starts from
                ' the same state whatever an earlier test left.
                F.CheckAll.Checked = False
                Press(F.CheckAll)
                ' These values reach the check 5 report: 50 and 1.0 become the header "≥50.0米 …
                ' ≤1.0米" asserted below.
                F.ComboBoxGDNL.Text = "0.3"
                F.ComboBoxGDCC.Text = "50"
                F.ComboBoxGDCD.Text = "1.0"
                F.ButtonExame.PerformClick()
            End Using
        Next
        ' Db is reopened straight through SQLite only after both forms are disposed, so the query
        ' sees the file as the runs left it.
        Using Conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Db)
            Conn.Open()
            Using Cmd As New Mono.Data.Sqlite.SqliteCommand("Select name From sqlite_master Where name='坐标'", Conn)
                ' Left holds 坐标 only if that table is still in Db after both runs; an empty array
                ' is what the first test expects.
                Left = If(Cmd.ExecuteScalar() Is Nothing, {}, {"坐标"})
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ExameCheckTests
    Inherits SurveyChecks
    Implements IClassFixture(Of ExameRun)
    Private ReadOnly Run As ExameRun

    Public Sub New(ByVal Run As ExameRun)
        Me.Run = Run
        Db = Run.Db
        Faults = Run.Faults
    End Sub

    <Fact>
    Sub RunsTheTickedChecksAndDropsTheCoordinateTable()
        Dim Folder As String = Path.Combine(Path.GetDirectoryName(Db), "检查结果", "survey", dallenia.Module1.DateStr)
        ' Twelve files is the count for Db run with every check ticked.
        Assert.Equal(12, Directory.GetFiles(Folder).Length)
        Assert.Empty(Run.Left)
    End Sub

    <Fact>
    Sub Check4ReverseSlopeAndHeights()
        Dim Text As String = Report(Db, "【4.")
        Assert.Contains("1" & vbTab & "YS202603001000000100003" & vbTab & vbTab & "终点的埋深、标高和地面坐标计算有误", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000500006" & vbTab & vbTab & "起点无坐标记录,终点无坐标记录", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000100003" & vbTab & vbTab & "8→9(-1)", Text)
        ' One reversed slope among four records gives 1 / 4 = 25.00%.
        Assert.Contains("检查4条记录，一共发现1条记录倒坡，占25.00%。", Text)
    End Sub

    <Fact>
    Sub Check5LengthsAgainstCoordinatesAndLimits()
        Dim Text As String = Report(Db, "【5.排水管道超长、超短")
        Assert.Contains("排水管道超长范围：≥50.0米，超短范围：≤1.0米", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000100003" & vbTab & vbTab & "管道长度与起终点坐标计算有误" & vbLf & "2" & vbTab & "YS202603001000000300002" & vbTab & vbTab & "管道长度与起终点坐标计算有误" & vbLf, Text)
        Assert.Contains("2" & vbTab & "YS202603001000000600007" & vbTab & vbTab & "起点无坐标记录,终点无坐标记录", Text)
        ' Two overlong out of four gives 50.00%; the pipe of length 80 is at or over the 50 limit,
        ' and the one of 0.5 is at or under the 1.0 limit.
        Assert.Contains("检查4条记录，一共发现2条记录超长，占50.00%。", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000300002" & vbTab & vbTab & "长度：0.5" & vbLf & "检查4条记录，一共发现1条记录超短，占25.00%。", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000500006" & vbTab & vbTab & "长度：80", Text)
        ' The second table's two records hold no short pipe, so the report uses its no-finding
        ' wording.
        Assert.Contains("检查2条记录，没有发现超短记录。", Text)
    End Sub

    <Fact>
    Sub Check8TakesStreetCodesFromTheStandardWhenItHasRows()
        ' A separate survey keeps this run's reports apart from the fixture's Db, whose reports
        ' the other tests read.
        Dim Other As String = SurveyDb()
        Using F As New dallenia.frmExame()
            F.Show()
            BesideTheExe()
            Dim Standard As String = "Data Source=" & dallenia.Module1.CurrentPathStr & "排水设施数据标准.mdb"
            Using Conn As New Mono.Data.Sqlite.SqliteConnection(Standard)
                Conn.Open()
                ' The Finally below deletes every row of this table, not only the inserted one, so
                ' the test relies on the table being empty beforehand.
                Call New Mono.Data.Sqlite.SqliteCommand("Insert Into 深圳市街道行政区划代码 Values ('99099')", Conn).ExecuteNonQuery()
                Try
                    F.TextBoxFile.Text = Other
                    F.CheckAll.Checked = True
                    Press(F.CheckAll)
                    ' Ticking CheckAll and pressing it leaves the run button off until a check is
                    ' pressed, as the list test shows, so pressing Check8 makes check 8 the one to
                    ' run.
                    Press(F.Check8)
                    F.ButtonExame.PerformClick()
                Finally
                    Call New Mono.Data.Sqlite.SqliteCommand("Delete From 深圳市街道行政区划代码", Conn).ExecuteNonQuery()
                End Try
            End Using
        End Using
        Dim Text As String = Report(Other, "【8.")
        ' Four flagged out of five gives 80.00%.
        Assert.Contains("检查5条记录，一共发现4条记录街道行政区划代码错误，占80.00%。", Text)
        Assert.DoesNotContain("YS1999990990000004", Text)
    End Sub

End Class
