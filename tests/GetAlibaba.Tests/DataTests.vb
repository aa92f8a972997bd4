Imports System.Text
Imports System.Threading
Imports System.Xml
Imports GetAlibaba

''' <summary>
''' The jobs that make tasks and run on a task's database, from the program's start, against
''' sites and search pages that the test serves.
''' </summary>
Public Class DataTests

    ''' <summary>
    ''' Every page these scenarios serve as GB2312 goes through here, with text/html as its type.
    ''' </summary>
    Private Shared Function GB(ByVal Html As String) As SiteResponse
        Return SiteResponse.Page(Html, "text/html", "GB2312")
    End Function

    <Fact>
    Public Sub SeveralKeywordsMakeOneTaskEach()
        AppRun.Check(AddressOf SeveralKeywords)
    End Sub

    ''' <summary>
    ''' Five keyword lines, one of them empty, meet three kinds of search page. Only the lines that
    ''' reach the full page become tasks, and the failures are reported without stopping the rest.
    ''' </summary>
    Private Shared Sub SeveralKeywords(ByVal App As AppRun)
        ' A query with the first escape sequence gets a busy page with no count, and one with the
        ' second gets a count of 0. Any other query gets a count of 45, a two-page total and a
        ' next-page link ending in &beginPage=2.
        Using Site As New TestSite(Function(Req)
                                       If Req.Url.Query.Contains("%CE%DE%BB%F5") Then Return GB("<p>系统繁忙</p>")
                                       If Req.Url.Query.Contains("%C1%E3%BC%FE") Then Return GB("<em class=""sm-navigatebar-count"">0</em>")
                                       Return GB("<em class=""sm-navigatebar-count"">45</em><span class=""total-page"">共2页</span>" &
                                                 "<div class=""page-bottom""><a href=""" & Req.Url.AbsoluteUri & "&amp;beginPage=2"">下一页</a></div>")
                                   End Function)
            App.UseProxy(Site)
            ' Set directly, so no login pass is needed; the first search request is then expected
            ' to carry exactly this value as its Cookie header.
            aspcookies = "cna=abc"
            Dim Main As FrmSetup = App.Main()
            App.UI(Sub() Main.Tsb_New.PerformClick())
            Dim Task As FrmTask = App.Window(Of FrmTask)()
            App.UI(Sub()
                       ' The empty second line makes no task, so the first request checked below
                       ' is for the first line.
                       Task.KeyWords.Text = "螺丝" & vbCrLf & vbCrLf & "无货" & vbCrLf & "零件" & vbCrLf & "轴承"
                       Task.Button1.PerformClick()
                   End Sub)
            ' A search whose count can't be read, and one with no members, make no task and stop
            ' no other.
            Dim Bars As FrmBars = App.Window(Of FrmBars)()
            ' The log line about the unreadable count; 60 seconds leaves room for the searches
            ' before it.
            App.WaitFor(Function() Bars.TextBox1.Text.Contains("无法获取到 总数量"), 60)
            ' Two error boxes come up, and each one is answered with OK.
            Assert.Contains("获取数据出错", App.Message())
            Assert.Contains("获取数据出错", App.Message())
            ' The zero-count search is reported in the log.
            Assert.Contains("搜索不到会员数据", App.UI(Function() Bars.TextBox1.Text))
            Assert.Equal("所有任务生成完成！请在列表中选择任务开始采集。", App.Message(DialogResult.OK, 30))
            Assert.Equal("https://s.1688.com/company/company_search.htm?keywords=%C2%DD%CB%BF", Site.Requests(0).Url.AbsoluteUri)
            Assert.Equal("cna=abc", Site.Requests(0).Header("Cookie"))
            ' Each list item gives the task name, its count in the second column, its database
            ' path in the eighth column and its task file in Tag.
            Dim Tasks As String()() = App.UI(Function() (From Item As ListViewItem In Main.Lv_List.Items
                                                         Select New String() {Item.Text, Item.SubItems(1).Text, Item.SubItems(7).Text, CStr(Item.Tag)}).ToArray())
            Assert.Equal(2, Tasks.Length)
            ' Tasks keep the keyword order, skipping the lines that failed.
            Assert.Equal({"螺丝", "轴承"}, (From T In Tasks Select T(0)).ToArray())
            For Each T As String() In Tasks
                Assert.Equal("45", T(1))
                Dim TaskDoc As New XmlDocument
                ' The stored paths use backslashes; turning them into slashes lets the file be
                ' opened by path on this platform.
                TaskDoc.Load(T(3).Replace("\", "/"))
                Assert.Equal(T(0), TaskDoc.SelectSingleNode("Task/TaskName").InnerText)
                Assert.EndsWith("&beginPage=2", TaskDoc.SelectSingleNode("Task/SoUrl").InnerText)
                ' Each task's database is still a byte copy of the Mode.dll template.
                Assert.Equal(File.ReadAllBytes(Path.Combine(App.Dir, "Mode.dll")), File.ReadAllBytes(T(2).Replace("\", "/")))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ViewDataShowsTheTaskRowsAndExportIsRefused()
        ' Prepare writes one task with two rows; the second row inserts no email.
        AppRun.Check(AddressOf ViewData, Sub(Dir) AppRun.WriteTaskDb(Dir, "阀门", {"CompanyName", "甲公司", "email", "a@jia.com"}, {"CompanyName", "乙公司"}))
    End Sub

    Private Shared Sub ViewData(ByVal App As AppRun)
        Dim Main As FrmSetup = App.Main()
        App.UI(Sub()
                   ' Item 0 is the only task, the one Prepare wrote.
                   Main.Lv_List.Items(0).Selected = True
                   Main.Tsb_View.PerformClick()
               End Sub)
        ' The grid fills after the click, so this polls until more than one row is there; both
        ' rows are read below.
        App.WaitFor(Function() Main.DataGridView1.Rows.Count > 1)
        ' Cells are looked up by the database column names, so the grid has to keep those names
        ' for its columns.
        Assert.Equal("甲公司", App.UI(Function() CStr(Main.DataGridView1.Rows(0).Cells("CompanyName").Value)))
        Assert.Equal("a@jia.com", App.UI(Function() CStr(Main.DataGridView1.Rows(0).Cells("email").Value)))
        Assert.Equal("乙公司", App.UI(Function() CStr(Main.DataGridView1.Rows(1).Cells("CompanyName").Value)))
        App.UI(Sub() Main.Tsb_Export.PerformClick())
        Dim Export As FrmSaveData = App.Window(Of FrmSaveData)()
        ' The export form lists the task's columns, CompanyName among them.
        Assert.Contains("CompanyName", App.UI(Function() (From Item As ListViewItem In Export.ListView1.Items Select Item.Text).ToArray()))
        App.UI(Sub()
                   Export.SavePath.Text = Path.Combine(App.Dir, "out.xls")
                   Export.Button2.PerformClick()
               End Sub)
        ' The trial refuses to export, saying it is unregistered.
        Assert.Equal("未注册，不能导出！", App.Message())
    End Sub

    <Fact>
    Public Sub FillEmailsSearchesEachSiteAndItsLinks()
        ' Eight rows are read back below by IDs 1 to 8 in insertion order. Two have reachable
        ' sites and one has no Url. One holds the address that row 4's page repeats, one is
        ' blocked by the filter, one is slow and one has no address.
        AppRun.Check(AddressOf FillEmails, Sub(Dir) AppRun.WriteTaskDb(Dir, "邮箱",
                                                   {"CompanyName", "A厂", "Url", "http://www.firm-a.com/"},
                                                   {"CompanyName", "B厂", "Url", "http://www.firm-b.com/"},
                                                   {"CompanyName", "C厂"},
                                                   {"CompanyName", "D厂", "Url", "http://www.firm-d.com/"},
                                                   {"CompanyName", "E厂", "email", "dup@firm-d.com"},
                                                   {"CompanyName", "F厂", "Url", "http://www.blocked.com/"},
                                                   {"CompanyName", "G厂", "Url", "http://www.slow-g.com/"},
                                                   {"CompanyName", "H厂", "Url", "http://www.firm-h.com/"}))
    End Sub

    Private Shared Sub FillEmails(ByVal App As AppRun)
        ' Serves each firm's pages by host and path. B's home page only links to a contact page on
        ' its own host and to another host, G's page answers after 13 seconds, and anything
        ' unlisted gets a 404.
        Using Site As New TestSite(Function(Req)
                                       Select Case Req.Url.Host & Req.Url.AbsolutePath
                                           Case "www.firm-a.com/" : Return GB("<p>联系我们：sales@firm-a.com</p>")
                                           Case "www.firm-b.com/" : Return GB("<a href=""/contact.html"">联系</a><a href=""http://elsewhere.com/x.html"">x</a>")
                                           Case "www.firm-b.com/contact.html" : Return GB("<p>info@firm-b.com</p>")
                                           Case "www.firm-d.com/" : Return GB("<p>dup@firm-d.com new@firm-d.com</p>")
                                           Case "www.blocked.com/" : Return GB("<p>no@blocked.com</p>")
                                           Case "www.slow-g.com/"
                                               Thread.Sleep(13000)
                                               Return GB("<p>late@slow-g.com</p>")
                                           Case "www.firm-h.com/" : Return GB("<p>电话：123</p>")
                                       End Select
                                       Return New SiteResponse With {.Status = 404}
                                   End Function)
            App.UseProxy(Site)
            Dim Main As FrmSetup = App.Main()
            ' A filter line typed in Options, where Enter gives a bare LF under Mono.
            App.UI(Sub() Main.Tsb_System.PerformClick())
            Dim Options As FrmSystem = App.Window(Of FrmSystem)()
            App.UI(Sub()
                       ' Appends a new line to the filter box, so F's site is never requested.
                       Options.TextBox1.Text &= vbLf & "blocked.com"
                       ' 10 seconds is less than the 13 that G's page takes, so G ends with no
                       ' address.
                       Options.GetEmailMaxTimeV.Value = 10
                       Options.Button2.PerformClick()
                   End Sub)
            Assert.Equal("设置成功", App.Message())
            App.UI(Sub()
                       Main.Lv_List.Items(0).Selected = True
                       Main.Tsb_Email.PerformClick()
                   End Sub)
            Dim Frm As FrmSearchEmail2 = App.Window(Of FrmSearchEmail2)()
            App.UI(Sub() Frm.ToolStripButton1.PerformClick())
            ' 90 seconds leaves room for the slow page and all the others.
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("全部完成"), 90)
            Dim Emails As Dictionary(Of Integer, String) = App.ReadColumn("邮箱", "email")
            ' Addresses the program finds are saved with a trailing semicolon.
            Assert.Equal("sales@firm-a.com;", Emails(1))
            Assert.Equal("info@firm-b.com;", Emails(2))
            ' C has no Url and gets 无.
            Assert.Equal("无", Emails(3))
            ' D's page holds two addresses; the one already in row 5 is dropped, so only the new
            ' one is kept.
            Assert.Equal("new@firm-d.com;", Emails(4))
            ' E's address is left as Prepare wrote it, with no semicolon added.
            Assert.Equal("dup@firm-d.com", Emails(5))
            Assert.Equal("无", Emails(6))
            Assert.Equal("无", Emails(7))
            Assert.Equal("无", Emails(8))
            Assert.DoesNotContain(Site.Requests, Function(Req) Req.Url.Host = "www.blocked.com")
            Dim Listed As String() = App.UI(Function() (From Item As ListViewItem In Frm.ListView1.Items Select Item.Text & "=" & Item.SubItems(1).Text).ToArray())
            ' The list shows only the rows where an address was found, in row order, as name and
            ' address.
            Assert.Equal({"A厂=sales@firm-a.com;", "B厂=info@firm-b.com;", "D厂=new@firm-d.com;"}, Listed)
        End Using
    End Sub

    <Fact>
    Public Sub FillEmailsFollowsARefreshAndSearchesBaiduAgain()
        ' Two rows: 甲's site redirects by a meta refresh, and 乙 has no Url, so it can only be
        ' found by search.
        AppRun.Check(AddressOf RefreshAndBaidu, Sub(Dir) AppRun.WriteTaskDb(Dir, "跳转",
                                                        {"CompanyName", "甲厂", "Url", "http://www.refresh-a.com/"},
                                                        {"CompanyName", "乙厂"}))
    End Sub

    Private Shared Sub RefreshAndBaidu(ByVal App As AppRun)
        ' Counts the search requests; Interlocked keeps the count exact even if the handler runs
        ' on several threads at once.
        Dim Searches As Integer = 0
        Using Site As New TestSite(Function(Req)
                                       Select Case Req.Url.Host & Req.Url.AbsolutePath
                                           ' A zero-delay meta refresh to home.html; the address
                                           ' only appears on the page it points to.
                                           Case "www.refresh-a.com/" : Return GB("<meta http-equiv=""refresh"" content=""0;URL=/home.html"">")
                                           ' Served without the GB2312 helper; its meta tag
                                           ' declares UTF-8.
                                           Case "www.refresh-a.com/home.html" : Return SiteResponse.Page("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><p>邮箱：home@refresh-a.com</p>")
                                           Case "www.baidu.com/s"
                                               ' The search by company name finds nothing, the one after it finds the address.
                                               If Interlocked.Increment(Searches) = 1 Then Return GB("<p>没有结果</p>")
                                               Return GB("<p>乙厂 <em>yi@yi-firm.com</em></p>")
                                       End Select
                                       Return New SiteResponse With {.Status = 404}
                                   End Function)
            App.UseProxy(Site)
            Dim Main As FrmSetup = App.Main()
            App.UI(Sub()
                       Main.Lv_List.Items(0).Selected = True
                       Main.Tsb_Email.PerformClick()
                   End Sub)
            Dim Frm As FrmSearchEmail2 = App.Window(Of FrmSearchEmail2)()
            App.UI(Sub()
                       ' Both search options are set before the start button is pressed, in the
                       ' same queued step.
                       Frm.IfSearchBaidu.Checked = True
                       Frm.IFSearchLinkMan.Checked = True
                       Frm.ToolStripButton1.PerformClick()
                   End Sub)
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("全部完成"), 60)
            Dim Emails As Dictionary(Of Integer, String) = App.ReadColumn("跳转", "email")
            ' The refresh was followed to the second page.
            Assert.Equal("home@refresh-a.com;", Emails(1))
            ' 乙's address comes from the second search result.
            Assert.Equal("yi@yi-firm.com;", Emails(2))
        End Using
    End Sub

    <Fact>
    Public Sub FoundingDatesAreListedButNotSavedInTheTrial()
        ' Five rows, of which only some need a date. 乙, a free member, and 丙, which already holds
        ' 2001, never reach the site, as the request list below shows. 丁 is slow, 戊 gets a 404 and
        ' 甲 answers. 无库 gets a task file with no database.
        AppRun.Check(AddressOf FoundingDates, Sub(Dir)
                                                  AppRun.WriteTaskDb(Dir, "日期",
                                                      {"CompanyName", "丁", "AlibabaID", "dingfirm", "MemberType", "诚信通会员"},
                                                      {"CompanyName", "乙", "AlibabaID", "yifirm", "MemberType", "免费会员"},
                                                      {"CompanyName", "丙", "AlibabaID", "bingfirm", "MemberType", "诚信通会员", "MemberRegDate", "2001"},
                                                      {"CompanyName", "戊", "AlibabaID", "wufirm", "MemberType", "诚信通会员"},
                                                      {"CompanyName", "甲", "AlibabaID", "jiafirm", "MemberType", "诚信通会员"})
                                                  MainWindowTests.WriteTask(Dir, "无库", 1)
                                                  ' A pause of one second after every page.
                                                  File.WriteAllText(Path.Combine(Dir, "Config.xml"), File.ReadAllText(Path.Combine(Dir, "Config.xml")).Replace("<GetNum>500<", "<GetNum>1<").Replace("<JianGeTime>120<", "<JianGeTime>1<"))
                                              End Sub)
    End Sub

    ''' <summary>
    ''' Member hosts are told apart by their first label: ding answers after 3 seconds with one date
    ''' layout, wu gets a 404, and the rest get another layout with a verified tag after the date.
    ''' </summary>
    Private Shared Sub FoundingDates(ByVal App As AppRun)
        Using Site As New TestSite(Function(Req)
                                       If Req.Url.Host.StartsWith("ding") Then
                                           Thread.Sleep(3000)
                                           Return SiteResponse.Page("<li><span class=""attr"">成立日期：</span>1999年</li>")
                                       End If
                                       If Req.Url.Host.StartsWith("wu") Then Return New SiteResponse With {.Status = 404}
                                       Return SiteResponse.Page("<li><span class=""item-title"" >成立时间：</span> 2005年3月8日 <span class=""verified"">已认证</span></li>")
                                   End Function)
            App.UseProxy(Site)
            Dim Main As FrmSetup = App.Main()
            ' Selects only the item with that name, opens the date form for it and gives the
            ' newest visible one, so it works again after the first form is closed.
            Dim Open As Func(Of String, FrmGetUserRegDate) = Function(Name)
                                                                  App.UI(Sub()
                                                                             For Each Item As ListViewItem In Main.Lv_List.Items
                                                                                 Item.Selected = Item.Text = Name
                                                                             Next
                                                                             Main.Tsb_RegDate.PerformClick()
                                                                         End Sub)
                                                                  Return App.Window(Of FrmGetUserRegDate)()
                                                              End Function
            Dim Frm As FrmGetUserRegDate = Open("日期")
            App.UI(Sub() Frm.ToolStripButton1.PerformClick())
            ' Stopped while the first page is slow and started again at once, the first run ends
            ' with that page: each later member is fetched once.
            App.WaitFor(Function() Site.Requests.Count > 0)
            ' Stop and start run back to back in one queued step, while 丁's page is still pending.
            App.UI(Sub()
                       Frm.ToolStripButton2.PerformClick()
                       Frm.ToolStripButton1.PerformClick()
                   End Sub)
            ' The pause message, showing the 1 page and 1 second set by Prepare.
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("打开网页达到 1 个,暂停 1 秒后继续采集"), 30)
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("未注册用户不能保存会员注册时间！"), 30)
            App.WaitFor(Function() Frm.TextBox1.Text.Contains(">> 打开网页失败！http://wufirm.1688.com/page/creditdetail.htm"), 30)
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("全部完成"), 60)
            ' 丁 is listed twice, once per run, with the text after its label; 甲's date drops the
            ' verified tag.
            Assert.Equal({"dingfirm|丁|1999年", "dingfirm|丁|1999年", "jiafirm|甲|2005年3月8日"}, App.UI(Function() (From Item As ListViewItem In Frm.ListView1.Items
                                                                                               Select Item.Text & "|" & Item.SubItems(1).Text & "|" & Item.SubItems(2).Text).ToArray()))
            ' Host first labels, sorted: 丁's twice, and 甲's and 戊's once each.
            Assert.Equal({"dingfirm", "dingfirm", "jiafirm", "wufirm"}, (From Req In Site.Requests Let Host = Req.Url.Host.Split("."c)(0) Order By Host Select Host).ToArray())
            Dim Dates As Dictionary(Of Integer, String) = App.ReadColumn("日期", "MemberRegDate")
            ' The trial saves no date: rows 1, 4 and 5 stay null, and 丙's 2001 is untouched.
            Assert.Null(Dates(1))
            Assert.Null(Dates(4))
            Assert.Null(Dates(5))
            Assert.Equal("2001", Dates(3))
            ' A task whose database is missing ends the run with the error.
            App.UI(Sub() Frm.Close())
            Frm = Open("无库")
            App.UI(Sub() Frm.ToolStripButton1.PerformClick())
            App.WaitFor(Function() Frm.TextBox1.Text.Contains("读取任务数据出错！"), 30)
            ' The start button is enabled again, so the run has ended.
            Assert.True(App.UI(Function() Frm.ToolStripButton1.Enabled))
        End Using
    End Sub
End Class
