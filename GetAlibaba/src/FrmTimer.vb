' Lets the user choose which tasks run on a schedule and set the timing options, then saves the
' choice to an XML file and can restart the task timer on another form. Tasks sit in two list
' views, ListView1 holding those not chosen and ListView2 those chosen, and each item carries its
' file path in Tag. On load, the controls are filled from shared TT_ values, and saved tasks move
' from ListView1 to ListView2. Saving stops the timer on FrmSetup, rewrites the file from the
' controls and calls LoadTaskTimes; it enables the timer again only when CheckBox1 is checked.
Imports System.Xml
Public Class FrmTimer
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub FrmTimer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadXml()
    End Sub
    Private Sub ListBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        List1to2()
    End Sub
    Private Sub ListBox2_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        List2to1()
    End Sub
    ''' <summary>
    ''' Moves the first selected item of ListView2 back to ListView1, carrying its Tag so the file
    ''' path stays paired with the task name; with nothing selected it does nothing.
    ''' </summary>
    Private Sub List2to1()
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        Dim index As Short = ListView2.SelectedItems(0).Index
        Dim Name As System.Windows.Forms.ListViewItem = ListView1.Items.Add(ListView2.Items(index).Text)
        Name.Tag = ListView2.Items(index).Tag
        ListView2.Items(index).Remove()
    End Sub
    ''' <summary>
    ''' Mirror of List2to1: moves the first selected ListView1 item, with its Tag, into ListView2.
    ''' </summary>
    Private Sub List1to2()
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim index As Integer = ListView1.SelectedItems(0).Index
        Dim Name As System.Windows.Forms.ListViewItem = ListView2.Items.Add(ListView1.Items(index).Text)
        Name.Tag = ListView1.Items(index).Tag
        ListView1.Items(index).Remove()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        List1to2()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        List2to1()
    End Sub

    Private Sub TimesRun_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimesRun.CheckedChanged
        ' The day and time pickers can be edited only while timed running is checked.
        DateTime_Day.Enabled = TimesRun.Checked
        DateTime_Hours.Enabled = TimesRun.Checked
        DateTime_Minutes.Enabled = TimesRun.Checked
        DateTime_Seconds.Enabled = TimesRun.Checked
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        List1to2()
    End Sub

    Private Sub ListView2_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseDoubleClick
        List2to1()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        On Error Resume Next
        ' The timer is stopped before the file is rewritten, and it stays stopped unless the save
        ' succeeds with CheckBox1 checked.
        If FrmSetup.Timer_TaskTime.Enabled = True Then
            FrmSetup.Timer_TaskTime.Enabled = False
        End If

        Dim Sys_Xnl As XmlElement
        Dim SYSTEM_DateTime_Day As XmlElement
        Dim SYSTEM_DateTime_Hours As XmlElement
        Dim SYSTEM_DateTime_Minutes As XmlElement
        Dim SYSTEM_DateTime_Seconds As XmlElement
        Dim SYSTEM_TimesRun As XmlElement
        Dim SYSTEM_IFReturn As XmlElement
        Dim SYSTEM_IFShowDown As XmlElement
        '*************************************************
        'XML为 TaskTimesList.xml
        '*************************************************
        Dim SYSDoc As New XmlDocument
        SYSDoc.Load(TaskTimesListFilePath)
        Sys_Xnl = SYSDoc.SelectSingleNode("Root")
        ' RemoveAll clears every child and attribute of Root, so the saved file holds only what
        ' the form shows now and no earlier entries.
        Sys_Xnl.RemoveAll()
        '********************************************
        '执行时间
        '********************************************
        SYSTEM_TimesRun = SYSDoc.CreateElement("TimesRun")
        ' The Boolean is turned into text, so the element holds "True" or "False".
        SYSTEM_TimesRun.InnerText = TimesRun.Checked '是否定时执行
        '********************************************
        '逐一执行任务
        '********************************************
        SYSTEM_IFReturn = SYSDoc.CreateElement("IFReturn")
        SYSTEM_IFReturn.InnerText = IFReturn.Checked
        '********************************************
        '任务完成后自动关机
        '********************************************
        SYSTEM_IFShowDown = SYSDoc.CreateElement("IfShowDown")
        SYSTEM_IFShowDown.InnerText = IfShowDown.Checked
        '********************************************
        '执行天数***********************************
        SYSTEM_DateTime_Day = SYSDoc.CreateElement("DateTime_Day")
        ' The day is stored as a long date string, not as a DateTime value.
        SYSTEM_DateTime_Day.InnerText = FormatDateTime(DateTime_Day.Value, vbLongDate) '定时需执行任务计时设置天数
        '********************************************
        '执行小时数*********************************
        SYSTEM_DateTime_Hours = SYSDoc.CreateElement("DateTime_Hours")
        SYSTEM_DateTime_Hours.InnerText = DateTime_Hours.Value '定时需执行任务计时设置小时数
        '********************************************
        '执行分钟数*********************************
        SYSTEM_DateTime_Minutes = SYSDoc.CreateElement("DateTime_Minutes")
        SYSTEM_DateTime_Minutes.InnerText = DateTime_Minutes.Value '定时需执行任务计时设置分钟数
        '********************************************
        '执行秒数*********************************
        SYSTEM_DateTime_Seconds = SYSDoc.CreateElement("DateTime_Seconds")
        SYSTEM_DateTime_Seconds.InnerText = DateTime_Seconds.Value '定时需执行任务计时设置秒数
        ' Root receives the seven settings in a fixed order, followed by one Task element per
        ' chosen task.
        Sys_Xnl.AppendChild(SYSTEM_TimesRun)
        Sys_Xnl.AppendChild(SYSTEM_IFReturn)
        Sys_Xnl.AppendChild(SYSTEM_IFShowDown)
        Sys_Xnl.AppendChild(SYSTEM_DateTime_Day)
        Sys_Xnl.AppendChild(SYSTEM_DateTime_Hours)
        Sys_Xnl.AppendChild(SYSTEM_DateTime_Minutes)
        Sys_Xnl.AppendChild(SYSTEM_DateTime_Seconds)

        '************************************************
        '定时执行任务开始***************************
        '************************************************
        For i As Short = 0 To ListView2.Items.Count - 1
            Dim Dos_Xnl As XmlElement
            Dim FilePath As XmlElement
            Dim TaskName As XmlElement
            Dos_Xnl = SYSDoc.CreateElement("Task")
            TaskName = SYSDoc.CreateElement("TaskName")
            TaskName.InnerText = ListView2.Items.Item(i).Text
            FilePath = SYSDoc.CreateElement("TaskFilePath")
            FilePath.InnerText = ListView2.Items(i).Tag
            Dos_Xnl.AppendChild(TaskName)
            Dos_Xnl.AppendChild(FilePath)
            Sys_Xnl.AppendChild(Dos_Xnl)
        Next i
        '************************************************
        '定时执行文件列表结束***************************
        '************************************************
        SYSDoc.AppendChild(Sys_Xnl)
        SYSDoc.Save(TaskTimesListFilePath)
        ' A task times file that would not load or save leaves Err set: nothing was saved.
        If Err.Number <> 0 Then
            MessageBox.Show("信息保存失败！" & Err.Description, "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        SYSDoc = Nothing '清理实例过的
        ' LoadTaskTimes runs only after a successful save, so it works from the file just written.
        Call LoadTaskTimes()
        If CheckBox1.Checked = True Then
            TT_True = True
            ' FrmSetup.TT_n is set back to zero before the timer is enabled again.
            FrmSetup.TT_n = 0
            FrmSetup.Timer_TaskTime.Enabled = True
            MessageBox.Show("信息保存成功" & vbNewLine & "任务定时器已经在运行!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' With CheckBox1 unchecked, TT_True is cleared and the timer stopped above is left
            ' off.
            TT_True = False
            MessageBox.Show("信息保存成功!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Fills the controls from the shared TT_ values rather than by reading the file; errors are
    ''' skipped so that any setting that fails to apply leaves that control at its default.
    ''' </summary>
    Private Sub LoadXml()
        On Error Resume Next
        Application.DoEvents()
        TimesRun.Checked = TT_TimesRun
        IFReturn.Checked = TT_IFReturn
        IfShowDown.Checked = TT_IfShowDown
        DateTime_Day.Value = TT_DateTime_Day
        DateTime_Hours.Value = TT_DateTime_Hours
        DateTime_Minutes.Value = TT_DateTime_Minutes
        DateTime_Seconds.Value = TT_DateTime_Seconds
        ' Each node is expected to have TaskName and TaskFilePath children, matching the Task
        ' layout that Button4_Click writes.
        Dim node As System.Xml.XmlNodeList = TT_InfoList_Xnl
        For i As Short = 0 To node.Count - 1
            Dim taskName As String = node.Item(i)("TaskName").InnerText
            Dim path As String = node.Item(i)("TaskFilePath").InnerText
            Dim Name2 As System.Windows.Forms.ListViewItem = ListView2.Items.Add(taskName)
            Name2.Tag = path
            ' A task whose path matches a ListView1 item's Tag is removed from ListView1, so a
            ' saved task does not appear in both lists.
            For j As Short = 0 To ListView1.Items.Count - 1
                If path = ListView1.Items(j).Tag Then ListView1.Items(j).Remove()
            Next j
        Next i
    End Sub
End Class
