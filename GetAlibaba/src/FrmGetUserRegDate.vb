''' <summary>
''' Fills in missing member registration dates in an Access task database by fetching each member's
''' credit-detail page. Start builds the Jet connection string from TaskDataFilePath, raises the
''' Strue flag and runs LoadData on a background thread. LoadData walks the matching rows and calls
''' Search for each one; Search fetches the page, extracts the date, shows it and, when allowed,
''' hands it to SaveData. Every UI update from the worker goes through AddItem, which moves it onto
''' the form's thread. Stop only lowers the flag and resets the buttons, while Timer1 displays the
''' elapsed run time.
''' </summary>
Public Class FrmGetUserRegDate

    '任务名称
    Public TaskName As String
    Public TaskDataFilePath As String
    ''' <summary>
    ''' Built by Start and read by both LoadData (through Go) and SaveData, which opens its own
    ''' connection for each row.
    ''' </summary>
    Dim Strconn As String
    Dim T As Threading.Thread
    Dim Strue As Boolean = False
    ''' <summary>
    ''' Elapsed hours, minutes and seconds shown by Timer1; Start zeroes them for each run.
    ''' </summary>
    Dim h, m, s As Integer
    Dim DoTimes As String
    ''' <summary>
    ''' Fetch counter for the pause in OpenWeb; Start does not reset it, so the count carries across
    ''' runs.
    ''' </summary>
    Dim OpenWebNum As Integer
    Delegate Sub AddItemCallback(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
    ''' <summary>
    ''' Called from the worker thread; off the UI thread it calls itself again through Invoke, which
    ''' waits for the UI thread, so the worker stalls until each update is applied. The "完成" kind
    ''' ends a run by restoring the buttons and stopping Timer1; "显示" adds a result row with Str2
    ''' and Str3 as sub-items; any other kind appends Str1 to the log.
    ''' </summary>
    Private Sub AddItem(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
        On Error Resume Next
        If ListView1.InvokeRequired Then
            Dim d As New AddItemCallback(AddressOf AddItem)
            Me.Invoke(d, StrType, Str1, Str2, Str3)
        Else
            If StrType = "完成" Then
                Me.TextBox1.Text = Date.Now & " " & Str1
                ToolStripButton1.Enabled = True
                ToolStripButton2.Enabled = False
                Timer1.Enabled = False
            ElseIf StrType = "显示" Then
                ' The list is emptied before adding once it holds more than DataNum rows, so it
                ' never keeps more than DataNum + 1 rows.
                If Me.ListView1.Items.Count > DataNum Then
                    Me.ListView1.Items.Clear()
                End If
                With Me.ListView1.Items
                    With .Add(Str1, 0).SubItems
                        .AddRange(New String() {Str2, Str3})
                    End With
                End With
            Else
                ' Caps log growth: past 25000 characters the log restarts with only the new line.
                If TextBox1.TextLength > 25000 Then
                    TextBox1.Clear()
                End If
                TextBox1.Text = TextBox1.Text & vbCrLf & Str1
                '滚动到插入符位置
                TextBox1.SelectionStart = TextBox1.Text.Length
                TextBox1.ScrollToCaret()
            End If
        End If
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Try
            TextBox1.Text = "开始 " & DateTime.Now
            Strconn = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source =" & TaskDataFilePath
            ' Set before the worker starts, which stops at once while it is False.
            Strue = True

            T = New Threading.Thread(AddressOf Go)
            T.IsBackground = True
            T.Start()
            Timer1.Enabled = True
            h = 0
            m = 0
            s = 0
            ToolStripButton1.Enabled = False
            ToolStripButton2.Enabled = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Go()
        LoadData(Strconn)
    End Sub

    Private Sub LoadData(ByVal _strConTask As String)
        Try
            Dim DataAdapterTask As OleDb.OleDbDataAdapter
            Dim DataSetTask As DataSet
            Dim DataTableTask As DataTable
            Dim DataViewTask As DataView
            Dim IntTask As Integer
            Dim IntResultTask As Integer
            Dim ComTask As OleDb.OleDbConnection
            Dim strSQL As String
            Dim ID As String
            Dim AlibabaID As String
            Dim CompanyName As String
            ComTask = New OleDb.OleDbConnection(_strConTask)
            ComTask.Open()
            ' Only rows whose MemberType contains 诚信通 and whose MemberRegDate is still null are
            ' picked, so rows given a date by an earlier run are skipped.
            strSQL = "select ID,CompanyName,AlibabaID from [DataList] where MemberType like '%诚信通%' and MemberRegDate is null"
            DataAdapterTask = New OleDb.OleDbDataAdapter(strSQL, ComTask)
            DataSetTask = New DataSet
            DataAdapterTask.Fill(DataSetTask, "DataList")
            DataTableTask = DataSetTask.Tables("DataList")
            DataViewTask = New DataView    '视图
            DataViewTask.Table = DataTableTask
            ' For an empty result Count - 1 is -1, so the loop body never runs and the run goes
            ' straight to completion.
            IntResultTask = DataViewTask.Count - 1
            For IntTask = 0 To IntResultTask
                ' The stop flag is checked once per row, so Stop takes effect only after the
                ' current page fetch and save finish. A worker that Start has since replaced
                ' stops too.
                If Strue = False Or T IsNot Threading.Thread.CurrentThread Then
                    ComTask.Close()
                    Exit Sub
                End If
                ID = ""
                AlibabaID = ""
                CompanyName = ""
                ID = DataViewTask(IntTask).Row(0).ToString()
                CompanyName = DataViewTask(IntTask).Row(1).ToString()
                AlibabaID = DataViewTask(IntTask).Row(2).ToString()
                AddItem("状态", DateTime.Now & " 会员：" & AlibabaID & "开始...", "", "")
                Search(ID, AlibabaID, CompanyName)
            Next
            ComTask.Close()
            ComTask.Dispose()
            ' A worker that Start has replaced leaves the end of the run to the new one.
            If T Is Threading.Thread.CurrentThread Then AddItem("完成", "全部完成！", "", "")
        Catch ex As Exception
            ' Any error while reading the table ends the run through the "完成" path, so the buttons
            ' and timer reset just as after a normal finish.
            AddItem("完成", "读取任务数据出错！" & ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Called by LoadData once per row; errors are swallowed here, so a failing row never stops the
    ''' loop.
    ''' </summary>
    Private Sub Search(ByVal _ID As Integer, ByVal _AlibabaID As String, ByVal _CompanyName As String)
        On Error Resume Next
        Dim Str1, StrResult As String
        Dim SumGetCls As SumGetCls
        Dim Url As String = "http://" & _AlibabaID & ".1688.com/page/creditdetail.htm"
        SumGetCls = New SumGetCls
        Str1 = SumGetCls.GetPageCode(Url, "Default", 120000, False, "", 0, "", "", "", Nothing) '获取整个HTML
        ' Counted after every fetch, whether or not the fetch succeeded.
        OpenWeb()
        ' A page that could not be fetched is neither shown nor saved, so a later run tries the
        ' row again.
        If Str1 = "" Then
            AddItem("状态", ">> 打开网页失败！" & Url, "", "")
            Exit Sub
        End If
        ' Two page layouts are tried: if the first pair of markers finds nothing, the second pair
        ' is used.
        StrResult = SumGetCls.GetContent(Str1, "<span class=""item-title"" >成立时间：</span>", "<span class=""verified"">", 0)
        If StrResult = "" Then
            StrResult = SumGetCls.GetContent(Str1, "<span class=""attr"">成立日期：</span>", "</li>", 0) '可能是这样
        End If
        StrResult = SumGetCls.DELHtml(StrResult)
        StrResult = SumGetCls.DELSpace(StrResult)
        ' Reported as a success even when neither marker matched and StrResult is empty.
        AddItem("状态", ">> 填补会员注册时间 成功！", "", "")
        AddItem("显示", _AlibabaID, _CompanyName, StrResult)
        ' The date has already been added to the list at this point, so it is shown even when it
        ' is not saved.
        If SoftRegTrue = False Or DalvaBexTrue = False Then
            AddItem("状态", "未注册用户不能保存会员注册时间！请升级为注册用户！", "", "")
            Exit Sub
        End If
        If DalvaBexTrue Then SaveData(StrResult, _ID)
    End Sub

    ''' <summary>
    ''' Opens a fresh connection for each update. The positional ? parameters are bound in the order
    ''' they are added, date first and then ID, so that order must stay.
    ''' </summary>
    Private Sub SaveData(ByVal _Str As String, ByVal ID As String)
        On Error Resume Next
        Dim Connection As New OleDb.OleDbConnection(Strconn)
        Connection.Open()
        Dim strUpdate As String
        Dim OleDbCommand As OleDb.OleDbCommand

        strUpdate = "update [DataList] set MemberRegDate = ? where id = ?"
        OleDbCommand = New OleDb.OleDbCommand(strUpdate, Connection)
        OleDbCommand.Parameters.AddWithValue("@MemberRegDate", _Str)
        OleDbCommand.Parameters.AddWithValue("@ID", CInt(ID))
        OleDbCommand.ExecuteNonQuery()
        OleDbCommand.Dispose()
        strUpdate = Nothing
        Connection.Close()
        Connection.Dispose()
    End Sub

    Private Sub OpenWeb()
        On Error Resume Next
        OpenWebNum += 1
        ' Example: with GetNum 50 and JianGeTime 10, the 50th fetch makes the worker sleep 10
        ' seconds and then restart the count; JianGeTime 0 turns pausing off. The sleep runs on
        ' the worker thread, so the form stays responsive, but Stop is noticed only after the
        ' sleep ends.
        If JianGeTime > 0 And OpenWebNum >= GetNum Then
            AddItem("状态", "打开网页达到 " & GetNum & " 个,暂停 " & JianGeTime & " 秒后继续采集", "", "")
            System.Threading.Thread.Sleep(CInt(JianGeTime) * 1000)
            OpenWebNum = 0
        End If
    End Sub

    ''' <summary>
    ''' Each tick adds one second and carries into minutes and hours, then zero-pads each part: h 1,
    ''' m 5, s 9 shows 01:05:09.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        s += 1
        If s = 60 Then
            m += 1
            s = 0
        End If
        If m = 60 Then
            h += 1
            m = 0
        End If
        If s > 9 Then
            DoTimes = s
        Else
            DoTimes = "0" & s
        End If
        If m > 9 Then
            DoTimes = m & ":" & DoTimes
        Else
            DoTimes = "0" & m & ":" & DoTimes
        End If
        If h > 9 Then
            DoTimes = h & ":" & DoTimes
        Else
            DoTimes = "0" & h & ":" & DoTimes
        End If
        txtbar2.Text = DoTimes
    End Sub

    Private Sub 查看注册时间网页VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查看注册时间网页VToolStripMenuItem.Click
        ViewUrl()
    End Sub

    ''' <summary>
    ''' Takes the text of the first selected row, the member ID from column one, and opens that
    ''' member's profile page with the system's default handler.
    ''' </summary>
    Private Sub ViewUrl()
        On Error Resume Next
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim i As Integer = ListView1.SelectedItems.Item(0).Index
        Dim Alibaba_ID As String = ListView1.Items(i).Text
        System.Diagnostics.Process.Start("http://profile.china.alibaba.com/user/" & Alibaba_ID & ".html")
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        ViewUrl()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Timer1.Enabled = False
        ' The worker notices this only at its next per-row check.
        Strue = False
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = False
    End Sub

    Private Sub FrmGetUserRegDate_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Errors are ignored, which covers closing the form before any run, while T is still
        ' Nothing.
        T.Abort()
    End Sub

    Private Sub FrmGetUserRegDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ToolStripLabel1.Text = "任务名称:" & Me.TaskName
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' Puts help text with an example page link into the log box.
        Me.TextBox1.Text = "自动填补所有诚信通会员企业的""成立时间""（本功能只限诚信通会员有效）" & vbCrLf & vbCrLf & vbCrLf & "例如：" & vbCrLf & "(下一页中的""成立日期""',就是本软件所获取的会员企业注册时间)" & vbCrLf & "http://samplemember.example/page/creditdetail.htm"
    End Sub
End Class
