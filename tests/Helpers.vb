Imports Mono.Data.Sqlite

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Small survey databases in the stand-in's file format, and the message pump the forms need.
''' </summary>
Module Helpers

    ''' <summary>Pumps the message loop until Done holds or Seconds pass.</summary>
    Function WaitFor(ByVal Done As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Until As Date = Now.AddSeconds(Seconds)
        While Not Done()
            If Now > Until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>Writes a new database file in a fresh folder and returns its path.</summary>
    Function NewDb(ByVal Name As String, ByVal ParamArray Sql() As String) As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "dallenia-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim FilePath As String = Path.Combine(Folder, Name & ".mdb")
        Using Conn As New SqliteConnection("Data Source=" & FilePath)
            Conn.Open()
            For Each Statement As String In Sql
                Using Cmd As New SqliteCommand(Statement, Conn)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        Return FilePath
    End Function

    ''' <summary>The lines of the one report whose name holds Title, under the database's results folder.</summary>
    Function Report(ByVal DbPath As String, ByVal Title As String) As String
        Dim Folder As String = Path.Combine(Path.GetDirectoryName(DbPath), "检查结果", Path.GetFileNameWithoutExtension(DbPath), dallenia.Module1.DateStr)
        Dim Files As String() = Directory.GetFiles(Folder, "*" & Title & "*")
        Assert.Single(Files)
        ' Blank lines are left out, so each finding follows its heading with a single vbLf.
        Return String.Join(vbLf, File.ReadAllLines(Files(0)).Where(Function(l) l <> ""))
    End Function

    ''' <summary>Clicks or double-clicks a control as the user does, through its own event.</summary>
    Sub Press(ByVal Target As Control, Optional ByVal Twice As Boolean = False)
        GetType(Control).GetMethod(IIf(Twice, "OnDoubleClick", "OnClick"), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Points CurrentPathStr, which frmExame's Load takes from the test host's folder, at the
    ''' folder of this build, where the standard database lies beside the program.
    ''' </summary>
    Sub BesideTheExe()
        dallenia.Module1.CurrentPathStr = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
        Assert.True(File.Exists(dallenia.Module1.CurrentPathStr & "排水设施数据标准.mdb"))
    End Sub
End Module
