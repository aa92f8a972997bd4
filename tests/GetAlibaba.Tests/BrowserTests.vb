Imports System.Reflection
Imports System.Xml
Imports GetAlibaba

''' <summary>
''' The jobs that read pages through the browser control, from the program's start.
''' </summary>
Public Class BrowserTests
    ''' <summary>
    ''' Prefix of the addresses checked in OneKeyword: the form shows the next-page address all in
    ''' lower case, while the site receives its escapes in capitals.
    ''' </summary>
    Private Const SearchUrl As String = "https://s.1688.com/company/company_search.htm?keywords="

    ''' <summary>
    ''' Serves every proxied request in OneKeyword as GB2312. A query holding the one escape
    ''' sequence gets a page saying no matching company was found. Any other query gets a count of
    ''' 45 in an em tag and a next-page link.
    ''' </summary>
    Private Shared Function SearchPage(ByVal Req As SiteRequest) As SiteResponse
        If Req.Url.Query.Contains("%C3%BB%D3%D0") Then Return SiteResponse.Page("<html><head><meta charset=""gb2312""></head><body>没有找到和您查询条件相符的公司</body></html>", "text/html", "GB2312")
        ' The href uses &amp;, so the address the program reads is the request's own address
        ' followed by &beginPage=2.
        Return SiteResponse.Page("<html><head><meta charset=""gb2312""></head><body>共找到<em> 45 </em>条 <A class=page-next href=""" & Req.Url.AbsoluteUri &
                                 "&amp;beginPage=2"" rel=nofollow target=_self beginPage=""2"">下一页</A></body></html>", "text/html", "GB2312")
    End Function

    ''' <summary>
    ''' Opens the new-task form and waits for it to be visible, then types the keywords and presses
    ''' its button in one queued step. It doesn't wait for the outcome, so callers wait for the next
    ''' window or message themselves.
    ''' </summary>
    Private Shared Sub NewTask(ByVal App As AppRun, ByVal Main As FrmSetup, ByVal KeyWords As String)
        App.UI(Sub() Main.Tsb_New.PerformClick())
        Dim Task As FrmTask = App.Window(Of FrmTask)()
        App.UI(Sub()
                   Task.KeyWords.Text = KeyWords
                   Task.Button1.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub OneKeywordReadsTheSearchPageAndSavesTheTask()
        AppRun.Check(AddressOf OneKeyword)
    End Sub

    ''' <summary>
    ''' Three passes share one program run and must keep this order: the overwrite pass needs the
    ''' task that the first pass saved, and the list count is checked against it.
    ''' </summary>
    Private Shared Sub OneKeyword(ByVal App As AppRun)
        Using Site As New TestSite(AddressOf SearchPage)
            App.UseProxy(Site)
            Dim Main As FrmSetup = App.Main()
            ' An empty box marks its label red and starts nothing.
            NewTask(App, Main, "")
            Dim Task As FrmTask = App.Window(Of FrmTask)()
            ' WaitFor counts False as not yet, so this polls until the label has turned red.
            App.WaitFor(Function() Task.Label1.ForeColor = Drawing.Color.Red)
            NewTask(App, Main, "螺丝")
            Dim Add As FrmTaskAdd = App.Window(Of FrmTaskAdd)()
            Assert.Equal("45", App.UI(Function() Add.AllNum.Text))
            Assert.Equal(SearchUrl & "%c2%dd%cb%bf&beginpage=2", App.UI(Function() Add.SoUrl.Text))
            ' The link opens the site login window on the search address, without its confirm button.
            App.UI(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Add.LinkLabel1, New Object() {New LinkLabelLinkClickedEventArgs(Add.LinkLabel1.Links(0))}))
            Dim Browser As FrmIE = App.Window(Of FrmIE)()
            ' Uri writes the escapes in capitals.
            App.WaitFor(Function() Site.Requests.Exists(Function(Req) Req.Url.AbsoluteUri = SearchUrl & "%C2%DD%CB%BF&beginpage=2"))
            Assert.False(App.UI(Function() Browser.Button1.Visible))
            App.UI(Sub()
                       Browser.Close()
                       Add.Button1.PerformClick()
                   End Sub)
            App.WaitFor(Function() Main.Lv_List.Items.Count = 1)
            ' Tag holds the task file path joined with a backslash, and it is compared as a plain
            ' string.
            Assert.Equal(App.Dir & "\Task\螺丝.xml", App.UI(Function() CStr(Main.Lv_List.Items(0).Tag)))
            Dim TaskDoc As New XmlDocument
            TaskDoc.Load(Path.Combine(App.Dir, "Task", "螺丝.xml"))
            Assert.Equal("45", TaskDoc.SelectSingleNode("Task/AllNum").InnerText)
            ' Byte equality shows the new task database is a plain copy of the Mode.dll template,
            ' with no rows written.
            Assert.Equal(File.ReadAllBytes(Path.Combine(App.Dir, "Mode.dll")), File.ReadAllBytes(Path.Combine(App.Dir, "Data", "螺丝.mdb")))
            ' The same name again asks before it overwrites the task.
            NewTask(App, Main, "螺丝")
            Add = App.Window(Of FrmTaskAdd)()
            App.UI(Sub() Add.Button1.PerformClick())
            Assert.Equal("此任务已存在,确定将覆盖原任务!", App.Message())
            App.WaitFor(Function() Not Add.Visible)
            ' Still one item: the overwritten task replaces its entry instead of adding a second.
            Assert.Equal(1, App.UI(Function() Main.Lv_List.Items.Count))
            Assert.True(File.Exists(Path.Combine(App.Dir, "Data", "螺丝.mdb")))
            ' A search that finds nothing says so and opens the new-task form again.
            NewTask(App, Main, "没有")
            Assert.Equal("没有相关资料，请重新搜索！", App.Message())
            App.Window(Of FrmTask)()
        End Using
    End Sub

    <Fact>
    Public Sub SiteLoginHandsItsCookiesToTheSearches()
        AppRun.Check(AddressOf SiteLogin)
    End Sub

    Private Shared Sub SiteLogin(ByVal App As AppRun)
        Dim Logins As Integer = 0
        ' Other hosts get a page with a count of 3. The login host sets the cookie only from its
        ' second request on, so the first confirm finds none and Button2 has to bring a load that
        ' sets it.
        Using Site As New TestSite(Function(Req)
                                       If Req.Url.Host <> "login.1688.com" Then Return SiteResponse.Page("<em class=""sm-navigatebar-count"">3</em>", "text/html", "GB2312")
                                       Logins += 1
                                       Dim Page As SiteResponse = SiteResponse.Page("<html><body>登录</body></html>")
                                       If Logins > 1 Then Page.Headers.Add("Set-Cookie: _tb_token_=t1; Domain=.1688.com; Path=/")
                                       Return Page
                                   End Function)
            App.UseProxy(Site)
            Dim Main As FrmSetup = App.Main()
            App.UI(Sub() Main.Tsb_Login.PerformClick())
            Dim Browser As FrmIE = App.Window(Of FrmIE)()
            App.WaitFor(Function() Browser.Txtbar.Text = "完成")
            App.UI(Sub() Browser.Button1.PerformClick())
            Assert.Equal("没有获取到网站Cookies！请重试...", App.Message())
            App.UI(Sub() Browser.Button2.PerformClick())
            App.WaitFor(Function() Browser.TextBox1.Text = "_tb_token_=t1")
            App.UI(Sub() Browser.Button1.PerformClick())
            Assert.Equal("请重新开始采集！", App.Message())
            ' aspcookies is the shared field that the searches take their Cookie header from.
            Assert.Equal("_tb_token_=t1", aspcookies)
            NewTask(App, Main, "甲" & vbCrLf & "乙")
            Assert.Equal("所有任务生成完成！请在列表中选择任务开始采集。", App.Message(Seconds:=60))
            Dim Searches = (From Req In Site.Requests Where Req.Url.Host = "s.1688.com").ToArray()
            Assert.Equal(2, Searches.Length)
            Assert.All(Searches, Sub(Req) Assert.Equal("_tb_token_=t1", Req.Header("Cookie")))
        End Using
    End Sub
End Class
