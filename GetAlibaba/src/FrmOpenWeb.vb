' Loads a member's Alibaba profile page in a WebBrowser, polls its rendered text on a timer, and
' writes profile fields into a DataList row over OLE DB. The caller must set the public fields
' before the form loads, because Load builds the URL from AlibabaID1. Each finished page load
' starts Timer1. Each tick then either reads the page or, after DataListSearchMaxTime ticks, saves
' a "-" placeholder row and closes the form.
Imports System.Data.OleDb
Public Class FrmOpenWeb
    Public ID1 As String
    Public AlibabaID1 As String
    Public ComName1 As String
    Public LinkMan1, MemberType1 As String
    Public Sex1 As String
    Public Duty1 As String
    Public Strconn1 As String
    Private Sub FrmOpenWeb_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' The form continues only when both registration flags are True and the edition is 企业版.
        ' Otherwise it closes before navigating, so the timer never starts.
        If SoftRegTrue = False Or DalvaBexTrue = False Or SoftRegVer <> "企业版" Then
            Me.Close()
            MessageBox.Show("您不是企业版用户，不能使用此功能。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        WebBrowser1.Navigate("http://profile.china.alibaba.com/user/" & AlibabaID1 & ".html")
    End Sub
    ''' <summary>
    ''' The tick counter is never reset, so the timeout counts every tick across all navigations in
    ''' this form instance.
    ''' </summary>
    Dim n As Integer = 0
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        n = n + 1
        Label1.Text = n
        If n > DataListSearchMaxTime Then
            Timer1.Enabled = False
            ' The "-" in P_RegTime and empty strings elsewhere mark the row as timed out, and
            ' DataListSearchTrue signals the caller.
            SaveData("-", "", "", "", "", "", "")
            DataListSearchTrue = True
            Me.Close()
            Exit Sub
        End If
        Dim PageSource As String
        PageSource = WebBrowser1.Document.Body.InnerText()
        Dim sumGet As New SumGetCls, RegDate As String, R_Date As String
        If InStr(PageSource, "该用户不存在或已注销") > 0 Then
            ' Polling stops here, and the next DocumentCompleted turns it back on. For members
            ' without 诚信通, ComSite stays "".
            Timer1.Enabled = False
            Dim ComSite As String = ""
            If InStr(MemberType1, "诚信通") > 0 Then
                ComSite = "http://" & AlibabaID1 & ".cn.alibaba.com"
            End If
            Dim ComSiteHtml As String = sumGet.GetPageCode(ComSite, "Default", 120000, False, "", 0, "", "", "", Nothing)
            ' This takes the first profile URL that matches the pattern in the company site HTML.
            Dim ComDetailLink As String = sumGet.GetRegValue(ComSiteHtml, "http://profile.china.alibaba.com/user/.*.html")
            WebBrowser1.Navigate(ComDetailLink)
            Exit Sub
        End If
        TextBox1.Text = PageSource

        ' Each field is the text between one label and the label after it in the page's inner
        ' text.
        RegDate = sumGet.GetContent(PageSource, "注册时间：", "经 验 值", 0)
        R_Date = sumGet.GetContent(PageSource, "社区职务：", "注册时间", 0) '有问题
        Dim C_Experience As String = sumGet.GetContent(PageSource, "经 验 值：", "最近登录时间", 0)
        Dim C_Logintime As String = sumGet.GetContent(PageSource, "最近登录时间：", "财 富 值", 0)
        Dim C_Wealth As String = sumGet.GetContent(PageSource, "财 富 值：", "生意经提问数", 0)
        Dim _Duty As String
        _Duty = sumGet.GetContent(PageSource, "工作经历", "职    务：", 0)
        ' A slice containing 先生 yields "先生". Anything else, including an empty slice, yields "女士".
        If InStr(_Duty, "先生") > 0 Then
            _Duty = "先生"
        Else
            _Duty = "女士"
        End If

        Dim locaTemp As String = sumGet.GetContent(PageSource, "职    务：", "所 在 地", 0)
        If RegDate <> "" Then
        End If
    End Sub

    ''' <summary>
    ''' OLE DB binds ? placeholders by position, so the AddWithValue calls must follow the SET
    ''' column order, ending with id. Nothing arguments are bound as "".
    ''' </summary>
    Private Sub SaveData(ByVal P_RegTime As String, ByVal C_Experience As String, ByVal C_Logintime As String, ByVal C_Wealth As String, ByVal C_Clubstuff As String, ByVal _Duty As String, ByVal _Sex As String)
        On Error Resume Next
        Dim ConnDB As New System.Data.OleDb.OleDbConnection(Strconn1)
        Dim SaveSql As String
        Dim SaveDuty As String, SaveSex As String
        ConnDB.Open()
        SaveSql = "update [DataList] set P_RegTime = ?,C_Experience = ?,C_Logintime = ?,C_Wealth = ?,C_Clubstuff = ?,Duty = ?,Sex = ? where id =?"
        ' Free members store the values passed in, while other members keep the Duty1 and Sex1
        ' values supplied by the caller.
        If MemberType1 = "免费会员" Then
            SaveDuty = _Duty
            SaveSex = _Sex
        Else
            SaveDuty = Duty1
            SaveSex = Sex1
        End If
        Dim SaveCom As New OleDbCommand(SaveSql, ConnDB)
        SaveCom.Parameters.AddWithValue("@P_RegTime", If(P_RegTime, ""))
        SaveCom.Parameters.AddWithValue("@C_Experience", If(C_Experience, ""))
        SaveCom.Parameters.AddWithValue("@C_Logintime", If(C_Logintime, ""))
        SaveCom.Parameters.AddWithValue("@C_Wealth", If(C_Wealth, ""))
        SaveCom.Parameters.AddWithValue("@C_Clubstuff", If(C_Clubstuff, ""))
        SaveCom.Parameters.AddWithValue("@Duty", If(SaveDuty, ""))
        SaveCom.Parameters.AddWithValue("@Sex", If(SaveSex, ""))
        SaveCom.Parameters.AddWithValue("@id", If(Me.ID1, ""))
        SaveCom.ExecuteNonQuery()
        SaveCom.Dispose()
        SaveSql = Nothing
        ConnDB.Close()
        ConnDB.Dispose()
    End Sub

    ''' <summary>
    ''' Enabling the timer only after a page has loaded means each tick reads a loaded document.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        Timer1.Enabled = True
    End Sub
End Class
