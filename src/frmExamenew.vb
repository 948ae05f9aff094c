' Checks a pipe database file chosen by the user. On load the form reads shared settings, fills
' default thresholds and opens the file through OLE DB, trying Jet first and then ACE, to list its
' user tables in two list boxes. Changing the path repeats that listing. The check button runs a
' fixed sequence of check routines on the path and then restores the controls. The connection,
' timestamps and table-name string are shared fields declared elsewhere, and checking is enabled
' only when tables were listed and the file exists.
Option Explicit On

Partial Public Class frmExamenew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' End stops the whole application at once, not just this form, so form closing handlers do not
    ''' run.
    ''' </summary>
    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        End
    End Sub

    ''' <summary>
    ''' The controls stay disabled while the checks run and are re-enabled only after all of them
    ''' return; if a check throws, these later lines are skipped.
    ''' </summary>
    Private Sub ButtonExame_Click(sender As Object, e As EventArgs) Handles ButtonExame.Click
        Me.ButtonExame.Text = "终止/退出"
        Me.ButtonExame.Enabled = False
        Me.GroupBox4.Enabled = False

        Dim FileSelectStr As String

        '----------------
        FileSelectStr = Me.TextBoxFile.Text
        '----------------

        Call UpdateSysPipeMess(FileSelectStr)

        ' Month, day and time parts are not zero-padded, so a single-digit value gives one
        ' character.
        DateStr = Now.Year.ToString & "-" & Now.Month.ToString & "-" & Now.Day.ToString
        ExameTimeStr = DateStr & " " & Now.Hour.ToString & "：" & Now.Minute.ToString & "：" & Now.Second.ToString

        ' The structure check runs before the field checks, and the checks run in this fixed
        ' order.
        Call ExameDatabaseStructure(FileSelectStr)

        Call ExamePipePSZDNull(FileSelectStr)
        Call ExamePipePSBM(FileSelectStr)
        ' Val reads the leading number of the combo text, so "0.3" gives 0.3, "50m" gives 50, and
        ' non-numeric text gives 0.
        Call ExamePipePSDP(FileSelectStr, Val(Me.ComboBoxGDNL.Text))
        Call ExamePipePSLength(FileSelectStr, Val(Me.ComboBoxGDCC.Text), Val(Me.ComboBoxGDCD.Text))
        Call ExamePipePSLX(FileSelectStr)
        Call ExamePipePSFieldTxt(FileSelectStr)
        Call ExamePipePSJDDM(FileSelectStr)
        Call ExamePipePSDXBM(FileSelectStr)
        Call ExamePipePSYSFQ(FileSelectStr)
        Call ExamePipePSWSFQ(FileSelectStr)
        Call ExamePipePSCFJL(FileSelectStr)

        Me.ButtonExame.Text = "退出"
        Me.ButtonExame.Enabled = True
        Me.GroupBox4.Enabled = True

        Me.ToolStripStatusLabel2.Text = "入库数据检查完毕，等待命令..."

    End Sub

    Private Sub frmExamenew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = ExameTypeStr

        ' Makes sure the path ends with one backslash, so "C:\App" becomes "C:\App\" and "C:\"
        ' stays unchanged.
        CurrentPathStr = Application.StartupPath & IIf(Application.StartupPath.EndsWith("\"), "", "\")
        Me.ToolStripStatusLabel2.Text = "等待命令..."

        ComboBoxGDNL.Items.Clear()
        ComboBoxGDNL.Items.Add("0.3")
        ComboBoxGDNL.Text = "0.3"

        ComboBoxGDCC.Items.Clear()
        ComboBoxGDCC.Items.Add("50")
        ComboBoxGDCC.Text = "50"

        ComboBoxGDCD.Items.Clear()
        ComboBoxGDCD.Items.Add("1.0")
        ComboBoxGDCD.Text = "1.0"

        ComboDataType.Items.Clear()
        ComboDataType.Items.Add("新建排水管道")
        ComboDataType.Items.Add("存量排水管道")

        ' Only an exact match with the new-network title selects the new-pipe type; any other
        ' title selects the existing-pipe type.
        ComboDataType.Text = IIf(ExameTypeStr = "新建排水管网入库检查", "新建排水管道", "存量排水管道")

        Call OpenSysPipeMess()
        Call InitPipeDataMess()
        ' Setting this text fires TextChanged when the value differs, which already opens the file
        ' and fills the lists; the block below then lists the tables again.
        Me.TextBoxFile.Text = SysPipeFileNameStrFull

        Dim dt As DataTable
        Dim dr As DataRow

        If Me.TextBoxFile.Text = "" Then

        Else

            ' Dir returns an empty string when the file does not exist, so a missing file skips
            ' the listing.
            If SysPipeFileNameStrFull <> "" And Dir(SysPipeFileNameStrFull) <> "" Then
                conn = New OleDb.OleDbConnection ' 建立实例
                ' Jet handles older .mdb files; ACE is tried when Jet fails. If both fail, the sub
                ' returns and leaves the button state unchanged.
                Try
                    conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & _
                    SysPipeFileNameStrFull & "';Persist Security Info=False"
                    conn.Open()
                Catch ex As Exception
                    Try
                        conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & _
                        SysPipeFileNameStrFull & "';Persist Security Info=False"
                        conn.Open()
                    Catch ex2 As Exception
                        conn.Close()
                        Exit Sub
                    End Try
                End Try

                Me.ListBoxAll.Items.Clear()
                Me.ListBoxSelect.Items.Clear()

                ' In the OLE DB Tables schema, column 2 is the table name and column 3 is the
                ' type; keeping only "TABLE" drops views and system tables.
                dt = conn.GetSchema("Tables")
                '在DataTable中返回所有的数据表
                For Each dr In dt.Rows
                    If dr.Item(3).ToString = "TABLE" Then
                        '数据集表类型
                        FieldNameStr = dr.Item(2).ToString
                        Me.ListBoxAll.Items.Add(FieldNameStr)
                        Me.ListBoxSelect.Items.Add(FieldNameStr)
                    End If
                Next

                conn.Close()
            End If
            ' And is not short-circuited, so Dir is called even when no tables are listed.
            Me.ButtonExame.Enabled = IIf(Me.ListBoxSelect.Items.Count > 0 And Dir(Me.TextBoxFile.Text) <> "", True, False)
        End If
    End Sub

    Private Sub TextBoxFile_DoubleClick(sender As Object, e As EventArgs) Handles TextBoxFile.DoubleClick
        ' Cancelling the dialog keeps the path that was chosen before.
        If Me.OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Me.TextBoxFile.Text = Me.OpenFileDialog1.FileName

        ' Assigning the path has already run TextChanged, so this repeats the same enable rule on
        ' the refreshed lists.
        Me.ButtonExame.Enabled = IIf(Me.ListBoxSelect.Items.Count > 0 And Dir(Me.TextBoxFile.Text) <> "", True, False)
    End Sub

    ''' <summary>
    ''' This runs on every change, including each keystroke. A path that cannot be opened exits
    ''' early and leaves the previous lists in place, with checking disabled.
    ''' </summary>
    Private Sub TextBoxFile_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFile.TextChanged
        Dim strFilename As String

        Dim dt As DataTable
        Dim dr As DataRow

        strFilename = Me.TextBoxFile.Text

        ' Each change replaces the shared connection object.
        conn = New OleDb.OleDbConnection ' 建立实例
        Try
            conn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & _
            strFilename & "';Persist Security Info=False"
            conn.Open()

        Catch ex As Exception
            Try
                conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & _
            strFilename & "';Persist Security Info=False"
                conn.Open()
            Catch ex2 As Exception
                conn.Close()
                Me.ButtonExame.Enabled = False
                Exit Sub
            End Try

        End Try

        ' The lists are cleared only after a connection has opened, so the old lists remain when
        ' the path is invalid.
        Me.ListBoxAll.Items.Clear()
        Me.ListBoxSelect.Items.Clear()

        dt = conn.GetSchema("Tables")
        '在DataTable中返回所有的数据表
        For Each dr In dt.Rows
            If dr.Item(3).ToString = "TABLE" Then
                '数据集表类型
                FieldNameStr = dr.Item(2).ToString
                Me.ListBoxAll.Items.Add(FieldNameStr)
                Me.ListBoxSelect.Items.Add(FieldNameStr)
            End If
        Next

        conn.Close()

        Me.ButtonExame.Enabled = IIf(Me.ListBoxSelect.Items.Count > 0 And Dir(Me.TextBoxFile.Text) <> "", True, False)

    End Sub
End Class
