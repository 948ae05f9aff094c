''' <summary>
''' frmExamenew opened as the menu opens it, the survey chosen through TextBoxFile, then 开始检查.
''' </summary>
Public Class ExamenewRun
    Implements IDisposable
    Public ReadOnly Db As String = SurveyDb()
    Public ReadOnly Faults As String = FaultsDb()

    Public Sub New()
        ' ExameTypeStr is shared module state that other tests change, so it is set before each
        ' frmExamenew is built.
        dallenia.Module1.ExameTypeStr = "新建排水管网入库检查"
        For Each Survey As String In {Db, Faults}
            Using F As New dallenia.frmExamenew()
                F.Show()
                F.TextBoxFile.Text = Survey
                ' Only the path is set; the table lists and the run button follow from it, as the
                ' list test shows, and no check is chosen by hand.
                F.ButtonExame.PerformClick()
            End Using
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class ExamenewCheckTests
    Inherits SurveyChecks
    Implements IClassFixture(Of ExamenewRun)

    ''' <summary>
    ''' The fixture's paths are copied into the inherited fields that the report tests read.
    ''' </summary>
    Public Sub New(ByVal Run As ExamenewRun)
        Db = Run.Db
        Faults = Run.Faults
    End Sub

    <Fact>
    Sub RunsAllTwelveChecksIntoTheDatedFolder()
        Dim Folder As String = Path.Combine(Path.GetDirectoryName(Db), "检查结果", "survey", dallenia.Module1.DateStr)
        Dim Names As String() = Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)).ToArray()
        Assert.Equal(13, Names.Length)
        ' The dot after each number keeps "【1." from matching "【10.", "【11." or "【12.", and check
        ' 5 is told apart by the words after it, because this form writes it as two files, giving
        ' 13 in all.
        For Each Title As String In {"【1.", "【2.", "【3.", "【4.", "【5.排水管道超长", "【5.排水管道超短", "【6.", "【7.", "【8.", "【9.", "【10.", "【11.", "【12."}
            Assert.Single(Names, Function(n) n.StartsWith(Title))
        Next
    End Sub

    <Fact>
    Sub Check2AsksFewerFieldsOfExistingFacilities()
        Dim Existing As String = SurveyDb()
        ' Switching to the existing-facility type before building the form changes which fields
        ' check 2 demands.
        dallenia.Module1.ExameTypeStr = "存量排水管网入库检查"
        Using F As New dallenia.frmExamenew()
            F.Show()
            F.TextBoxFile.Text = Existing
            F.ButtonExame.PerformClick()
        End Using
        Dim Text As String = Report(Existing, "【2.")
        ' Prj_No is still reported empty, while ServiceLife is no longer asked for.
        Assert.Contains("管段编号<YS202603001000000300002>记录为空的字段包括：Prj_No,", Text)
        Assert.DoesNotContain("ServiceLife", Text)
    End Sub

    <Fact>
    Sub Check4ReverseSlope()
        Dim Text As String = Report(Db, "【4.")
        ' This form writes a comma and two spaces, unlike frmExame's tab-separated rows for the
        ' same finding.
        Assert.Contains("1,YS202603001000000100003  8→9(-1)", Text)
        Assert.Contains("检查雨水管道4条记录，一共发现1条记录倒坡，占25.00%。", Text)
    End Sub

    <Fact>
    Sub Check5OverLongAndOverShort()
        Dim LongText As String = Report(Db, "【5.排水管道超长")
        ' Storm pipes and storm conduits are counted separately: 2 / 4 and 1 / 2 both give 50.00%.
        Assert.Contains("检查雨水管道4条记录，一共发现2条记录超长，占50.00%。", LongText)
        Assert.Contains("1" & vbTab & "YS202603001000000500006" & vbTab & vbTab & "长度：80", LongText)
        Assert.Contains("检查雨水管渠2条记录，一共发现1条记录超长，占50.00%。", LongText)
        Dim ShortText As String = Report(Db, "【5.排水管道超短")
        Assert.Contains("1" & vbTab & "YS202603001000000300002" & vbTab & vbTab & "长度：0.5", ShortText)
        Assert.Contains("检查雨水管渠2条记录，没有发现超短记录。", ShortText)
    End Sub

End Class
