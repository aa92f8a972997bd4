''' <summary>
''' Settings dialog: on load it copies the program's current setting values into its controls, and
''' on save it writes those controls back into two XML files beside the executable. Config.xml is
''' written first, under its Configuration element, and LoadConfig is then called. Root.xml is
''' written next, under its Root element, and LoadRoot is then called. Any failure shows an error
''' box and leaves the form open. The proxy checkbox enables or disables the proxy fields, and the
''' tray-icon checkbox changes FrmSetup's icon at once, before anything is saved.
''' </summary>
Public Class FrmSystem

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes without writing either file, but a tray-icon change made through Sys_SoftIcoTrue
        ' has already been applied.
        Me.Close()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim XMLDOC As New Xml.XmlDocument
            XMLDOC.Load(Application.StartupPath & "\Config.xml")
            ' If any named element is missing, its indexer returns Nothing and the assignment
            ' throws. Save is never reached, so Config.xml stays unchanged and Root.xml is not
            ' touched.
            XMLDOC("Configuration")("HttpTimeout").InnerText = Sys_HttpTimeout.Value
            XMLDOC("Configuration")("TautologyNum").InnerText = Sys_TautologyNum.Value
            XMLDOC("Configuration")("ReWebNum").InnerText = Sys_ReWebNum.Value
            XMLDOC("Configuration")("RuningTaskNum").InnerText = Sys_RuningTaskNum.Value
            ' Boolean and numeric control values are stored as their string form, so a checked box
            ' is written as "True".
            XMLDOC("Configuration")("SoftIcoTrue").InnerText = Sys_SoftIcoTrue.Checked
            XMLDOC("Configuration")("chkUseProxy").InnerText = Sys_chkUseProxy.Checked
            XMLDOC("Configuration")("txtProxyAddress").InnerText = Sys_txtProxyAddress.Text
            XMLDOC("Configuration")("txtUserName").InnerText = Sys_txtUserName.Text
            XMLDOC("Configuration")("txtPassword").InnerText = Sys_txtPassword.Text
            XMLDOC("Configuration")("txtDomain").InnerText = Sys_txtDomain.Text
            XMLDOC("Configuration")("txtProxyPort").InnerText = Sys_txtProxyPort.Text
            XMLDOC("Configuration")("Test_Url").InnerText = Sys_Test_Url.Text
            XMLDOC("Configuration")("Reptile_Name").InnerText = Sys_Reptile_Name.Text
            XMLDOC("Configuration")("GetNum").InnerText = Sys_GetNum.Value
            XMLDOC("Configuration")("JianGeTime").InnerText = Sys_JianGeTime.Value
            XMLDOC("Configuration")("ReTime").InnerText = Sys_ReTime.Value
            XMLDOC("Configuration")("DataNum").InnerText = Sys_DataNum.Value
            ' Keeps a multi-line list in one element, with its lines separated by CRLF.
            XMLDOC("Configuration")("EmailReURLstr").InnerText = Join(TextBox1.Lines, vbCrLf)
            XMLDOC("Configuration")("GetEmailMaxTime").InnerText = GetEmailMaxTimeV.Value
            XMLDOC("Configuration")("DataListSearchMaxTime").InnerText = DataListSearchMaxTimeInt.Value
            XMLDOC("Configuration")("IFOpenAlibabaSiteURL").InnerText = IFOpenAlibabaSiteURL.Checked
            XMLDOC.Save(Application.StartupPath & "\Config.xml")
            XMLDOC = Nothing
            Call LoadConfig()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' Runs only if Config.xml was saved; if this part fails, Config.xml and LoadConfig have
        ' already taken effect.
        Try
            Dim XMLDOC As New Xml.XmlDocument
            XMLDOC.Load(Application.StartupPath & "\Root.xml")
            XMLDOC("Root")("IFDelAlibabaUrl").InnerText = IFDelAlibabaUrl.Checked
            XMLDOC("Root")("IFReNum").InnerText = IFReNum.Checked
            XMLDOC.Save(Application.StartupPath & "\Root.xml")
            XMLDOC = Nothing
            Call LoadRoot()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "出错1", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' The form closes before the success message appears.
        Me.Close()
        MessageBox.Show("设置成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub SetupEnabled()
        ' Every proxy field and Button3 follow the checkbox together.
        Sys_txtProxyAddress.Enabled = Sys_chkUseProxy.Checked
        Sys_txtUserName.Enabled = Sys_txtProxyAddress.Enabled
        Sys_txtPassword.Enabled = Sys_txtProxyAddress.Enabled
        Sys_txtDomain.Enabled = Sys_txtProxyAddress.Enabled
        Sys_txtProxyPort.Enabled = Sys_txtProxyAddress.Enabled
        Sys_Test_Url.Enabled = Sys_txtProxyAddress.Enabled
        Button3.Enabled = Sys_txtProxyAddress.Enabled
    End Sub

    Private Sub FrmSystem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A failing assignment is skipped and the remaining ones still run; for example, a value
        ' outside a NumericUpDown's range leaves that control at its designer value.
        On Error Resume Next
        ' The control shows seconds: an HttpTimeout of 30000 displays as 30.
        Sys_HttpTimeout.Value = HttpTimeout / 1000
        Sys_TautologyNum.Value = TautologyNum
        Sys_ReWebNum.Value = ReWebNum
        Sys_RuningTaskNum.Value = RuningTaskNum
        Sys_SoftIcoTrue.Checked = SoftIcoTrue
        ' CheckedChanged fires only if this changes the checkbox value, so SetupEnabled may not
        ' run during load.
        Sys_chkUseProxy.Checked = chkUseProxy
        Sys_txtProxyAddress.Text = txtProxyAddress
        Sys_txtUserName.Text = txtUserName
        Sys_txtPassword.Text = txtPassword
        Sys_txtDomain.Text = txtDomain
        Sys_txtProxyPort.Text = txtProxyPort
        Sys_Test_Url.Text = Test_Url
        Sys_Reptile_Name.Text = Reptile_Name
        Sys_GetNum.Value = GetNum
        Sys_JianGeTime.Value = JianGeTime
        Sys_ReTime.Value = ReTime
        Sys_DataNum.Value = DataNum

        IFDelAlibabaUrl.Checked = T_IFDelAlibabaUrl
        IFReNum.Checked = T_IFReNum

        TextBox1.Text = EmailReURLstr

        GetEmailMaxTimeV.Value = GetEmailMaxTime

        DataListSearchMaxTimeInt.Value = DataListSearchMaxTime
        IFOpenAlibabaSiteURL.Checked = T_IFOpenAlibabaSiteURL
    End Sub

    Private Sub Sys_SoftIcoTrue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sys_SoftIcoTrue.CheckedChanged
        ' This also runs when Load sets the checkbox, if the value changes.
        FrmSetup.Notifyicon.Visible = Sys_SoftIcoTrue.Checked
    End Sub

    Private Sub Sys_chkUseProxy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sys_chkUseProxy.CheckedChanged
        SetupEnabled()
    End Sub

End Class
