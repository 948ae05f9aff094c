Imports System.Data.OleDb

Partial Public Class frmExame
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' End terminates the whole application immediately, not just this form. This same button is
    ''' captioned as a cancel control while a check runs and as an exit otherwise.
    ''' </summary>
    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        '关闭窗体
        End
    End Sub
    ''' <summary>
    ''' Runs the checks ticked on the form against the database named in TextBoxFile. Checks 4 and 5
    ''' need a temporary 坐标 table of point coordinates, so it is built before those checks run and
    ''' dropped afterwards. Each exit path re-enables the controls it disabled.
    ''' </summary>
    Private Sub ButtonExame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExame.Click
        Dim ExameDatabaseStr As String
        Dim ExamePipeSZDPathStr As String
        ' CurrentPathStr is concatenated without a separator, so it must already end with one.
        ExameDatabaseStr = CurrentPathStr & "排水设施数据标准.mdb"
        ' Dir returns an empty string when no file matches the path.
        If Dir(ExameDatabaseStr) = "" Then
            MsgBox("找不到【排水设施数据标准.mdb】数据库文件，请确认后再检查！")
            Exit Sub
        End If
        ' Saved before the groups are disabled, which would make the limit boxes read as disabled.
        Call SaveExameMenuMess()
        ButtonClose.Text = "终止/取消"
        ButtonExame.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox4.Enabled = False

        ExamePipeSZDPathStr = TextBoxFile.Text
        Call UpdateSysPipeMess(ExamePipeSZDPathStr)

        ' The parts are not zero-padded, so month 3 and day 5 give "-3-5". The time part uses
        ' full-width colons.
        DateStr = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        If Check4.Checked Or Check5.Checked Then
            Conn = New OleDb.OleDbConnection
            Try
                ' Jet 4.0 is tried first. If it fails, ACE 12.0 is tried, which can also open
                ' newer Access files.
                Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & ExamePipeSZDPathStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Try
                    Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & ExamePipeSZDPathStr & "';Persist Security Info=False"
                    Conn.Open()
                Catch
                    ' If neither provider opens the database, no check runs at all, including
                    ' checks that do not use 坐标.
                    Conn.Close()
                    ToolStripStatusLabel2.Text = "无法打开数据库【" & ExamePipeSZDPathStr & "】，没有检查！"
                    ButtonClose.Text = "退出"
                    ButtonExame.Enabled = True
                    GroupBox2.Enabled = True
                    GroupBox3.Enabled = True
                    GroupBox4.Enabled = True
                    Exit Sub
                End Try
            End Try

            Dim Command As OleDb.OleDbCommand
            Try
                ' Select Into copies the 管点记录 table from the standard database, and the Delete
                ' then empties it, leaving only its structure. If 坐标 already exists, Select Into
                ' fails and the Catch just empties the existing table. Single quotes in the path
                ' are doubled for the IN clause.
                Command = New OleDb.OleDbCommand("Select * Into 坐标 From 管点记录 In '" + Replace(ExameDatabaseStr, "'", "''") + "'", Conn)
                Command.ExecuteNonQuery()
                Command = New OleDb.OleDbCommand("Delete * From 坐标", Conn)
                Command.ExecuteNonQuery()
            Catch
                Command = New OleDb.OleDbCommand("Delete * From 坐标", Conn)
                Command.ExecuteNonQuery()
            End Try

            Dim i As Integer = 0
            Dim TableName As String = ""
            For i = 0 To ListBoxSelect.Items.Count - 1
                TableName = ListBoxSelect.Items().Item(i).ToString().ToUpper()
                ' Mid with start 4 drops the first three characters, so "ABCMANHOLE" becomes
                ' "MANHOLE". The empty cases fall through to the insert, and any other suffix
                ' skips the table.
                Select Case Mid(TableName, 4)
                    Case "MANHOLE", "COMB"
                    Case "OUTFALL"
                    Case "POINT"
                    Case "WEIR"
                    Case "GATE"
                    Case "VALVE"
                    Case "FLOOD"
                    Case "DISCHARGER"

                    Case Else
                        Continue For
                End Select

                ' Rows from all point tables are appended with no de-duplication. A table without
                ' Exp_No, X, Y or High adds none, and checks 4 and 5 then list its points as having
                ' no coordinate record.
                Try
                    ' The list-box text is used directly as the table name.
                    Command = New OleDb.OleDbCommand("Insert INTO 坐标(Exp_No,X,Y,High) Select Exp_No,X,Y,High From " + TableName, Conn)
                    Command.ExecuteNonQuery()
                Catch
                End Try
            Next
            ' The connection is closed before the checks because each check receives only the
            ' path.
            Conn.Close()
        End If
        If Check1.Checked Then Call ExameDatabaseStructure(ExamePipeSZDPathStr)
        If Check2.Checked Then Call ExamePipePSZDNull(ExamePipeSZDPathStr)
        If Check3.Checked Then Call ExamePipePSBM(ExamePipeSZDPathStr)
        ' Val reads the leading number of the combo text, so text that is not a number passes 0.
        If Check4.Checked Then Call ExamePipePSDP(ExamePipeSZDPathStr, Val(ComboBoxGDNL.Text))
        If Check5.Checked Then Call ExamePipePSLength(ExamePipeSZDPathStr, Val(ComboBoxGDCC.Text), Val(ComboBoxGDCD.Text))
        If Check6.Checked Then Call ExamePipePSLX(ExamePipeSZDPathStr)
        If Check7.Checked Then Call ExamePipePSFieldTxt(ExamePipeSZDPathStr)
        If Check8.Checked Then Call ExamePipePSJDDM(ExamePipeSZDPathStr)
        If Check9.Checked Then Call ExamePipePSDXBM(ExamePipeSZDPathStr)
        If Check10.Checked Then Call ExamePipePSWSFQ(ExamePipeSZDPathStr)
        If Check11.Checked Then Call ExamePipePSYSFQ(ExamePipeSZDPathStr)
        If Check12.Checked Then Call ExamePipePSCFJL(ExamePipeSZDPathStr)

        ' A fresh connection is opened only to drop 坐标 once every selected check has finished.
        If Check4.Checked Or Check5.Checked Then
            Conn = New OleDb.OleDbConnection
            Try
                Conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & ExamePipeSZDPathStr & "';Persist Security Info=False"
                Conn.Open()
            Catch
                Try
                    Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & ExamePipeSZDPathStr & "';Persist Security Info=False"
                    Conn.Open()
                Catch
                    Conn.Close()
                    ' If the database cannot be reopened, 坐标 stays in the database. The next run's
                    ' Catch then empties it instead of creating it.
                    ToolStripStatusLabel2.Text = "无法打开数据库【" & ExamePipeSZDPathStr & "】，没有删除临时表【坐标】！"
                    ButtonClose.Text = "退出"
                    ButtonExame.Enabled = True
                    GroupBox2.Enabled = True
                    GroupBox3.Enabled = True
                    GroupBox4.Enabled = True
                    Exit Sub
                End Try
            End Try

            Dim Command As OleDb.OleDbCommand
            Try
                ' A failed drop is ignored, and the run still reports completion.
                Command = New OleDb.OleDbCommand("Drop Table 坐标", Conn)
                Command.ExecuteNonQuery()
            Catch
            End Try
            Conn.Close()
        End If

        ToolStripStatusLabel2.Text = "入库数据检查完毕，等待命令..."
        ButtonClose.Text = "退出"
        ButtonExame.Enabled = True
        GroupBox2.Enabled = True
        GroupBox3.Enabled = True
        GroupBox4.Enabled = True
    End Sub


End Class
