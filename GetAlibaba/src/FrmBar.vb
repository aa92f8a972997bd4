''' <summary>
''' Waits for a search page to load in the embedded browser, reads the total hit count and the
''' second-page link from its HTML, and hands both to FrmTaskAdd. Button1 resets the bar and
''' navigates to ReUrl. Timer1 then advances the bar by 5 per tick and, once it reads 100, calls
''' ShowIt on every tick until ShowIt closes the form. ShowIt can return without closing when the
''' count exceeds 30 but no next-page link is found, so later ticks retry it; the counters i and ti
''' cap those retries. Each failure path closes this form, shows a message box and reopens FrmTask.
''' </summary>
Public Class FrmBar

    Public KeyWords As String
    Public ReUrl As String
    ''' <summary>
    ''' Counts ShowIt calls that found more than 30 hits but no next-page link; once it passes 100
    ''' the search is abandoned.
    ''' </summary>
    Dim i As Integer

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        On Error Resume Next
        If WebBrowser1.IsBusy = True Then
        Else

        End If
    End Sub

    Private Sub ShowIt()
        On Error Resume Next
        Dim scls As New SumGetCls
        Dim SumString As String = WebBrowser1.Document.Body.InnerHtml
        If InStr(SumString, "找不到和您查询条件相符") > 0 Or InStr(SumString, "没有找到和您查询条件相符的") > 0 Then Me.Close() : MessageBox.Show("没有相关资料，请重新搜索！", "提示") : FrmTask.Show() : Exit Sub
        Dim AllNum As String
        ' Each branch reads the text between the same two markers, so KeyWords does not change the
        ' count.
        If KeyWords = "" Then
            AllNum = scls.GetContent(SumString, "共找到", "条", 0)
        ElseIf KeyWords = "B按分类搜索" Then
            AllNum = scls.GetContent(SumString, "共找到", "条", 0)
        Else
            AllNum = scls.GetContent(SumString, "共找到", "条", 0)
        End If
        AllNum = scls.DELHtml(AllNum)
        AllNum = scls.DELSpace(AllNum)
        AllNum = Replace(AllNum, "<em>", "")
        AllNum = Replace(AllNum, "</em>", "")
        AllNum = Replace(AllNum, "<EM>", "")
        AllNum = Replace(AllNum, "</EM>", "").Trim
        ' Takes the href of the next-page link pointing at page 2; an empty result is treated as
        ' having no second page.
        Dim pageurl As String = scls.GetContent(SumString, "<A class=page-next href=""", """ rel=nofollow target=_self beginPage=""2"">", 0)
        ' Turns "&amp;" into "&", so "a?b=1&amp;c=2" becomes "a?b=1&c=2"; the whole link is
        ' lowercased too.
        pageurl = Replace(pageurl.ToLower, "amp;", "").Trim
        If Not IsNumeric(AllNum) Then Me.Close() : MessageBox.Show("获取不到总数量!请再重试一次；" & vbNewLine & "多次无效请联系深维公司升级软件。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information) : FrmTask.Show() : Exit Sub
        ' With more than 30 hits and no link, the call exits and the next timer tick reads the
        ' page again.
        If pageurl = "" And CInt(AllNum) > 30 Then
            i = i + 1
            If i > 100 Then Me.Close() : MessageBox.Show("获取不到内容!请再重试一次；" & vbNewLine & "多次无效请联系深维公司升级软件。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information) : FrmTask.Show() : Exit Sub
            Exit Sub
        End If
        ' Up to 30 members fit on the one page of the search itself.
        If pageurl = "" And 0 < CInt(AllNum) And CInt(AllNum) <= 30 Then pageurl = ReUrl
        FrmTaskAdd.ItemTitle.Text = ItemTitle.Text
        FrmTaskAdd.AllNum.Text = AllNum
        FrmTaskAdd.ItemContext.Text = ItemContext.Text
        FrmTaskAdd.SoUrl.Text = pageurl
        FrmTaskAdd.SearchType = "Co"
        FrmTaskAdd.Show()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Counts timer ticks; at 200 the form gives up whatever the progress.
    ''' </summary>
    Private ti As Integer
    Private tti As Integer
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        ProgressBar1.Increment(5)
        ti = ti + 1
        If ti >= 200 Then Me.Close() : MessageBox.Show("信息获取出错!请再重试一次。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information) : FrmTask.Show() : Exit Sub
        Label1.Text = ProgressBar1.Value & "%"
        If ProgressBar1.Value = 100 Then ShowIt()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ProgressBar1.Value = 1
        WebBrowser1.Navigate(ReUrl)
    End Sub

    Private Sub FrmBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
