' Turns a list of search addresses into saved collection tasks on a background thread while this
' form shows progress. Go starts Search, which fetches each address, reads the member count, page
' count and next-page link from its HTML, and sends messages to AddItem. AddItem runs each message
' on the UI thread through Invoke; for a save message it calls SaveTaskToData. SaveTaskToData
' writes a task XML file, adds a row to FrmSetup's list and copies a template database.
' T_MakeMSearchUrl, T_MakeMSearchName and GetIFGetGSJS1 must be set before Go is called, and
' closing the form aborts the thread.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading

Public Class FrmBars

    Private SearchTrue As Boolean
    ''' <summary>
    ''' Worker thread started by Go and aborted when the form closes.
    ''' </summary>
    Private T As Thread
    Public T_MakeMSearchName As String
    Public T_MakeMSearchUrl As String
    ''' <summary>
    ''' Written into each task's XML as IfGetCompanyInfo and shown in the list as 是 or 否.
    ''' </summary>
    Public GetIFGetGSJS1 As Boolean

    Public Delegate Sub AddCallback(ByVal Str As String, ByVal Str2 As String)

    ''' <summary>
    ''' Single entry point for worker messages: Str picks the action and Str2 carries its data, with
    ''' several fields joined by "||". The Catch swallows any exception, so a malformed message
    ''' changes nothing on screen.
    ''' </summary>
    Private Sub AddItem(ByVal Str As String, ByVal Str2 As String)
        Try
            If Label1.InvokeRequired = True Then
                Dim d As New AddCallback(AddressOf AddItem)
                ' Re-posts the same call to the UI thread and blocks the worker until it has run,
                ' so messages are handled in the order they were sent.
                Me.Invoke(d, New Object() {Str, Str2})
            Else
                Select Case Str
                    Case "完成"
                        SearchTrue = False
                        ' The form closes before the message box appears, so the box is not owned
                        ' by this form.
                        Me.Close()
                        MessageBox.Show("所有任务生成完成！请在列表中选择任务开始采集。", "提示", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                    Case "进度"
                        ' Int16 holds counts up to 32767; a larger value throws, and the Catch
                        ' drops that progress update.
                        Dim Current, Total As Int16
                        Dim Percent As Integer
                        Dim temp() As String = Split(Str2, "||")
                        Current = temp(0)
                        Total = temp(1)
                        Percent = Math.Round(Current / Total * 100, 2)
                        If Percent > 100 Then Percent = 100
                        Label1.Text = "共有任务 " & Total & " 个,正在生成第 " & Current & " 个任务..."
                        ProgressBar1.Value = Percent
                    Case "显示"
                        ' Clearing at 25000 characters keeps the log box bounded; all earlier text
                        ' is lost rather than trimmed.
                        If TextBox1.TextLength > 25000 Then
                            TextBox1.Clear()
                        End If
                        TextBox1.AppendText(Str2)
                    Case "进度"
                        Label1.Text = Str2
                    Case "出错"
                        If TextBox1.TextLength > 25000 Then
                            TextBox1.Clear()
                        End If
                        TextBox1.AppendText(Str2)
                        MessageBox.Show("获取数据出错！" & vbCrLf & "请先登录阿里巴巴网站，然后再使用。" & vbCrLf & "多次尝试出错，请使用内置浏览器查询建立任务。", "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Case "保存"
                        Dim temp() As String = Split(Str2, "||")
                        ' This runs on the UI thread, which SaveTaskToData needs because it adds
                        ' rows to FrmSetup's list.
                        SaveTaskToData(temp(0), temp(1), temp(2), temp(3))
                End Select
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds an ID from the current time, to the millisecond and zero-padded on a 24-hour clock,
    ''' then appends a random number from 1 to 10. Only two tasks made in the same millisecond can
    ''' get the same ID.
    ''' </summary>
    Private Function MakeClientNumber()
        On Error Resume Next
        Dim KeHuID As Object
        KeHuID = Format(Now, "yyyyMMddHHmmssfff")
        KeHuID = Replace(KeHuID, "-", "")
        KeHuID = Replace(KeHuID, ":", "")
        KeHuID = Replace(KeHuID, "PM", "")
        KeHuID = Replace(KeHuID, "AM", "")
        KeHuID = Replace(KeHuID, "上午", "")
        KeHuID = Replace(KeHuID, "下午", "")
        KeHuID = Replace(KeHuID, "\", "")
        KeHuID = Replace(KeHuID, "/", "")
        KeHuID = Replace(KeHuID, "年", "")
        KeHuID = Replace(KeHuID, "月", "")
        KeHuID = Replace(KeHuID, "日", "")
        KeHuID = Replace(KeHuID, " ", "")
        KeHuID = Replace(KeHuID, ".", "")
        KeHuID = Replace(KeHuID, "星期", "")
        KeHuID = Replace(KeHuID, "一", "")
        KeHuID = Replace(KeHuID, "二", "")
        KeHuID = Replace(KeHuID, "三", "")
        KeHuID = Replace(KeHuID, "四", "")
        KeHuID = Replace(KeHuID, "五", "")
        KeHuID = Replace(KeHuID, "六", "")
        KeHuID = Replace(KeHuID, "日", "")
        KeHuID = KeHuID & Int(10 * Rnd() + 1)
        MakeClientNumber = KeHuID
    End Function

    Private Sub FrmBars_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' On Error Resume Next lets closing go ahead even when Go was never called and T is
        ' Nothing.
        T.Abort()
    End Sub

    Private Sub FrmBars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shows the raw inputs before the worker starts writing its log below them.
        TextBox1.Text = T_MakeMSearchUrl & vbCrLf & vbCrLf & T_MakeMSearchName
    End Sub

    Public Sub Go()
        T = New Thread(AddressOf Search)
        T.Name = "阿里巴巴中国站"
        ' A background thread does not keep the process alive once the forms are gone.
        T.IsBackground = True
        T.Start()
    End Sub

    Private Sub Search()
        ' Any failing statement is skipped and execution resumes at the next one, so errors here
        ' never stop the loop.
        On Error Resume Next
        Dim SearchUrls() As String, SearchNames() As String
        Dim SoURL1 As String, SearchName1 As String
        Dim UrlCount As Integer
        SearchUrls = Split(T_MakeMSearchUrl, "https://")
        SearchNames = Split(T_MakeMSearchName, ";")
        UrlCount = UBound(SearchUrls)
        If UrlCount = 0 Then
            AddItem("完成", "")
            Exit Sub
        End If
        For i As Integer = 0 To UrlCount
            SoURL1 = SearchUrls(i)
            SearchName1 = SearchNames(i)
            If SoURL1 = "" Then
                Continue For
            Else
                SoURL1 = "https://" & SoURL1
            End If
            Dim Cls As New SumGetCls
            Dim SearchHtml As String = Cls.GetHtmlCode(SoURL1, "gb2312", aspcookies, SoURL1)
            ' The file is deleted and rewritten for each address, so it only ever holds the last
            ' page fetched.
            If File.Exists(Application.StartupPath & "\2_Co2.txt") Then File.Delete(Application.StartupPath & "\2_Co2.txt")
            File.AppendAllText(Application.StartupPath & "\2_Co2.txt", "网址：" & SoURL1 & vbCrLf & vbCrLf & vbCrLf & SearchHtml)
            ' The total member count is the text inside the navigation bar's count element,
            ' stripped of tags and spaces.
            Dim AllNum As String = Cls.GetContent(SearchHtml, "<em class=""sm-navigatebar-count"">", "</em>", 0)
            AllNum = Cls.DELHtml(AllNum)
            AllNum = Cls.DELSpace(AllNum)
            If Not IsNumeric(AllNum) Then
                AddItem("出错", "无法获取到 总数量，网址：" & SoURL1)
                ' A count that is not a number skips this address; the others still make tasks.
                Continue For
            End If
            ' AllPages is kept as text and is not checked to be numeric.
            Dim AllPages As String = Cls.GetContent(SearchHtml, "<span class=""total-page"">共", "页</span>", 0)
            ' The first href in the pager block is taken as the link used for collection.
            Dim SearchURL As String = Cls.GetContent(SearchHtml, "<div class=""page-bottom", "</div>", 0)
            SearchURL = Cls.GetContent(SearchURL, "href=""", """", 0)
            ' Removing "amp;" turns the HTML-escaped "&amp;" in the link back into "&".
            SearchURL = Replace(SearchURL, "amp;", "")

            ' Up to 30 members fit on the one page of the search itself.
            If SearchURL = "" And CInt(AllNum) > 30 Then
                AddItem("出错", "无法获取到 总数量，网址：" & SoURL1)
                Continue For
            ElseIf SearchURL = "" And 0 < CInt(AllNum) And CInt(AllNum) <= 30 Then
                SearchURL = SoURL1
            End If
            ' A count of zero means the search found no members, so no task is made for it.
            If AllNum = 0 Or Cls.IsNumber(AllNum) = False Then
                AddItem("出错", "按您输入的关键词及选择项搜索不到会员数据，请重新输入选择，网址：" & SoURL1)
                Continue For
            End If
            ' Fields are joined with "||" in the order SaveTaskToData takes them, so no field may
            ' contain "||". After an error message above, no task is saved.
            AddItem("保存", SearchURL & "||" & AllPages & "||" & AllNum & "||" & SearchName1)
            ' i runs from 1 to UrlCount, so the last address reports UrlCount of UrlCount. For example,
            ' "2||4" shows 50%.
            AddItem("进度", i & "||" & UrlCount)
            ' Five seconds between addresses paces the requests to the site.
            Thread.Sleep(5000)
        Next
        AddItem("完成", "")
    End Sub

    Private Sub SaveTaskToData(ByVal SoURL1 As String, ByVal AllPages As String, ByVal AllNum As String, ByVal TaskTitle2 As String)
        ' The time-based ID names both the task file and its database, linking the two.
        Dim KeHuID As String = MakeClientNumber()
        Dim MsgDataBase, MsgFilePath As String
        Try
            MsgFilePath = Application.StartupPath & "\Task\" & KeHuID & ".xml"
            MsgDataBase = Application.StartupPath & "\Data\" & KeHuID & ".mdb"
            ' If a task file with this ID already exists, the method returns without a message and
            ' no task is added.
            If Dir(MsgFilePath, vbNormal) <> "" Then
                Exit Sub
            End If
            Dim MyXmlTextwrite As New Xml.XmlTextWriter(MsgFilePath, Nothing)
            MyXmlTextwrite.Formatting = Xml.Formatting.Indented
            MyXmlTextwrite.WriteStartDocument()
            MyXmlTextwrite.WriteComment("阿里巴巴会员信息采集软件任务属性,下载地址：Http://www.vendor.example")
            MyXmlTextwrite.WriteStartElement("Task")
            MyXmlTextwrite.WriteAttributeString("Version", "10.9")
            Dim TaskTitle As String = TaskTitle2
            ' Brackets are removed only from the task name; ItemContext and the list's description
            ' column keep the original title.
            TaskTitle = Replace(TaskTitle, "[", "")
            TaskTitle = Replace(TaskTitle, "]", "")
            MyXmlTextwrite.WriteElementString("TaskName", TaskTitle)
            MyXmlTextwrite.WriteElementString("SearchType", "Co")
            MyXmlTextwrite.WriteElementString("AllNum", AllNum)
            MyXmlTextwrite.WriteElementString("FinishNum", "0")
            MyXmlTextwrite.WriteElementString("Plan", "0")
            MyXmlTextwrite.WriteElementString("LossTime", "00:00:00")
            MyXmlTextwrite.WriteElementString("SoUrl", SoURL1)
            MyXmlTextwrite.WriteElementString("ItemContext", TaskTitle2 & " " & "建立时间：" & Now())
            MyXmlTextwrite.WriteElementString("IfGetCompanyInfo", GetIFGetGSJS1)
            MyXmlTextwrite.WriteElementString("TaskState", "0")
            MyXmlTextwrite.WriteElementString("PageNum", "0")
            MyXmlTextwrite.WriteElementString("InfoNum", "0")
            MyXmlTextwrite.WriteElementString("GetTime", "0")
            MyXmlTextwrite.WriteElementString("GetEmail", "0")
            MyXmlTextwrite.WriteElementString("DbPath", MsgDataBase)
            MyXmlTextwrite.WriteEndElement()
            MyXmlTextwrite.WriteEndDocument()
            MyXmlTextwrite.Flush()
            MyXmlTextwrite.Close()
            Dim GetGSJS_Str As String
            If GetIFGetGSJS1 = True Then
                GetGSJS_Str = "是"
            Else
                GetGSJS_Str = "否"
            End If
            ' The row's subitems follow the XML fields in order, and Tag holds the XML path that
            ' identifies the task.
            With FrmSetup.Lv_List.Items.Add(TaskTitle, 0)
                .SubItems.AddRange(New String() {AllNum, CStr(0), CStr(0), "00:00:00", GetGSJS_Str, TaskTitle2 & " " & "建立时间：" & Now(), MsgDataBase})
                .SubItems.Add(SoURL1)
                .SubItems.Add("True")
                .Tag = MsgFilePath
            End With
            ' The task's database starts as a copy of the Mode.dll template. If this copy fails,
            ' the XML file and list row made above remain.
            FileCopy(Application.StartupPath & "\Mode.dll", MsgDataBase)

            AddItem("显示", "  建立任务成功！" & vbCrLf)

        Catch ex As Exception
            ' Any failure while writing the file, adding the row or copying is reported in the
            ' log, and the loop in Search goes on.
            AddItem("显示", "  建立任务失败！" & ex.Message & vbCrLf)
        End Try
    End Sub

End Class
