Imports System.Data.OleDb
''' <summary>
''' 填补邮箱：逐个把没有邮箱的会员交给隐藏的 SearchEmail，SearchEmail 完成后重新打开 TimerGo 继续下一个。
''' </summary>
Public Class FrmSearchEmail2
    Public TaskDataFilePath As String
    ''' <summary>
    ''' Kept after the click so that each SearchEmail started by the timer is handed the same
    ''' connection string.
    ''' </summary>
    Dim Strconn As String
    Dim DataListdv As New DataView
    ''' <summary>
    ''' Position in DataListdv of the next member to hand out. It is reset to 0 on each start, so a
    ''' new run reloads the rows and begins again from the first.
    ''' </summary>
    Dim DataListGetID As Integer
    ''' <summary>
    ''' Run flag. StopSearch clears it, so a tick that arrives after Stop returns without opening
    ''' another SearchEmail.
    ''' </summary>
    Dim Strue As Boolean = False

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            Strconn = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source =" & TaskDataFilePath
            Dim conn As New OleDbConnection(Strconn)
            conn.Open()
            Dim ds As New DataSet
            ' Only rows whose email is NULL are loaded. A row holding an empty string is treated
            ' as already filled and is skipped.
            Dim da As New OleDbDataAdapter("select ID,CompanyName,Url from [DataList] where email is null", conn)
            da.Fill(ds, "DataList")
            conn.Close()
            conn.Dispose()
            DataListdv.Table = ds.Tables("DataList")
            DataListGetID = 0
            TextBox1.AppendText(Now & " 开始，共有 " & DataListdv.Count & " 个会员需要填补邮箱" & vbCrLf)
            Strue = True
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = True
            TimerGo.Enabled = True
        Catch ex As Exception
            MessageBox.Show("读取任务数据出错！" & ex.Message, "出错", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Hands one row to a new SearchEmail. The timer stays off until that SearchEmail is done.
    ''' </summary>
    Private Sub TimerGo_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerGo.Tick
        ' The timer is switched off before anything else. If the run has stopped, it stays off.
        TimerGo.Enabled = False
        If Strue = False Then Exit Sub
        ' Example: with 3 rows, the first three ticks hand out rows 0, 1 and 2. On the fourth tick
        ' the index is 3, which is at least the count of 3, so the run ends.
        If DataListGetID >= DataListdv.Count Then
            StopSearch()
            TextBox1.AppendText(Now & " 全部完成！" & vbCrLf)
            Exit Sub
        End If
        Dim Row As DataRow = DataListdv(DataListGetID).Row
        ' The index advances before the form opens, so the next tick never hands out this row
        ' again, whatever the SearchEmail does.
        DataListGetID = DataListGetID + 1
        Dim Frm As New SearchEmail
        Frm.EStrconn = Strconn
        Frm.Eid = CInt(Row("ID"))
        Frm.EConame = Row("CompanyName").ToString
        Frm.EURL = Row("Url").ToString
        ' The option controls are read on each tick, so a change made during a run applies from
        ' the next member on.
        Frm.compart = compart.Text
        Frm.MaxInt = MaxInt.Value
        Frm.SleepInt = SleepInt.Value
        Frm.IFSaveOne = IFSaveOne.Checked
        Frm.IfSearchBaidu = IfSearchBaidu.Checked
        Frm.IFSearchCom = IFSearchCom.Checked
        Frm.IFSearchLinkMan = IFSearchLinkMan.Checked
        Frm.Show()
        Frm.Go()
    End Sub

    Private Sub StopSearch()
        Strue = False
        TimerGo.Enabled = False
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = False
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        StopSearch()
        TextBox1.AppendText(Now & " 已停止" & vbCrLf)
    End Sub
End Class
