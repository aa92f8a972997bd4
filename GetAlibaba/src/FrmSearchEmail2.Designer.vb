<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSearchEmail2
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.compart = New System.Windows.Forms.TextBox
        Me.Label_compart = New System.Windows.Forms.Label
        Me.MaxInt = New System.Windows.Forms.NumericUpDown
        Me.Label_MaxInt = New System.Windows.Forms.Label
        Me.SleepInt = New System.Windows.Forms.NumericUpDown
        Me.Label_SleepInt = New System.Windows.Forms.Label
        Me.IFSaveOne = New System.Windows.Forms.CheckBox
        Me.IfSearchBaidu = New System.Windows.Forms.CheckBox
        Me.IFSearchCom = New System.Windows.Forms.CheckBox
        Me.IFSearchLinkMan = New System.Windows.Forms.CheckBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TimerGo = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.MaxInt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SleepInt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(634, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = Global.GetAlibaba.My.Resources.Resources.player_play
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Text = "开始(&G)"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.Enabled = False
        Me.ToolStripButton2.Image = Global.GetAlibaba.My.Resources.Resources.player_stop
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Text = "停止(&S)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label_compart, Me.compart, Me.Label_MaxInt, Me.MaxInt, Me.Label_SleepInt, Me.SleepInt, Me.IFSaveOne, Me.IfSearchBaidu, Me.IFSearchCom, Me.IFSearchLinkMan})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(610, 120)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选项"
        '
        'Label_compart
        '
        Me.Label_compart.AutoSize = True
        Me.Label_compart.Location = New System.Drawing.Point(10, 24)
        Me.Label_compart.Name = "Label_compart"
        Me.Label_compart.Text = "邮箱分隔符："
        '
        'compart
        '
        Me.compart.Name = "compart"
        Me.compart.Location = New System.Drawing.Point(220, 20)
        Me.compart.Size = New System.Drawing.Size(60, 21)
        Me.compart.Text = ";"
        '
        'Label_MaxInt
        '
        Me.Label_MaxInt.AutoSize = True
        Me.Label_MaxInt.Location = New System.Drawing.Point(10, 48)
        Me.Label_MaxInt.Name = "Label_MaxInt"
        Me.Label_MaxInt.Text = "每个网站最多打开链接数(0为不限)："
        '
        'MaxInt
        '
        Me.MaxInt.Name = "MaxInt"
        Me.MaxInt.Location = New System.Drawing.Point(220, 44)
        Me.MaxInt.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MaxInt.Size = New System.Drawing.Size(60, 21)
        Me.MaxInt.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label_SleepInt
        '
        Me.Label_SleepInt.AutoSize = True
        Me.Label_SleepInt.Location = New System.Drawing.Point(10, 72)
        Me.Label_SleepInt.Name = "Label_SleepInt"
        Me.Label_SleepInt.Text = "每个会员完成后暂停秒数："
        '
        'SleepInt
        '
        Me.SleepInt.Name = "SleepInt"
        Me.SleepInt.Location = New System.Drawing.Point(220, 68)
        Me.SleepInt.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.SleepInt.Size = New System.Drawing.Size(60, 21)
        Me.SleepInt.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'IFSaveOne
        '
        Me.IFSaveOne.Name = "IFSaveOne"
        Me.IFSaveOne.AutoSize = True
        Me.IFSaveOne.Checked = True
        Me.IFSaveOne.Location = New System.Drawing.Point(320, 22)
        Me.IFSaveOne.Text = "保存找到的所有邮箱(不选只保存一个)"
        Me.IFSaveOne.UseVisualStyleBackColor = True
        '
        'IfSearchBaidu
        '
        Me.IfSearchBaidu.Name = "IfSearchBaidu"
        Me.IfSearchBaidu.AutoSize = True
        Me.IfSearchBaidu.Checked = False
        Me.IfSearchBaidu.Location = New System.Drawing.Point(320, 46)
        Me.IfSearchBaidu.Text = "企业网站找不到邮箱时到百度搜索"
        Me.IfSearchBaidu.UseVisualStyleBackColor = True
        '
        'IFSearchCom
        '
        Me.IFSearchCom.Name = "IFSearchCom"
        Me.IFSearchCom.AutoSize = True
        Me.IFSearchCom.Checked = True
        Me.IFSearchCom.Location = New System.Drawing.Point(320, 70)
        Me.IFSearchCom.Text = "百度搜索以公司名称为关键词"
        Me.IFSearchCom.UseVisualStyleBackColor = True
        '
        'IFSearchLinkMan
        '
        Me.IFSearchLinkMan.Name = "IFSearchLinkMan"
        Me.IFSearchLinkMan.AutoSize = True
        Me.IFSearchLinkMan.Checked = False
        Me.IFSearchLinkMan.Location = New System.Drawing.Point(320, 94)
        Me.IFSearchLinkMan.Text = "百度搜索以联系人姓名为关键词"
        Me.IFSearchLinkMan.UseVisualStyleBackColor = True
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(12, 154)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(610, 180)
        Me.ListView1.TabIndex = 2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "公司名称"
        Me.ColumnHeader1.Width = 250
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "邮箱"
        Me.ColumnHeader2.Width = 330
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 340)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(610, 110)
        Me.TextBox1.TabIndex = 3
        '
        'TimerGo
        '
        Me.TimerGo.Interval = 500
        '
        'FrmSearchEmail2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(634, 462)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FrmSearchEmail2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "填补邮箱"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.MaxInt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SleepInt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents compart As System.Windows.Forms.TextBox
    Friend WithEvents Label_compart As System.Windows.Forms.Label
    Friend WithEvents MaxInt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_MaxInt As System.Windows.Forms.Label
    Friend WithEvents SleepInt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label_SleepInt As System.Windows.Forms.Label
    Friend WithEvents IFSaveOne As System.Windows.Forms.CheckBox
    Friend WithEvents IfSearchBaidu As System.Windows.Forms.CheckBox
    Friend WithEvents IFSearchCom As System.Windows.Forms.CheckBox
    Friend WithEvents IFSearchLinkMan As System.Windows.Forms.CheckBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TimerGo As System.Windows.Forms.Timer
End Class
