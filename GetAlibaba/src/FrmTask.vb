''' <summary>
''' 新建任务：每行一个关键词。一个关键词由 FrmBar 用浏览器读取搜索页，多个关键词由 FrmBars 逐个生成任务。
''' </summary>
Public Class FrmTask
    Private Const SearchUrl As String = "https://s.1688.com/company/company_search.htm?keywords="

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Words As New List(Of String)
        For Each Word As String In KeyWords.Lines
            If Word.Trim <> "" Then Words.Add(Word.Trim)
        Next
        If Words.Count = 0 Then Me.Label1.ForeColor = Color.Red : Exit Sub
        Dim Cls As New SumGetCls
        If Words.Count = 1 Then
            Dim Bar As New FrmBar
            Bar.ItemTitle.Text = Words(0)
            Bar.ItemContext.Text = Words(0) & " " & "建立时间：" & Now()
            Bar.KeyWords = Words(0)
            Bar.ReUrl = Cls.ChangeURL_gb2312_utf8(SearchUrl & Words(0), "gb2312")
            Bar.Show()
            Bar.WebBrowser1.Navigate(Bar.ReUrl)
        Else
            Dim Bars As New FrmBars
            ' FrmBars splits the addresses on "https://" and the names on ";", so both lists
            ' begin with an empty item and the names line up with the addresses.
            For Each Word As String In Words
                Bars.T_MakeMSearchUrl &= Cls.ChangeURL_gb2312_utf8(SearchUrl & Word, "gb2312")
                Bars.T_MakeMSearchName &= ";" & Word
            Next
            Bars.GetIFGetGSJS1 = Me.IfGetCompanyInfo.Checked
            Bars.Show()
            Bars.Go()
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmTask_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Company details can only be collected in the "企业版" edition, as in FrmTaskAdd.
        If Not SoftRegVer = "企业版" Then
            Me.IfGetCompanyInfo.Enabled = False
        Else
            Me.IfGetCompanyInfo.Text = "采集公司介绍等资料"
            Me.IfGetCompanyInfo.Enabled = True
        End If
    End Sub
End Class
