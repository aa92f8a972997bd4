''' <summary>
''' Builds a new collection task from this form's fields and registers it with FrmSetup. Saving
''' writes an indented XML task file under Task and adds a row to FrmSetup.Lv_List whose Tag is that
''' XML path and whose column 7 is the task's .mdb path. It then creates that database by copying
''' Mode.dll. If a task of the same name exists and the user confirms, the old row and both of its
''' files are removed first. On load, the form makes FrmSetup its owner and enables the company-info
''' option only for one SoftRegVer value; the link opens SoUrl in FrmIE.
''' </summary>
Public Class FrmTaskAdd
    Dim AlibabaUrl As String
    Public SearchType As String  '区分当前操作
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty name only turns Label1 red; no file or list row is touched.
        If Me.ItemTitle.Text = "" Then Me.Label1.ForeColor = Color.Red : Exit Sub
        ' Both paths come from the title, so the title "abc" gives Task\abc.xml and Data\abc.mdb.
        Dim XmlName As String = Application.StartupPath & "\Task\" & Me.ItemTitle.Text & ".xml"
        Dim DbName As String = Application.StartupPath & "\Data\" & Me.ItemTitle.Text & ".mdb"
        If IO.File.Exists(XmlName) Then
            If MessageBox.Show("此任务已存在,确定将覆盖原任务!", "警告", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                Try
                    Dim C As Int16 = FrmSetup.Lv_List.Items.Count - 1
                    Dim I As Integer
                    ' Any error while removing the old task is swallowed, so the overwrite goes
                    ' ahead even if a delete failed.
                    For I = 0 To C
                        If FrmSetup.Lv_List.Items.Item(I).Tag = XmlName Then
                            Kill(FrmSetup.Lv_List.Items.Item(I).Tag)
                            ' Index 7 holds DbName: the item text is 0, then AddRange fills 1
                            ' through 7, ending with DbName.
                            IO.File.Delete(FrmSetup.Lv_List.Items.Item(I).SubItems(7).Text)
                            FrmSetup.Lv_List.Items.RemoveAt(I)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            Else
                Exit Sub
            End If
        End If
        Try
            ' Characters that are not allowed in a file name make this throw, which lands in the
            ' Catch below.
            Dim xmlw As New System.Xml.XmlTextWriter(XmlName, Nothing)
            xmlw.Formatting = System.Xml.Formatting.Indented '子节点缩进
            xmlw.WriteStartDocument() '开始文档
            xmlw.WriteComment("阿里巴巴会员信息采集软件任务属性,下载地址：Http://www.collector-soft.example") '注释
            xmlw.WriteStartElement("Task") '写第一个根节点
            xmlw.WriteAttributeString("Version", "10.9") '属性
            xmlw.WriteElementString("SearchType", Me.SearchType)
            xmlw.WriteElementString("TaskName", Me.ItemTitle.Text)
            xmlw.WriteElementString("AllNum", Me.AllNum.Text)
            ' Progress counters and state start at zero for a fresh task.
            xmlw.WriteElementString("FinishNum", "0")
            xmlw.WriteElementString("Plan", "0")
            xmlw.WriteElementString("LossTime", "00:00:00")
            xmlw.WriteElementString("SoUrl", Me.SoUrl.Text)
            xmlw.WriteElementString("ItemContext", Me.ItemContext.Text)
            ' The Boolean is converted implicitly and written as "True" or "False".
            xmlw.WriteElementString("IfGetCompanyInfo", Me.IfGetCompanyInfo.Checked)
            xmlw.WriteElementString("TaskState", "0")
            xmlw.WriteElementString("PageNum", "0")
            xmlw.WriteElementString("InfoNum", "0")
            xmlw.WriteElementString("GetTime", "0")
            xmlw.WriteElementString("GetEmail", "0")
            xmlw.WriteElementString("DbPath", DbName)
            xmlw.WriteEndElement() '写第一个根节点结束
            xmlw.WriteEndDocument() '结束
            xmlw.Flush()
            xmlw.Close()
            Dim GetCo As String
            If Me.IfGetCompanyInfo.Checked Then
                GetCo = "是"
            Else
                GetCo = "否"
            End If
            With FrmSetup
                Dim L_Item As ListViewItem = .Lv_List.Items.Add(Me.ItemTitle.Text, 0)
                ' Changing this column order moves DbName off index 7, which the overwrite step
                ' relies on.
                L_Item.SubItems.AddRange(New String() {Me.AllNum.Text, "0", "0", "00:00:00", GetCo, Me.ItemContext.Text, DbName})
                L_Item.SubItems.Add(Me.SoUrl.Text)
                ' This column keeps the raw Boolean text, while column 5 holds the display form.
                L_Item.SubItems.Add(CType(Me.IfGetCompanyInfo.Checked, String))
                L_Item.Tag = XmlName
            End With
            FileCopy(Application.StartupPath & "\Mode.dll", DbName)
            ' The form closes before the optional FrmTask is shown, so CheckBox1 is read after
            ' Close.
            Me.Close()
            If Me.CheckBox1.Checked Then
                FrmTask.Show()
                FrmTask.Owner = FrmSetup
            End If
        Catch ex As Exception
            ' Every failure in the block, including list or copy errors, is reported as a bad task
            ' name.
            MessageBox.Show("任务名称出错，只能是中英文或数字！", "警告", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The stored address keeps "&amp;", so it is turned back into "&" before browsing.
            AlibabaUrl = Replace(Me.SoUrl.Text, "&amp;", "&")
            FrmIE.IfshowTrue = True
            FrmIE.Show()
            FrmIE.WebBrowser1.Navigate(AlibabaUrl)
            FrmIE.Owner = FrmSetup
        Catch ex As Exception
            MessageBox.Show(AlibabaUrl & vbCrLf & ex.Message, "出错", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FrmTaskAdd_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Owner = FrmSetup
        ' The company-info option stays disabled unless SoftRegVer equals this exact string.
        If Not SoftRegVer = "企业版" Then
            Me.IfGetCompanyInfo.Enabled = False
        Else
            Me.IfGetCompanyInfo.Text = "采集公司介绍等资料"
            Me.IfGetCompanyInfo.Enabled = True
        End If
    End Sub


End Class
