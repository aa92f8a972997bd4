Imports System.Xml
Imports GetAlibaba

''' <summary>
''' The program's start and the dialogs of its main window, each run from the program's start.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Writes a task file as FrmTaskAdd writes it.
    ''' </summary>
    Public Shared Sub WriteTask(ByVal Dir As String, ByVal Name As String, ByVal AllNum As Integer)
        ' File.WriteAllText creates no folders, so Dir must already hold a Task folder. Name goes
        ' into the XML without escaping, so it must contain no markup characters. DbPath is joined
        ' with backslashes because Start expects that exact form back in the list.
        File.WriteAllText(Path.Combine(Dir, "Task", Name & ".xml"),
            "<?xml version=""1.0""?><Task Version=""10.9""><SearchType>Co</SearchType><TaskName>" & Name & "</TaskName><AllNum>" & AllNum & "</AllNum>" &
            "<FinishNum>0</FinishNum><Plan>0</Plan><LossTime>00:00:00</LossTime><SoUrl>https://s.1688.com/x</SoUrl><ItemContext>" & Name & " 说明</ItemContext>" &
            "<IfGetCompanyInfo>False</IfGetCompanyInfo><TaskState>0</TaskState><PageNum>0</PageNum><InfoNum>0</InfoNum><GetTime>0</GetTime><GetEmail>0</GetEmail>" &
            "<DbPath>" & Dir & "\Data\" & Name & ".mdb</DbPath></Task>")
    End Sub

    <Fact>
    Public Sub StartShowsTheTrialTitleAndTheTasks()
        ' The second argument gets the app directory and seeds it before Start reads it: one task
        ' with AllNum 120 and a license file.
        AppRun.Check(AddressOf Start, Sub(Dir)
                                          WriteTask(Dir, "螺丝", 120)
                                          File.WriteAllText(Path.Combine(Dir, "GetAlibaba.License"), "企业版||someone||0123456789ABCDEF0123456789ABCDEF")
                                      End Sub)
    End Sub

    Private Shared Sub Start(ByVal App As AppRun)
        Assert.NotNull(App.Splash())
        Dim Main As FrmSetup = App.Main()
        ' A license file is present, yet the title still carries the trial mark and SoftRegTrue
        ' stays False, so that file alone does not register the program.
        Assert.Contains("[试用版]", App.UI(Function() Main.Text))
        Assert.False(SoftRegTrue)
        ' Reads the first row's sub-items in column order, so the next assertion pins both the
        ' values and the order of the columns.
        Dim Task As String() = App.UI(Function() (From Sub_Item As ListViewItem.ListViewSubItem In Main.Lv_List.Items(0).SubItems Select Sub_Item.Text).ToArray())
        ' The name, the count 120, the zeros and the time come straight from the task file written
        ' above. The description, database path and search URL follow in the order shown.
        Assert.Equal(New String() {"螺丝", "120", "0", "0", "00:00:00", "否", "螺丝 说明", App.Dir & "\Data\螺丝.mdb", "https://s.1688.com/x", "False"}, Task)
        ' The row's Tag keeps the full path of the task file it was loaded from.
        Assert.Equal(App.Dir & "\Task\螺丝.xml", App.UI(Function() CStr(Main.Lv_List.Items(0).Tag)))
    End Sub

    <Fact>
    Public Sub OptionsShowAndSaveTheSettings()
        AppRun.Check(AddressOf Options)
    End Sub

    Private Shared Sub Options(ByVal App As AppRun)
        Dim Main As FrmSetup = App.Main()
        App.UI(Sub() Main.Tsb_System.PerformClick())
        Dim Frm As FrmSystem = App.Window(Of FrmSystem)()
        ' No Config.xml was seeded, so these are the defaults the dialog shows: a 60 second
        ' timeout and two lines joined by CR LF.
        Assert.Equal(60D, App.UI(Function() Frm.Sys_HttpTimeout.Value))
        Assert.Equal("alibaba" & vbCrLf & "/athena/", App.UI(Function() Frm.TextBox1.Text))
        Assert.False(App.UI(Function() Frm.Sys_txtProxyAddress.Enabled))
        App.UI(Sub()
                   Frm.Sys_chkUseProxy.Checked = True
                   Frm.Sys_SoftIcoTrue.Checked = True
                   Frm.Sys_HttpTimeout.Value = 90
                   Frm.Sys_txtProxyAddress.Text = "127.0.0.1"
                   Frm.IFDelAlibabaUrl.Checked = True
               End Sub)
        Assert.True(App.UI(Function() Frm.Sys_txtProxyPort.Enabled))
        ' Ticking the icon option shows the tray icon at once, before anything is saved.
        Assert.True(App.UI(Function() Main.Notifyicon.Visible))
        ' Button2 saves. The global HttpTimeout is kept in milliseconds, so 90 seconds becomes
        ' 90000.
        App.UI(Sub() Frm.Button2.PerformClick())
        Assert.Equal("设置成功", App.Message())
        Assert.Equal(90000, HttpTimeout)
        Assert.True(chkUseProxy)
        Assert.True(T_IFDelAlibabaUrl)
        Dim Config As New XmlDocument
        Config.Load(Path.Combine(App.Dir, "Config.xml"))
        ' Config.xml keeps the value in seconds, as it was typed.
        Assert.Equal("90", Config.SelectSingleNode("Configuration/HttpTimeout").InnerText)
        Assert.Equal("127.0.0.1", Config.SelectSingleNode("Configuration/txtProxyAddress").InnerText)
    End Sub

    <Fact>
    Public Sub TimerSchedulesTasksAndArmsTheTimer()
        AppRun.Check(AddressOf Timer, Sub(Dir)
                                          ' Two tasks are seeded so that one can be scheduled
                                          ' while the other stays in the unscheduled list.
                                          WriteTask(Dir, "a1", 10)
                                          WriteTask(Dir, "b2", 20)
                                      End Sub)
    End Sub

    Private Shared Sub Timer(ByVal App As AppRun)
        Dim Main As FrmSetup = App.Main()
        App.UI(Sub() Main.Tsb_Timer.PerformClick())
        Dim Frm As FrmTimer = App.Window(Of FrmTimer)()
        Assert.Equal(2, App.UI(Function() Frm.ListView1.Items.Count))
        App.UI(Sub()
                   ' Button1 moves the selected row into the schedule and Button4 saves. The list
                   ' order is not asserted, so the test reads the scheduled task's name back from
                   ' the file instead of assuming it.
                   Frm.ListView1.Items(1).Selected = True
                   Frm.Button1.PerformClick()
                   Frm.TimesRun.Checked = True
                   Frm.CheckBox1.Checked = True
                   Frm.Button4.PerformClick()
               End Sub)
        Assert.Contains("任务定时器已经在运行", App.Message())
        Assert.True(App.UI(Function() Main.Timer_TaskTime.Enabled))
        Dim Times As New XmlDocument
        Times.Load(Path.Combine(App.Dir, "TaskTimesList.xml"))
        Assert.Equal("True", Times.SelectSingleNode("Root/TimesRun").InnerText)
        Dim Scheduled As String = Times.SelectSingleNode("Root/Task/TaskFilePath").InnerText
        Assert.Equal(App.Dir & "\Task\" & Times.SelectSingleNode("Root/Task/TaskName").InnerText & ".xml", Scheduled)
        ' Opened again, the dialog shows the scheduled task apart from the others.
        App.UI(Sub() Main.Tsb_Timer.PerformClick())
        Frm = App.Window(Of FrmTimer)()
        ' The test waits for the scheduled list to reach one item rather than reading it once
        ' after the window is found.
        App.WaitFor(Function() Frm.ListView2.Items.Count = 1)
        Assert.Equal(Scheduled, App.UI(Function() CStr(Frm.ListView2.Items(0).Tag)))
        ' The scheduled task no longer appears among the unscheduled ones, leaving one of the two.
        Assert.Equal(1, App.UI(Function() Frm.ListView1.Items.Count))
        Assert.True(App.UI(Function() Frm.TimesRun.Checked))
        ' A task times file that will not load is not taken as saved.
        File.WriteAllText(Path.Combine(App.Dir, "TaskTimesList.xml"), "<Root>")
        ' The second dialog is still open, so Button4 saves again over the broken file.
        App.UI(Sub() Frm.Button4.PerformClick())
        Assert.StartsWith("信息保存失败！", App.Message())
    End Sub

    <Fact>
    Public Sub TrialEditionIsRefusedArchiveAndExport()
        ' One task is seeded so that a row exists to select before opening the archive dialog.
        AppRun.Check(AddressOf Refusals, Sub(Dir) WriteTask(Dir, "c3", 5))
    End Sub

    Private Shared Sub Refusals(ByVal App As AppRun)
        Dim Main As FrmSetup = App.Main()
        App.UI(Sub()
                   Main.Lv_List.Items(0).Selected = True
                   Main.Tsb_RegTime.PerformClick()
               End Sub)
        Dim Archive As FrmGetRegTime = App.Window(Of FrmGetRegTime)()
        App.UI(Sub() Archive.ToolStripButton1.PerformClick())
        ' On the trial edition the archive dialog refuses its action with the enterprise-only
        ' message.
        Assert.Equal("您不是企业版用户，不能使用此功能。", App.Message())
        App.UI(Sub() Main.Tsb_Export.PerformClick())
        Dim Export As FrmSaveData = App.Window(Of FrmSaveData)()
        ' With no path given, the path check answers before the registration check.
        App.UI(Sub() Export.Button2.PerformClick())
        Assert.Equal("请选择保存路径！", App.Message())
        App.UI(Sub()
                   Export.SavePath.Text = Path.Combine(App.Dir, "out.txt")
                   Export.Button2.PerformClick()
               End Sub)
        ' With a path, export is refused as unregistered and no file is written.
        Assert.Equal("未注册，不能导出！", App.Message())
        Assert.False(File.Exists(Path.Combine(App.Dir, "out.txt")))
    End Sub
End Class
