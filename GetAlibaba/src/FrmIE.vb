''' <summary>
''' Hosts a web browser so a site's cookies can be captured into the shared aspcookies value for
''' later collection runs. Each finished page load copies the document cookie into TextBox1. Button1
''' then stores the textbox contents and closes the form.
''' </summary>
Public Class FrmIE
    ''' <summary>
    ''' When True before the form loads, the start page is not loaded and Button1 is hidden.
    ''' </summary>
    Public IfshowTrue As Boolean = False

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.WebBrowser1.Navigate(txtUrl.Text)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        If WebBrowser1.Document.Cookie = "" Then
            MessageBox.Show("没有获取到网站Cookies！请重试...", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Reads the textbox rather than the browser, so manual edits to the cookie are kept.
        aspcookies = TextBox1.Text
        Me.Close()

        MessageBox.Show("请重新开始采集！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        On Error Resume Next
        ' Skips loads that finish while the browser is still busy, so only the final page's cookie
        ' is copied.
        If WebBrowser1.IsBusy Then Exit Sub
        aspcookies = WebBrowser1.Document.Cookie
        TextBox1.Text = aspcookies
    End Sub

    Private Sub FrmIE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IfshowTrue = False Then
            WebBrowser1.Navigate(txtUrl.Text)
        Else
            Button1.Visible = False
        End If

    End Sub

    Private Sub WebBrowser1_StatusTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WebBrowser1.StatusTextChanged
        Txtbar.Text = WebBrowser1.StatusText.ToString
        txtUrl.Text = WebBrowser1.Url.ToString()
    End Sub
End Class
