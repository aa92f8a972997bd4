<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSetup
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
        Me.Tsb_New = New System.Windows.Forms.ToolStripButton
        Me.Tsb_Login = New System.Windows.Forms.ToolStripButton
        Me.Tsb_View = New System.Windows.Forms.ToolStripButton
        Me.Tsb_Export = New System.Windows.Forms.ToolStripButton
        Me.Tsb_Email = New System.Windows.Forms.ToolStripButton
        Me.Tsb_RegDate = New System.Windows.Forms.ToolStripButton
        Me.Tsb_RegTime = New System.Windows.Forms.ToolStripButton
        Me.Tsb_Timer = New System.Windows.Forms.ToolStripButton
        Me.Tsb_System = New System.Windows.Forms.ToolStripButton
        Me.Tsb_Exit = New System.Windows.Forms.ToolStripButton
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Lv_List = New System.Windows.Forms.ListView
        Me.C_Name = New System.Windows.Forms.ColumnHeader
        Me.C_AllNum = New System.Windows.Forms.ColumnHeader
        Me.C_FinishNum = New System.Windows.Forms.ColumnHeader
        Me.C_Plan = New System.Windows.Forms.ColumnHeader
        Me.C_LossTime = New System.Windows.Forms.ColumnHeader
        Me.C_GetCo = New System.Windows.Forms.ColumnHeader
        Me.C_ItemContext = New System.Windows.Forms.ColumnHeader
        Me.C_DbPath = New System.Windows.Forms.ColumnHeader
        Me.C_SoUrl = New System.Windows.Forms.ColumnHeader
        Me.C_IfGetCo = New System.Windows.Forms.ColumnHeader
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.Txtbar = New System.Windows.Forms.ToolStripStatusLabel
        Me.Notifyicon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.Timer_TaskTime = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsb_New, Me.Tsb_Login, Me.Tsb_View, Me.Tsb_Export, Me.Tsb_Email, Me.Tsb_RegDate, Me.Tsb_RegTime, Me.Tsb_Timer, Me.Tsb_System, Me.Tsb_Exit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(884, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'Tsb_New
        '
        Me.Tsb_New.Image = Global.GetAlibaba.My.Resources.Resources._new
        Me.Tsb_New.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_New.Name = "Tsb_New"
        Me.Tsb_New.Text = "新建任务(&N)"
        '
        'Tsb_Login
        '
        Me.Tsb_Login.Image = Global.GetAlibaba.My.Resources.Resources.browser
        Me.Tsb_Login.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_Login.Name = "Tsb_Login"
        Me.Tsb_Login.Text = "登录网站(&L)"
        '
        'Tsb_View
        '
        Me.Tsb_View.Image = Global.GetAlibaba.My.Resources.Resources.table_edit
        Me.Tsb_View.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_View.Name = "Tsb_View"
        Me.Tsb_View.Text = "查看数据(&V)"
        '
        'Tsb_Export
        '
        Me.Tsb_Export.Image = Global.GetAlibaba.My.Resources.Resources.page_white_excel
        Me.Tsb_Export.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_Export.Name = "Tsb_Export"
        Me.Tsb_Export.Text = "导出数据(&E)"
        '
        'Tsb_Email
        '
        Me.Tsb_Email.Image = Global.GetAlibaba.My.Resources.Resources.email_go
        Me.Tsb_Email.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_Email.Name = "Tsb_Email"
        Me.Tsb_Email.Text = "填补邮箱(&M)"
        '
        'Tsb_RegDate
        '
        Me.Tsb_RegDate.Image = Global.GetAlibaba.My.Resources.Resources.history
        Me.Tsb_RegDate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_RegDate.Name = "Tsb_RegDate"
        Me.Tsb_RegDate.Text = "填补成立日期(&D)"
        '
        'Tsb_RegTime
        '
        Me.Tsb_RegTime.Image = Global.GetAlibaba.My.Resources.Resources.identity
        Me.Tsb_RegTime.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_RegTime.Name = "Tsb_RegTime"
        Me.Tsb_RegTime.Text = "会员档案(&R)"
        '
        'Tsb_Timer
        '
        Me.Tsb_Timer.Image = Global.GetAlibaba.My.Resources.Resources.等待
        Me.Tsb_Timer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_Timer.Name = "Tsb_Timer"
        Me.Tsb_Timer.Text = "定时器(&T)"
        '
        'Tsb_System
        '
        Me.Tsb_System.Image = Global.GetAlibaba.My.Resources.Resources.选项
        Me.Tsb_System.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_System.Name = "Tsb_System"
        Me.Tsb_System.Text = "选项(&O)"
        '
        'Tsb_Exit
        '
        Me.Tsb_Exit.Image = Global.GetAlibaba.My.Resources.Resources._exit
        Me.Tsb_Exit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Tsb_Exit.Name = "Tsb_Exit"
        Me.Tsb_Exit.Text = "退出(&X)"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Lv_List)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(884, 515)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.TabIndex = 1
        '
        'Lv_List
        '
        Me.Lv_List.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.C_Name, Me.C_AllNum, Me.C_FinishNum, Me.C_Plan, Me.C_LossTime, Me.C_GetCo, Me.C_ItemContext, Me.C_DbPath, Me.C_SoUrl, Me.C_IfGetCo})
        Me.Lv_List.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lv_List.FullRowSelect = True
        Me.Lv_List.GridLines = True
        Me.Lv_List.HideSelection = False
        Me.Lv_List.Location = New System.Drawing.Point(0, 0)
        Me.Lv_List.MultiSelect = False
        Me.Lv_List.Name = "Lv_List"
        Me.Lv_List.Size = New System.Drawing.Size(884, 200)
        Me.Lv_List.TabIndex = 0
        Me.Lv_List.UseCompatibleStateImageBehavior = False
        Me.Lv_List.View = System.Windows.Forms.View.Details
        '
        'C_Name
        '
        Me.C_Name.Text = "任务名称"
        Me.C_Name.Width = 120
        '
        'C_AllNum
        '
        Me.C_AllNum.Text = "总数"
        Me.C_AllNum.Width = 60
        '
        'C_FinishNum
        '
        Me.C_FinishNum.Text = "已采集"
        Me.C_FinishNum.Width = 60
        '
        'C_Plan
        '
        Me.C_Plan.Text = "进度"
        Me.C_Plan.Width = 50
        '
        'C_LossTime
        '
        Me.C_LossTime.Text = "用时"
        Me.C_LossTime.Width = 70
        '
        'C_GetCo
        '
        Me.C_GetCo.Text = "公司介绍"
        Me.C_GetCo.Width = 60
        '
        'C_ItemContext
        '
        Me.C_ItemContext.Text = "备注"
        Me.C_ItemContext.Width = 200
        '
        'C_DbPath
        '
        Me.C_DbPath.Text = "数据库"
        Me.C_DbPath.Width = 150
        '
        'C_SoUrl
        '
        Me.C_SoUrl.Text = "搜索网址"
        Me.C_SoUrl.Width = 150
        '
        'C_IfGetCo
        '
        Me.C_IfGetCo.Text = "公司介绍标志"
        Me.C_IfGetCo.Width = 0
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(884, 311)
        Me.DataGridView1.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Txtbar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 540)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(884, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'Txtbar
        '
        Me.Txtbar.Name = "Txtbar"
        Me.Txtbar.Size = New System.Drawing.Size(29, 17)
        Me.Txtbar.Text = "就绪"
        '
        'Notifyicon
        '
        Me.Notifyicon.Text = "阿里巴巴会员信息采集软件"
        '
        'Timer_TaskTime
        '
        Me.Timer_TaskTime.Interval = 1000
        '
        'FrmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 562)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "FrmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "阿里巴巴会员信息采集软件(中国站)"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Tsb_New As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_Login As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_View As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_Export As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_Email As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_RegDate As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_RegTime As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_Timer As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_System As System.Windows.Forms.ToolStripButton
    Friend WithEvents Tsb_Exit As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Lv_List As System.Windows.Forms.ListView
    Friend WithEvents C_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_AllNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_FinishNum As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_Plan As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_LossTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_GetCo As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_ItemContext As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_DbPath As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_SoUrl As System.Windows.Forms.ColumnHeader
    Friend WithEvents C_IfGetCo As System.Windows.Forms.ColumnHeader
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents Txtbar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Notifyicon As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer_TaskTime As System.Windows.Forms.Timer
End Class
