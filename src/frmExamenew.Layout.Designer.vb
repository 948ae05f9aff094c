Partial Class frmExamenew
    Inherits System.Windows.Forms.Form

    'NOTE: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComboDataType = New System.Windows.Forms.ComboBox
        Me.ButtonClearAll = New System.Windows.Forms.Button
        Me.ButtonAddAll = New System.Windows.Forms.Button
        Me.ListBoxSelect = New System.Windows.Forms.ListBox
        Me.ListBoxAll = New System.Windows.Forms.ListBox
        Me.ButtonOpenFile = New System.Windows.Forms.Button
        Me.TextBoxFile = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Check12 = New System.Windows.Forms.CheckBox
        Me.Check11 = New System.Windows.Forms.CheckBox
        Me.Check10 = New System.Windows.Forms.CheckBox
        Me.Check9 = New System.Windows.Forms.CheckBox
        Me.Check8 = New System.Windows.Forms.CheckBox
        Me.Check7 = New System.Windows.Forms.CheckBox
        Me.Check6 = New System.Windows.Forms.CheckBox
        Me.Check5 = New System.Windows.Forms.CheckBox
        Me.Check4 = New System.Windows.Forms.CheckBox
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.Check2 = New System.Windows.Forms.CheckBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.CheckAll = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ComboBoxGDCD = New System.Windows.Forms.ComboBox
        Me.ComboBoxGDCC = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBoxGDNL = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ButtonClose = New System.Windows.Forms.Button
        Me.ButtonExame = New System.Windows.Forms.Button
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.ComboDataType)
        Me.GroupBox4.Controls.Add(Me.ButtonClearAll)
        Me.GroupBox4.Controls.Add(Me.ButtonAddAll)
        Me.GroupBox4.Controls.Add(Me.ListBoxSelect)
        Me.GroupBox4.Controls.Add(Me.ListBoxAll)
        Me.GroupBox4.Controls.Add(Me.ButtonOpenFile)
        Me.GroupBox4.Controls.Add(Me.TextBoxFile)
        Me.GroupBox4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(454, 67)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "打开目标数据库"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(14, 419)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(221, 12)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "选择打开的入库数据库文件排水管道类型"
        '
        'ComboDataType
        '
        Me.ComboDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDataType.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboDataType.ForeColor = System.Drawing.Color.Black
        Me.ComboDataType.FormattingEnabled = True
        Me.ComboDataType.Location = New System.Drawing.Point(246, 416)
        Me.ComboDataType.Name = "ComboDataType"
        Me.ComboDataType.Size = New System.Drawing.Size(190, 20)
        Me.ComboDataType.TabIndex = 21
        '
        'ButtonClearAll
        '
        Me.ButtonClearAll.Location = New System.Drawing.Point(207, 149)
        Me.ButtonClearAll.Name = "ButtonClearAll"
        Me.ButtonClearAll.Size = New System.Drawing.Size(28, 24)
        Me.ButtonClearAll.TabIndex = 20
        Me.ButtonClearAll.Tag = ""
        Me.ButtonClearAll.Text = "<<"
        Me.ButtonClearAll.UseVisualStyleBackColor = True
        '
        'ButtonAddAll
        '
        Me.ButtonAddAll.Location = New System.Drawing.Point(207, 121)
        Me.ButtonAddAll.Name = "ButtonAddAll"
        Me.ButtonAddAll.Size = New System.Drawing.Size(28, 24)
        Me.ButtonAddAll.TabIndex = 19
        Me.ButtonAddAll.Tag = ""
        Me.ButtonAddAll.Text = ">>"
        Me.ButtonAddAll.UseVisualStyleBackColor = True
        '
        'ListBoxSelect
        '
        Me.ListBoxSelect.FormattingEnabled = True
        Me.ListBoxSelect.ItemHeight = 12
        Me.ListBoxSelect.Location = New System.Drawing.Point(241, 117)
        Me.ListBoxSelect.Name = "ListBoxSelect"
        Me.ListBoxSelect.Size = New System.Drawing.Size(190, 352)
        Me.ListBoxSelect.TabIndex = 18
        '
        'ListBoxAll
        '
        Me.ListBoxAll.FormattingEnabled = True
        Me.ListBoxAll.ItemHeight = 12
        Me.ListBoxAll.Location = New System.Drawing.Point(6, 121)
        Me.ListBoxAll.Name = "ListBoxAll"
        Me.ListBoxAll.Size = New System.Drawing.Size(190, 352)
        Me.ListBoxAll.TabIndex = 17
        '
        'ButtonOpenFile
        '
        Me.ButtonOpenFile.Location = New System.Drawing.Point(408, 28)
        Me.ButtonOpenFile.Name = "ButtonOpenFile"
        Me.ButtonOpenFile.Size = New System.Drawing.Size(28, 24)
        Me.ButtonOpenFile.TabIndex = 16
        Me.ButtonOpenFile.Tag = ""
        Me.ButtonOpenFile.Text = ".."
        Me.ButtonOpenFile.UseVisualStyleBackColor = True
        '
        'TextBoxFile
        '
        Me.TextBoxFile.Location = New System.Drawing.Point(16, 28)
        Me.TextBoxFile.Name = "TextBoxFile"
        Me.TextBoxFile.Size = New System.Drawing.Size(391, 21)
        Me.TextBoxFile.TabIndex = 15
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Check12)
        Me.GroupBox3.Controls.Add(Me.Check11)
        Me.GroupBox3.Controls.Add(Me.Check10)
        Me.GroupBox3.Controls.Add(Me.Check9)
        Me.GroupBox3.Controls.Add(Me.Check8)
        Me.GroupBox3.Controls.Add(Me.Check7)
        Me.GroupBox3.Controls.Add(Me.Check6)
        Me.GroupBox3.Controls.Add(Me.Check5)
        Me.GroupBox3.Controls.Add(Me.Check4)
        Me.GroupBox3.Controls.Add(Me.Check3)
        Me.GroupBox3.Controls.Add(Me.Check2)
        Me.GroupBox3.Controls.Add(Me.Check1)
        Me.GroupBox3.Controls.Add(Me.CheckAll)
        Me.GroupBox3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(734, 25)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 460)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "检查项目"
        '
        'Check12
        '
        Me.Check12.AutoSize = True
        Me.Check12.Checked = True
        Me.Check12.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check12.Location = New System.Drawing.Point(59, 418)
        Me.Check12.Name = "Check12"
        Me.Check12.Size = New System.Drawing.Size(186, 16)
        Me.Check12.TabIndex = 14
        Me.Check12.Text = "12.检查重复点、线和孤立管段"
        Me.Check12.UseVisualStyleBackColor = True
        '
        'Check11
        '
        Me.Check11.AutoSize = True
        Me.Check11.Checked = True
        Me.Check11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check11.Location = New System.Drawing.Point(59, 386)
        Me.Check11.Name = "Check11"
        Me.Check11.Size = New System.Drawing.Size(174, 16)
        Me.Check11.TabIndex = 13
        Me.Check11.Text = "11.检查雨水分区名称及编码"
        Me.Check11.UseVisualStyleBackColor = True
        '
        'Check10
        '
        Me.Check10.AutoSize = True
        Me.Check10.Checked = True
        Me.Check10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check10.Location = New System.Drawing.Point(59, 354)
        Me.Check10.Name = "Check10"
        Me.Check10.Size = New System.Drawing.Size(174, 16)
        Me.Check10.TabIndex = 12
        Me.Check10.Text = "10.检查污水分区名称及编码"
        Me.Check10.UseVisualStyleBackColor = True
        '
        'Check9
        '
        Me.Check9.AutoSize = True
        Me.Check9.Checked = True
        Me.Check9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check9.Location = New System.Drawing.Point(59, 322)
        Me.Check9.Name = "Check9"
        Me.Check9.Size = New System.Drawing.Size(192, 16)
        Me.Check9.TabIndex = 11
        Me.Check9.Text = "9.检查排水管线（点）对象编码"
        Me.Check9.UseVisualStyleBackColor = True
        '
        'Check8
        '
        Me.Check8.AutoSize = True
        Me.Check8.Checked = True
        Me.Check8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check8.Location = New System.Drawing.Point(59, 290)
        Me.Check8.Name = "Check8"
        Me.Check8.Size = New System.Drawing.Size(156, 16)
        Me.Check8.TabIndex = 10
        Me.Check8.Text = "8.检查街道行政区划代码"
        Me.Check8.UseVisualStyleBackColor = True
        '
        'Check7
        '
        Me.Check7.AutoSize = True
        Me.Check7.Checked = True
        Me.Check7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check7.Location = New System.Drawing.Point(59, 258)
        Me.Check7.Name = "Check7"
        Me.Check7.Size = New System.Drawing.Size(204, 16)
        Me.Check7.TabIndex = 7
        Me.Check7.Text = "7.检查排水字段填写不规范的记录"
        Me.Check7.UseVisualStyleBackColor = True
        '
        'Check6
        '
        Me.Check6.AutoSize = True
        Me.Check6.Checked = True
        Me.Check6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check6.Location = New System.Drawing.Point(59, 226)
        Me.Check6.Name = "Check6"
        Me.Check6.Size = New System.Drawing.Size(204, 16)
        Me.Check6.TabIndex = 6
        Me.Check6.Text = "6.检查排水管道流向不合理的记录"
        Me.Check6.UseVisualStyleBackColor = True
        '
        'Check5
        '
        Me.Check5.AutoSize = True
        Me.Check5.Checked = True
        Me.Check5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check5.Location = New System.Drawing.Point(59, 194)
        Me.Check5.Name = "Check5"
        Me.Check5.Size = New System.Drawing.Size(204, 16)
        Me.Check5.TabIndex = 5
        Me.Check5.Text = "5.检查排水管段超长、超短的记录"
        Me.Check5.UseVisualStyleBackColor = True
        '
        'Check4
        '
        Me.Check4.AutoSize = True
        Me.Check4.Checked = True
        Me.Check4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check4.Location = New System.Drawing.Point(59, 162)
        Me.Check4.Name = "Check4"
        Me.Check4.Size = New System.Drawing.Size(198, 16)
        Me.Check4.TabIndex = 4
        Me.Check4.Text = "4.检查排水管段逆流/倒坡的记录"
        Me.Check4.UseVisualStyleBackColor = True
        '
        'Check3
        '
        Me.Check3.AutoSize = True
        Me.Check3.Checked = True
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Location = New System.Drawing.Point(59, 130)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(288, 16)
        Me.Check3.TabIndex = 3
        Me.Check3.Text = "3.检查排水编码（包含：排水管点、线、面编码）"
        Me.Check3.UseVisualStyleBackColor = True
        '
        'Check2
        '
        Me.Check2.AutoSize = True
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Location = New System.Drawing.Point(59, 98)
        Me.Check2.Name = "Check2"
        Me.Check2.Size = New System.Drawing.Size(144, 16)
        Me.Check2.TabIndex = 2
        Me.Check2.Text = "2.检查数据库必填字段"
        Me.Check2.UseVisualStyleBackColor = True
        '
        'Check1
        '
        Me.Check1.AutoSize = True
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Location = New System.Drawing.Point(59, 66)
        Me.Check1.Name = "Check1"
        Me.Check1.Size = New System.Drawing.Size(132, 16)
        Me.Check1.TabIndex = 1
        Me.Check1.Text = "1.检查数据库表结构"
        Me.Check1.UseVisualStyleBackColor = True
        '
        'CheckAll
        '
        Me.CheckAll.AutoSize = True
        Me.CheckAll.Checked = True
        Me.CheckAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckAll.Location = New System.Drawing.Point(25, 33)
        Me.CheckAll.Name = "CheckAll"
        Me.CheckAll.Size = New System.Drawing.Size(48, 16)
        Me.CheckAll.TabIndex = 0
        Me.CheckAll.Text = "全选"
        Me.CheckAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBoxGDCD)
        Me.GroupBox2.Controls.Add(Me.ComboBoxGDCC)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.ComboBoxGDNL)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(953, 286)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(161, 138)
        Me.GroupBox2.TabIndex = 17
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "设置检查参数"
        '
        'ComboBoxGDCD
        '
        Me.ComboBoxGDCD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGDCD.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBoxGDCD.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxGDCD.FormattingEnabled = True
        Me.ComboBoxGDCD.Location = New System.Drawing.Point(89, 97)
        Me.ComboBoxGDCD.Name = "ComboBoxGDCD"
        Me.ComboBoxGDCD.Size = New System.Drawing.Size(61, 22)
        Me.ComboBoxGDCD.TabIndex = 15
        '
        'ComboBoxGDCC
        '
        Me.ComboBoxGDCC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGDCC.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBoxGDCC.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxGDCC.FormattingEnabled = True
        Me.ComboBoxGDCC.Location = New System.Drawing.Point(89, 66)
        Me.ComboBoxGDCC.Name = "ComboBoxGDCC"
        Me.ComboBoxGDCC.Size = New System.Drawing.Size(61, 22)
        Me.ComboBoxGDCC.TabIndex = 14
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(18, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 12)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "超短范围≤"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "超长范围≥"
        '
        'ComboBoxGDNL
        '
        Me.ComboBoxGDNL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGDNL.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ComboBoxGDNL.ForeColor = System.Drawing.Color.Black
        Me.ComboBoxGDNL.FormattingEnabled = True
        Me.ComboBoxGDNL.Location = New System.Drawing.Point(89, 36)
        Me.ComboBoxGDNL.Name = "ComboBoxGDNL"
        Me.ComboBoxGDNL.Size = New System.Drawing.Size(61, 22)
        Me.ComboBoxGDNL.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "倒坡差值≥"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonClose)
        Me.GroupBox1.Controls.Add(Me.ButtonExame)
        Me.GroupBox1.Location = New System.Drawing.Point(488, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(165, 163)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        '
        'ButtonClose
        '
        Me.ButtonClose.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonClose.ForeColor = System.Drawing.Color.Black
        Me.ButtonClose.Location = New System.Drawing.Point(24, 88)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(119, 57)
        Me.ButtonClose.TabIndex = 1
        Me.ButtonClose.Text = "退出"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'ButtonExame
        '
        Me.ButtonExame.Enabled = False
        Me.ButtonExame.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonExame.ForeColor = System.Drawing.Color.Black
        Me.ButtonExame.Location = New System.Drawing.Point(24, 28)
        Me.ButtonExame.Name = "ButtonExame"
        Me.ButtonExame.Size = New System.Drawing.Size(119, 54)
        Me.ButtonExame.TabIndex = 0
        Me.ButtonExame.Text = "开始检查"
        Me.ButtonExame.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 196)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(672, 30)
        Me.StatusStrip1.TabIndex = 18
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(72, 25)
        Me.ToolStripStatusLabel1.Text = "命令提示："
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.AutoSize = False
        Me.ToolStripStatusLabel2.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(530, 25)
        Me.ToolStripStatusLabel2.Text = "运行命令..."
        Me.ToolStripStatusLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "Access 数据库|*.mdb"
        '
        'frmExamenew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 226)
        Me.ControlBox = False
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Name = "frmExamenew"
        Me.Text = "存量设施数据检查"
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
