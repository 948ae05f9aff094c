''' <summary>
''' What both check forms, each through its own code, report alike on the survey.
''' </summary>
Public MustInherit Class SurveyChecks
    ' The surveys that the derived class ran its form over.
    Protected Db As String
    ''' <summary>
    ''' Report fails unless exactly one report file with the given title already exists in the
    ''' database's results folder, so both paths must have been checked before any fact runs.
    ''' </summary>
    Protected Faults As String

    ''' <summary>
    ''' WS_MANHOLE's three numbered findings come from the replacements made in SurveyDb. EndsWith
    ''' ties NOTES, as the extra table, to the very end of the report.
    ''' </summary>
    <Fact>
    Sub Check1Structure()
        Dim Text As String = Report(Db, "【1.")
        Assert.Contains("检查数据库表【YS_PIPE】" & vbLf & "检查字段数39个，没有发现错误字段。", Text)
        Assert.Contains("检查数据库表【YS_OUTFALL】" & vbLf & "检查字段数38个，没有发现错误字段。", Text)
        Assert.Contains("1、字段：EXP_NO,宽度20是错误的，标准值为18" & vbLf & "2、字段：WELLDEEP,类型是错误的，标准为双精度型" & vbLf & "3、字段：FOO,名称不标准，为无效字段", Text)
        Assert.EndsWith("数据库多余的表名称：" & vbLf & "NOTES" & vbLf & "======================================================================", Text)
    End Sub

    <Fact>
    Sub Check2EmptyFields()
        Dim Text As String = Report(Db, "【2.")
        Assert.Contains("管段编号<YS202603001000000300002>记录为空的字段包括：Prj_No,", Text)
        ' No row sets PRJ_NAME, so every pipe lists Prj_Name among its empty fields.
        Assert.Contains("管段编号<YS202603001000000100002>记录为空的字段包括：Prj_Name,", Text)
        Assert.Contains("检查【YS_OUTFALL】表1条记录，一共发现1条", Text)
        Assert.Contains(",ServiceLife,", Text)
        ' A sewage manhole needs its sewage zone, not the storm zone.
        Dim Sewage As String = Report(Faults, "【2.").Split(vbLf).Single(Function(l) l.Contains("<WS2026030010000009>"))
        Assert.Contains(",SewageSystem_ID,", Sewage)
        Assert.DoesNotContain("StormSystem_ID", Sewage)
    End Sub

    <Fact>
    Sub Check3Coding()
        Dim Text As String = Report(Db, "【3.")
        Assert.Contains("1" & vbTab & "YS1999990990000004" & vbTab & "年份【1999】错误,街道代码【99099】不存在", Text)
        ' The five manhole rows include the duplicated M2, so one bad number gives 1 of 5, which
        ' is 20.00%.
        Assert.Contains("检查5条记录，一共发现1条记录编码错误，占20.00%。", Text)
    End Sub

    <Fact>
    Sub Check6FlowDirection()
        Dim Text As String = Report(Db, "【6.")
        Assert.Contains("YS1999990990000004  检查井没有连线记录", Text)
        Assert.Contains("YS2026030010000002  检查井流入3次，没有流出", Text)
        Assert.Contains("YS2026030010000009  排放口没有连线记录", Text)
        ' The two trailing spaces matter because pipe numbers such as YS202603001000000100002
        ' begin with M1's number; without them the match would hit a pipe entry.
        Assert.DoesNotContain("YS2026030010000001  ", Text)
    End Sub

    <Fact>
    Sub Check7FieldText()
        Dim Text As String = Report(Db, "【7.")
        Assert.Contains("1" & vbTab & "YS1999990990000004" & vbTab & "字段内容错误" & vbTab & "WellShape:三角形", Text)
        Assert.Contains("1" & vbTab & "YS202603001000000300002" & vbTab & "字段内容错误" & vbTab & "Grade:7", Text)
        ' Only the five point rows are counted here; the flagged pipe is not part of this total.
        Assert.Contains("检查5条记录，一共发现1条记录字段填写不规范，占20.00%。", Text)
    End Sub

    <Fact>
    Sub Check8StreetCodes()
        Dim Text As String = Report(Db, "【8.")
        Assert.Contains("1" & vbTab & "YS1999990990000004", Text)
        Assert.Contains("检查5条记录，一共发现1条记录街道行政区划代码错误，占20.00%。", Text)
    End Sub

    <Fact>
    Sub Check9ObjectCodes()
        Dim Text As String = Report(Db, "【9.")
        Assert.Contains("YS1999990990000004" & vbTab & "管点对象编码【040200】错误", Text)
        Assert.Contains("YS202603001000000300002" & vbTab & "管线对象编码【040200】错误，正确应该是【040000】", Text)
        Assert.Contains("检查5条记录，一共发现1条记录管点对象编码错误，占20.00%。", Text)
    End Sub

    <Fact>
    Sub Check10SewageZones()
        Dim Text As String = Report(Db, "【10.")
        Assert.Contains("1" & vbTab & "WS2026030010000002" & vbTab & "污水分区名称及编码错误:" & vbTab & "Z9", Text)
        ' Two WS_MANHOLE rows with one bad zone give 1 of 2, which is 50.00%.
        Assert.Contains("检查2条记录，一共发现1条记录污水分区名称及编码错误，占50.00%。", Text)
    End Sub

    <Fact>
    Sub Check11StormZones()
        Dim Text As String = Report(Db, "【11.")
        Assert.Contains("1" & vbTab & "YS1999990990000004" & vbTab & "雨水分区名称及编码错误:" & vbTab & "无名分区", Text)
        Assert.Contains("检查5条记录，一共发现1条记录雨水分区名称及编码错误，占20.00%。", Text)
    End Sub

    <Fact>
    Sub CodesAndZonesMatchOnlyWholeEntries()
        Dim Codes As String = Report(Faults, "【9.")
        Assert.Contains("YS2026030010000001" & vbTab & "管点对象编码【0405】错误", Codes)
        Assert.Contains("YS202603001000000100002" & vbTab & "管线对象编码【0400】错误", Codes)
        Dim Streets As String = Report(Faults, "【8.")
        ' The trailing vbLf makes the match the whole short number, not a prefix of a longer one.
        Assert.Contains("1" & vbTab & "YS20260" & vbLf, Streets)
        Assert.Contains("1" & vbTab & "YS2026" & vbLf, Streets)
        Dim Sewage As String = Report(Faults, "【10.")
        Assert.Contains("WS2026030010000001" & vbTab & "污水分区名称及编码错误:" & vbTab & "A01", Sewage)
        Assert.Contains("WS2026030010000009" & vbTab & "污水分区名称及编码错误:", Sewage)
        Dim Storm As String = Report(Faults, "【11.")
        Assert.Contains("YS2026030010000001" & vbTab & "雨水分区名称及编码错误:" & vbTab & "北分区", Storm)
        Assert.Contains("YS20260" & vbTab & "雨水分区名称及编码错误:", Storm)
    End Sub

    <Fact>
    Sub Check7TakesARiverAfterAPipeOnItsOwnFields()
        Assert.Contains("YS202603001000000200001" & vbTab & "字段内容错误" & vbTab & "Grade:9" & vbLf, Report(Faults, "【7."))
    End Sub

    <Fact>
    Sub ATableThatFailsItsCheckIsNotedNotShownClean()
        For Each Title As String In {"【2.", "【3.", "【6.", "【7.", "【8.", "【9.", "【11.", "【12."}
            Assert.Contains("【YS_POINT】检查出错", Report(Faults, Title))
        Next
        ' Check 10 is asserted on WS_POINT rather than YS_POINT.
        Assert.Contains("【WS_POINT】检查出错", Report(Faults, "【10."))
    End Sub

    <Fact>
    Sub Check12DuplicatesAndIsolatedPipes()
        Dim Text As String = Report(Db, "【12.")
        Assert.Contains("重复点线和孤立管段存在问题如下：", Text)
        Assert.DoesNotContain("雨水分区", Text)
        ' The duplicated M2 makes two of five rows duplicates (40%), and the doubled pipe makes
        ' two of four (50%).
        Assert.Contains("检查5条记录，一共发现2条重复管点，占40.00%。", Text)
        Assert.Contains("检查4条记录，一共发现2条同向重复管段，占50.00%。", Text)
        Assert.Contains("检查4条记录，没有发现孤立管段的记录！", Text)
    End Sub
End Class
