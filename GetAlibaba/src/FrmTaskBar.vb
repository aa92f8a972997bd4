' Turns a semicolon-separated list of search URLs and names into saved collection tasks. A
' background thread fetches each search page while the form shows progress. GoGetTaskInfo loads
' the site rules from an XML file. It then either starts the thread at once or first loads a page
' in the embedded browser, so that the page's cookies are sent with every request. For each entry
' the thread reads the item count, the page count and the next-page link from the fetched HTML,
' then hands them to AddItem, which marshals to the UI thread. There each result becomes a task
' XML file, a data file copied from a template and a row in FrmSetup's list, while SearchTrue,
' shared by both threads, marks a run in progress.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports Microsoft.Win32
Imports System.Threading.Thread

Public Class FrmTaskBar

    Public Delegate Sub AddCallback(ByVal Str As String, ByVal Str2 As String)

    ''' <summary>
    ''' Single route from the worker thread to the UI. When called off the UI thread it re-invokes
    ''' itself through Invoke, which blocks the worker until the UI thread has handled the message.
    ''' Str picks the action and Str2 carries its text. An unknown Str does nothing, and any
    ''' exception, including one raised while saving, is dropped.
    ''' </summary>
    Private Sub AddItem(ByVal Str As String, ByVal Str2 As String)
        Try
            If Label1.InvokeRequired Then
                Dim d As AddCallback
                d = New AddCallback(AddressOf AddItem)
                Me.Invoke(d, New Object() {Str, Str2})
            Else
                Select Case Str
                    Case "完成"
                        SearchTrue = False
                        MessageBox.Show("所有任务生成完成！请在列表中选择任务开始采集。", "提示", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                    Case "显示"
                        ' The log is wiped once it passes 25000 characters rather than trimmed, so
                        ' all older lines are lost at once.
                        If TextBox1.TextLength > 25000 Then TextBox1.Clear()
                        TextBox1.AppendText(Str2)
                    Case "进度"
                        Label1.Text = Str2
                    Case "出错"
                        If TextBox1.TextLength > 25000 Then TextBox1.Clear()
                        TextBox1.AppendText(Str2)
                    Case "保存"
                        ' The payload is URL||pages||count||title, so "u||5||81||name" splits into
                        ' four parts. A title that itself contains || keeps only its part before
                        ' the first ||; for "a||b" only "a" is saved.
                        Dim AllDatas As String() = Split(Str2, "||")
                        SaveTaskToData(AllDatas(0), AllDatas(1), AllDatas(2), AllDatas(3))
                End Select
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the task file name from the current time, to the millisecond and zero-padded on a
    ''' 24-hour clock, followed by one random digit.
    ''' </summary>
    Private Function MakeClientNumber()
        Dim ClientNumber As Object
        ClientNumber = Format(Now, "yyyyMMddHHmmssfff")
        ClientNumber = Replace(ClientNumber, "-", "")
        ClientNumber = Replace(ClientNumber, " ", "")
        ClientNumber = Replace(ClientNumber, ":", "")
        ClientNumber = Replace(ClientNumber, "PM", "")
        ClientNumber = Replace(ClientNumber, "AM", "")
        ClientNumber = Replace(ClientNumber, "上午", "")
        ClientNumber = Replace(ClientNumber, "下午", "")
        ClientNumber = Replace(ClientNumber, "\", "")
        ClientNumber = Replace(ClientNumber, "/", "")
        ' The digit is appended, not added, so numbers of different times never meet.
        ClientNumber = ClientNumber & Int(10 * Rnd())
        Return ClientNumber
    End Function

    ''' <summary>
    ''' Persists one task: it picks a name from MakeClientNumber, writes the task XML to Task\, adds
    ''' a row to FrmSetup's list and copies Mode.dll from the startup folder into Data\ as the
    ''' task's data file. A failure after the name is chosen is logged as a failed build, and any
    ''' steps already done stay done.
    ''' </summary>
    Private Sub SaveTaskToData(ByVal SoURL1 As String, ByVal T_Pages1 As String, ByVal T_Infos1 As String, ByVal TaskTitle2 As String)
        Try
            Dim ClientNumber As String = MakeClientNumber()
            Dim TaskFilePath As String = Application.StartupPath & "\Task\" & ClientNumber & ".xml"
            Dim TaskDataPath As String = Application.StartupPath & "\Data\" & ClientNumber & ".mdb"
            ' Dir returns an empty string when no file matches, so this branch runs only if a task
            ' file of that name already exists. Cancelling skips the whole save.
            If Dir(TaskFilePath) <> "" Then
                If MessageBox.Show("此任务已存在,确定将覆盖原任务!", "警告", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK Then
                    Try
                        ' The row whose Tag holds this task path is removed together with its task
                        ' file and its data file. The data path sits at sub-item 7 because the
                        ' title is the item text and the data path is the seventh sub-item added
                        ' below. Errors here are ignored and the new file is still written.
                        For F As Short = 0 To FrmSetup.Lv_List.Items.Count - 1
                            If FrmSetup.Lv_List.Items(F).Tag = TaskFilePath Then
                                Kill(FrmSetup.Lv_List.Items(F).Tag)
                                IO.File.Delete(FrmSetup.Lv_List.Items(F).SubItems(7).Text)
                                FrmSetup.Lv_List.Items.RemoveAt(F)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                Else
                    Exit Sub
                End If
            End If
            ' Passing Nothing as the encoding makes XmlTextWriter write UTF-8, and an existing
            ' file at this path is overwritten.
            Dim xmlwriter As New XmlTextWriter(TaskFilePath, Nothing)
            xmlwriter.Formatting = Formatting.Indented

            xmlwriter.WriteStartDocument()
            xmlwriter.WriteComment("阿里巴巴会员信息采集软件任务属性,下载地址：Http://www.dalvabex.com")
            xmlwriter.WriteStartElement("Task")
            xmlwriter.WriteAttributeString("Version", "10.0")
            xmlwriter.WriteElementString("TaskName", TaskTitle2)
            xmlwriter.WriteElementString("AllNum", T_Infos)
            xmlwriter.WriteElementString("FinishNum", "0")
            xmlwriter.WriteElementString("Plan", "0")
            xmlwriter.WriteElementString("LossTime", "00:00:00")
            xmlwriter.WriteElementString("SoUrl", SoURL1)
            xmlwriter.WriteElementString("ItemContext", TaskTitle2)
            xmlwriter.WriteElementString("IfGetCompanyInfo", "True")
            xmlwriter.WriteElementString("TaskState", "0")
            xmlwriter.WriteElementString("PageNum", "0")
            xmlwriter.WriteElementString("InfoNum", "0")
            xmlwriter.WriteElementString("GetTime", "0")
            xmlwriter.WriteElementString("GetEmail", "0")
            xmlwriter.WriteElementString("DbPath", TaskDataPath)
            xmlwriter.WriteEndElement()
            xmlwriter.WriteEndDocument()
            xmlwriter.Flush()
            xmlwriter.Close()
            Dim TState As String = "是"
            ' Column order matters to other code: sub-item 7 is the data path, used when removing
            ' a duplicate above, then come the URL template and the company-info flag. Tag holds
            ' the task file path for lookup.
            Dim lv_items As ListViewItem = FrmSetup.Lv_List.Items.Add(TaskTitle2, 0)
            lv_items.SubItems.AddRange(New String() {T_Infos, 0, 0, "00:00:00", TState, TaskTitle2, TaskDataPath})
            lv_items.SubItems.Add(SoURL1)
            lv_items.SubItems.Add("True")
            lv_items.Tag = TaskFilePath
            ' The data file is copied after the row is added, so a failed copy leaves the row and
            ' the task file in place.
            FileCopy(Application.StartupPath + "\Mode.dll", TaskDataPath)
            AddItem("显示", "  建立任务成功！" & vbCrLf)
        Catch ex As Exception
            AddItem("显示", "  建立任务失败！" & ex.Message & vbCrLf)
        End Try
    End Sub

    ''' <summary>
    ''' Closing while SearchTrue is set asks for confirmation first. On Error Resume Next lets
    ''' T.Abort pass silently when no thread was ever started and T is Nothing.
    ''' </summary>
    Private Sub FrmTaskBar_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        If SearchTrue Then
            If MessageBox.Show("任务属性还没有获取完成，中途关闭可能会出错" & vbCrLf & vbCrLf & "您确定要关闭吗？", "提示", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        T.Abort()
    End Sub

    ''' <summary>
    ''' Set by the caller before GoGetTaskInfo. The search URLs and names are parallel
    ''' semicolon-separated lists, and T_SiteName names the worker thread and appears in error
    ''' reports.
    ''' </summary>
    Public T_MakeMSearchName As String
    Public T_MakeMSearchUrl As String
    Public T_SiteName As String
    Public T_GetXmlFilePath As String
    Public T_TaskTitle As String
    Public T_TxtContext As String
    Public T_StartPages As String

    ''' <summary>
    ''' Shows the pending URL and name lists until GetStart replaces the text.
    ''' </summary>
    Private Sub FrmTaskBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        TextBox1.Text = T_MakeMSearchUrl & vbCrLf & vbCrLf & T_MakeMSearchName
    End Sub

    ''' <summary>
    ''' Rule values filled by LoadXml. Flags held as String are later compared with True, relying on
    ''' VB's conversion of their text to Boolean.
    ''' </summary>
    Private Charset As String
    Private IFGetInfoCount As String
    Private InfoCountCodeIFRex As Boolean
    Private InfoCountCodeL As String
    Private InfoCountCodeR As String
    Private IFGetPageCount As String
    Private GetPageCountCodeIFRex As String
    Private GetPageCountCodeL As String
    Private GetPageCountCodeR As String
    Private GetListPageURLCodeIFRex As Boolean
    Private GetListPageURLCodeL As String
    Private GetListPageURLCodeR As String
    Private GetListPageURLFlag As String
    Private GetListPageURLFlag2 As String
    ''' <summary>
    ''' MaxOnePageInfo is the number of items per list page and is used to derive a page count.
    ''' MaxPages caps that count, with 0 meaning no cap.
    ''' </summary>
    Private MaxOnePageInfo As Integer
    Private MaxPages As Integer
    Private GetListPageUpdateNum As Integer
    Private GetListPageStartID As Integer
    Private IFGetCookies As Boolean
    Private GetCookiesOpenUrl As String
    Private GetHttpMethod As String
    Private PostDatas As String
    ''' <summary>
    ''' Filled from the browser when IFGetCookies is set and sent with every page request; otherwise
    ''' it stays empty.
    ''' </summary>
    Private SiteCookies As String = ""
    ''' <summary>
    ''' Set when a run starts, and cleared by a rule-load failure or when the loop ends. While it is
    ''' False gettaskinfo does nothing.
    ''' </summary>
    Private SearchTrue As Boolean

    ''' <summary>
    ''' Must run on the UI thread after the public fields are set. A rule file that fails to load
    ''' closes the form. Otherwise the search starts now or after the cookie page completes.
    ''' </summary>
    Public Sub GoGetTaskInfo()
        SearchTrue = True
        LoadXml()
        If SearchTrue = False Then
            MessageBox.Show("系统性错误！请重新安装软件。", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If
        If IFGetCookies = True Then
            WebBrowser1.Navigate(GetCookiesOpenUrl)
        Else
            GetStart()
        End If
    End Sub

    ''' <summary>
    ''' The worker is a background thread, so it does not keep the process alive once the forms
    ''' close.
    ''' </summary>
    Private Sub GetStart()
        TextBox1.Text = "任务正在开始:" & Now()
        T = New System.Threading.Thread(AddressOf Search)
        T.Name = T_SiteName
        T.IsBackground = True
        T.Start()
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' IsBusy skips completions that fire while the page is still loading, so cookies are read
        ' only once the whole document is done.
        If WebBrowser1.IsBusy = True Then Exit Sub
        SiteCookies = WebBrowser1.Document.Cookie
        ' An empty cookie never starts the search and leaves the form waiting. A page that
        ' completes again, after the search has started, starts no second one.
        If SiteCookies <> "" And T Is Nothing Then
            GetStart()
        End If
    End Sub

    ''' <summary>
    ''' Reads every rule from SiteList\getalibabacom.xml in the startup folder. A missing node
    ''' throws on InnerText, and text that cannot convert to Integer or Boolean throws on
    ''' assignment. Either case clears SearchTrue, which GoGetTaskInfo checks.
    ''' </summary>
    Private Sub LoadXml()
        Try
            Dim dom As New XmlDocument
            dom.Load(Application.StartupPath + "\SiteList\getalibabacom.xml")
            IFGetInfoCount = dom.SelectSingleNode("Doc/IFGetInfoCount").InnerText
            InfoCountCodeIFRex = dom.SelectSingleNode("Doc/InfoCountCodeIFRex").InnerText
            InfoCountCodeL = dom.SelectSingleNode("Doc/InfoCountCodeL").InnerText
            InfoCountCodeR = dom.SelectSingleNode("Doc/InfoCountCodeR").InnerText
            IFGetPageCount = dom.SelectSingleNode("Doc/IFGetPageCount").InnerText
            GetPageCountCodeIFRex = dom.SelectSingleNode("Doc/GetPageCountCodeIFRex").InnerText
            GetPageCountCodeL = dom.SelectSingleNode("Doc/GetPageCountCodeL").InnerText
            GetPageCountCodeR = dom.SelectSingleNode("Doc/GetPageCountCodeR").InnerText
            GetListPageURLCodeIFRex = dom.SelectSingleNode("Doc/GetListPageURLCodeIFRex").InnerText
            GetListPageURLCodeL = dom.SelectSingleNode("Doc/GetListPageURLCodeL").InnerText
            GetListPageURLCodeR = dom.SelectSingleNode("Doc/GetListPageURLCodeR").InnerText
            GetListPageURLFlag = dom.SelectSingleNode("Doc/GetListPageURLFlag").InnerText
            GetListPageURLFlag2 = dom.SelectSingleNode("Doc/GetListPageURLFlag2").InnerText
            MaxOnePageInfo = dom.SelectSingleNode("Doc/MaxOnePageInfo").InnerText
            MaxPages = dom.SelectSingleNode("Doc/MaxPages").InnerText
            GetListPageUpdateNum = dom.SelectSingleNode("Doc/GetListPageUpdateNum").InnerText
            GetListPageStartID = dom.SelectSingleNode("Doc/GetListPageStartID").InnerText
            IFGetCookies = dom.SelectSingleNode("Doc/IFGetCookies").InnerText
            GetCookiesOpenUrl = dom.SelectSingleNode("Doc/GetCookiesOpenUrl").InnerText
            GetHttpMethod = dom.SelectSingleNode("Doc/GetHttpMethod").InnerText
            PostDatas = dom.SelectSingleNode("Doc/PostDatas").InnerText
            dom = Nothing
        Catch ex As Exception
            SearchTrue = False
            MsgBox("读取任务规则出错！原因：" & ex.Message)
        End Try
    End Sub

    Private T As Thread
    Private T_Pages As String
    Private T_Infos As String

    ''' <summary>
    ''' Runs on the worker thread. Index 0 of each split list is skipped, so each list is expected
    ''' to begin with a separator: ";u1;u2" gives UBound 2 and builds tasks 1 and 2. The names list
    ''' needs an entry at every index used. Empty URLs are skipped but still counted in the total
    ''' shown.
    ''' </summary>
    Private Sub Search()
        Dim Arr1URL() As String = Split(T_MakeMSearchUrl, ";")
        Dim Arr2Name() As String = Split(T_MakeMSearchName, ";")
        Dim i As Integer
        Dim AllNum As Integer
        AllNum = UBound(Arr1URL)
        For i = 1 To AllNum
            If Arr1URL(i) <> "" Then
                AddItem("进度", "共有任务 " & AllNum & " 个,正在生成第 " & i & " 个任务...")
                gettaskinfo(Arr1URL(i), Arr2Name(i))
                ' A one-second pause between entries spaces out requests to the site.
                Sleep(1000)
            End If
        Next
        ' AddItem waits for the UI thread, so every save posted during this run has finished by
        ' this point.
        SearchTrue = False
        AddItem("完成", "完成")
    End Sub

    ''' <summary>
    ''' Fetches one search page and derives its item count, its page count and a URL template for
    ''' its pages. Any step that fails logs an error and returns without saving, so the loop moves
    ''' on to the next entry.
    ''' </summary>
    Private Sub gettaskinfo(ByVal URLstr As String, ByVal str2 As String)
        If SearchTrue = False Then Exit Sub
        Dim LURL As String
        Dim AllHTMLCode As String
        Dim SumGetCls As New SumGetCls
        LURL = SumGetCls.ChangeURL_gb2312_utf8(URLstr, Charset)
        AddItem("显示", str2 & ".开始获取数据....")
        AllHTMLCode = ""
        AllHTMLCode = SumGetCls.GetPageCode(LURL, Charset, 120000, False, "", 0, "", "", "", SiteCookies)
        If AllHTMLCode = "" Then
            AddItem("出错", "◇=========================" & vbCrLf & _
                "出错函数：gettaskinfo" & vbCrLf & _
                "时间：" & Now() & vbCrLf & _
                "网站名称：" & T_SiteName & vbCrLf & _
                "访问网页：" & LURL & vbCrLf & _
                "出错原因：" & "无法访问网页！" & vbCrLf _
                & "=========================")
            AddItem("显示", "无法访问网页" & LURL)
            Exit Sub
        End If
        '------------------------------------ 获取数据数量 ----------------------------------------------------------
        If IFGetInfoCount = True Then
            If InfoCountCodeIFRex = True Then
                T_Infos = ""
            Else
                '取左右
                T_Infos = SumGetCls.GetContent(AllHTMLCode, InfoCountCodeL, InfoCountCodeR, 0)
            End If
        End If
        T_Infos = SumGetCls.DELSpace(SumGetCls.DELHtml(T_Infos))
        ' A value that is still not numeric after cleaning ends this entry.
        If SumGetCls.IsNumber(T_Infos) = False Then
            AddItem("出错", "◇=========================" & vbCrLf & _
                    "时间：" & Now() & vbCrLf & _
                    "网站名称：" & T_SiteName & vbCrLf & _
                    "访问网页：" & LURL & vbCrLf & _
                    "出错原因：" & "获取不到任务数据总量！[" & T_Infos & "]" & vbCrLf _
                    & "=========================")
            AddItem("显示", "获取不到任务数据总量！")
            Exit Sub
        End If
        '------------------------------------ 获取总页码 ----------------------------------------------------------
        If IFGetPageCount = True Then
            If GetPageCountCodeIFRex = True Then
                T_Pages = ""
            Else
                '取左右
                T_Pages = SumGetCls.GetContent(AllHTMLCode, GetPageCountCodeL, GetPageCountCodeR, 0)
            End If
        Else
            ' Without a page count in the page, it is derived by rounding up, so a part page
            ' counts: 81/20 = 4.05 gives 5.
            T_Pages = Math.Ceiling(T_Infos / MaxOnePageInfo)
        End If
        T_Pages = SumGetCls.DELSpace(SumGetCls.DELHtml(T_Pages))
        If SumGetCls.IsNumber(T_Pages) = True Then
            ' A MaxPages of 0 disables the cap; for example, 120 pages with MaxPages 100 becomes
            ' 100.
            If CInt(T_Pages) > MaxPages And MaxPages <> 0 Then
                T_Pages = MaxPages
            End If
        Else
            AddItem("出错", "◇=========================" & vbCrLf & _
                  "时间：" & Now() & vbCrLf & _
                  "网站名称：" & T_SiteName & vbCrLf & _
                  "访问网页：" & LURL & vbCrLf & _
                  "出错原因：" & "获取总页码出错！" & vbCrLf _
                  & "=========================")
            AddItem("显示", "获取总页码出错！")
            Exit Sub
        End If
        Dim NewSourltmp As String
        ' The link to page 2 is matched by its exact attributes. A result with only one page, or a
        ' change in that markup, therefore yields an empty SoURL and triggers the check below.
        NewSourltmp = SumGetCls.GetRegValue(AllHTMLCode, "<a href=""[^""]*"" target=""_self"" class=""page-next"" trace=""pageNode"" beginPage=""2"" rel=""nofollow"">下一页</a>")
        NewSourltmp = SumGetCls.GetContent(NewSourltmp, "<a href=""", """", 0)
        Dim SoURL As String
        ' Every beginPage=2 in the link becomes a {page} placeholder, so "...&beginPage=2" turns
        ' into "...&beginPage={page}".
        SoURL = Replace(NewSourltmp, "beginPage=2", "beginPage={page}", 1, -1)

        AddItem("显示", "SoURL：" & SoURL & vbCrLf & "T_Pages：" & T_Pages & vbCrLf & "T_Infos：" & T_Infos)
        If SoURL = "" Then
            AddItem("出错", "◇=========================" & vbCrLf & _
                "时间：" & Now() & vbCrLf & _
                "网站名称：" & T_SiteName & vbCrLf & _
                "访问网页：" & LURL & vbCrLf & _
                "出错原因：" & "列表页模块获取出错！" & vbCrLf _
                & "=========================")
            AddItem("显示", "列表页模块获取出错！")
            Exit Sub
        End If
        ' Saving happens on the UI thread, with the four values joined in the order that AddItem
        ' splits them.
        AddItem("保存", SoURL & "||" & T_Pages & "||" & T_Infos & "||" & str2)
    End Sub

End Class
