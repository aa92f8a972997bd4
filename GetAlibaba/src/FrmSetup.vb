Imports System.Data.OleDb
Imports System.Xml
''' <summary>
''' 主窗口：任务列表（Tag 为任务文件），查看所选任务的数据，并打开各个功能窗口。
''' </summary>
Public Class FrmSetup
    '定时器启动后的秒数
    Public TT_n As Integer

    ''' <summary>
    ''' LoadMain is called before SoftIcoTrue is read for the tray icon.
    ''' </summary>
    Private Sub FrmSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadMain()
        Notifyicon.Icon = Me.Icon
        Notifyicon.Visible = SoftIcoTrue
        LoadTaskList()
    End Sub

    ''' <summary>
    ''' 列出 Task 目录中的任务，各列的顺序与 FrmTaskAdd 新建任务时相同。
    ''' </summary>
    Private Sub LoadTaskList()
        ' Each *.xml file in the Task folder under the startup path becomes one row. An error in
        ' one file is caught inside the loop, so the other files still load.
        For Each TaskFile As String In IO.Directory.GetFiles(Application.StartupPath & "\Task", "*.xml")
            Try
                Dim TaskDoc As New XmlDocument
                TaskDoc.Load(TaskFile)
                ' A missing child element gives Nothing here, and the next InnerText call then
                ' throws. The Catch reports that in Txtbar, which keeps only the last bad file's
                ' name.
                Dim Task As XmlElement = TaskDoc("Task")
                Dim GetCo As String
                ' CBool accepts "True" or "False" in any case. Any other text throws and is
                ' reported like any other bad file.
                If CBool(Task("IfGetCompanyInfo").InnerText) Then
                    GetCo = "是"
                Else
                    GetCo = "否"
                End If
                Dim L_Item As ListViewItem = Lv_List.Items.Add(Task("TaskName").InnerText, 0)
                ' Column layout: 0 is the name, 1 AllNum, 2 FinishNum, 3 Plan, 4 LossTime, 5 the
                ' 是/否 text, 6 ItemContext, 7 DbPath, 8 SoUrl and 9 the raw IfGetCompanyInfo. The
                ' other handlers read SubItems(7) as the database path.
                L_Item.SubItems.AddRange(New String() {Task("AllNum").InnerText, Task("FinishNum").InnerText, Task("Plan").InnerText, Task("LossTime").InnerText, GetCo, Task("ItemContext").InnerText, Task("DbPath").InnerText})
                L_Item.SubItems.Add(Task("SoUrl").InnerText)
                L_Item.SubItems.Add(Task("IfGetCompanyInfo").InnerText)
                ' The Tag is written as the other forms write it, so they find the task by it.
                L_Item.Tag = Application.StartupPath & "\Task\" & IO.Path.GetFileName(TaskFile)
            Catch ex As Exception
                Txtbar.Text = "任务文件出错：" & TaskFile
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 返回所选任务，没有选择时提示并返回 Nothing。
    ''' </summary>
    Private Function SelectedTask() As ListViewItem
        ' With several rows selected, only the first one is used.
        If Lv_List.SelectedItems.Count = 0 Then
            MessageBox.Show("请先在列表中选择任务！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If
        Return Lv_List.SelectedItems(0)
    End Function

    Private Sub Tsb_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_New.Click
        FrmTask.Show()
        FrmTask.Owner = Me
    End Sub

    Private Sub Tsb_Login_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_Login.Click
        FrmIE.Show()
        FrmIE.Owner = Me
    End Sub

    Private Sub Tsb_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_View.Click
        Dim Task As ListViewItem = SelectedTask()
        If Task Is Nothing Then Exit Sub
        Try
            ' SubItems(7) holds the task's DbPath, so the database file named in the task XML is
            ' opened.
            Dim conn As New OleDbConnection("Provider = Microsoft.Jet.OLEDB.4.0;Data Source =" & Task.SubItems(7).Text)
            conn.Open()
            Dim ds As New DataSet
            Dim da As New OleDbDataAdapter("select * from [DataList]", conn)
            da.Fill(ds, "DataList")
            conn.Close()
            conn.Dispose()
            ' Each view binds a new DataTable to the grid. Export therefore takes whatever task
            ' was viewed last, not the task selected now.
            DataGridView1.DataSource = ds.Tables("DataList")
            Txtbar.Text = Task.Text & " 共有 " & ds.Tables("DataList").Rows.Count & " 条数据"
        Catch ex As Exception
            MessageBox.Show("读取任务数据出错！" & ex.Message, "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Tsb_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_Export.Click
        Dim Frm As New FrmSaveData
        ' The grid itself is handed over, so the export sees the grid's current rows and columns.
        Frm.MyDataGridView = DataGridView1
        Frm.Show(Me)
    End Sub

    Private Sub Tsb_Email_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_Email.Click
        Dim Task As ListViewItem = SelectedTask()
        If Task Is Nothing Then Exit Sub
        ' The form's default instance is used, so one FrmSearchEmail2 is shared by every task. Its
        ' path is replaced here and read again only when its start button is clicked.
        FrmSearchEmail2.TaskDataFilePath = Task.SubItems(7).Text
        FrmSearchEmail2.Text = "填补邮箱 -- " & Task.Text
        FrmSearchEmail2.Show()
        FrmSearchEmail2.Owner = Me
    End Sub

    Private Sub Tsb_RegDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_RegDate.Click
        Dim Task As ListViewItem = SelectedTask()
        If Task Is Nothing Then Exit Sub
        Dim Frm As New FrmGetUserRegDate
        Frm.TaskName = Task.Text
        Frm.TaskDataFilePath = Task.SubItems(7).Text
        Frm.Show(Me)
    End Sub

    Private Sub Tsb_RegTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_RegTime.Click
        Dim Task As ListViewItem = SelectedTask()
        If Task Is Nothing Then Exit Sub
        Dim Frm As New FrmGetRegTime
        Frm.TaskDataFilePath = Task.SubItems(7).Text
        Frm.Show(Me)
    End Sub

    Private Sub Tsb_Timer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_Timer.Click
        Dim Frm As New FrmTimer
        For Each Task As ListViewItem In Lv_List.Items
            ' The Tag, the task file path, is copied so that FrmTimer can find each task.
            Frm.ListView1.Items.Add(Task.Text).Tag = Task.Tag
        Next
        Frm.Show(Me)
    End Sub

    Private Sub Tsb_System_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_System.Click
        Dim Frm As New FrmSystem
        Frm.Show(Me)
    End Sub

    Private Sub Tsb_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tsb_Exit.Click
        Me.Close()
    End Sub

    Private Sub Timer_TaskTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_TaskTime.Tick
        ' Adds one on each tick and is never reset in this form.
        TT_n = TT_n + 1
    End Sub
End Class
