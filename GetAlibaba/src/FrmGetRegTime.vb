' Collects registration dates for the member accounts listed in an Access task database. Start
' checks the edition flags, starts an elapsed-time clock and launches a background thread that
' loads the rows with no P_RegTime into a shared DataView. TimerRun then works through that view
' one row at a time, handing each row's fields and the connection string to a hidden FrmOpenWeb
' form. DataListSearchTrue gates each tick, DataListGetID points at the next row, and Strue lets
' Stop end the loops. A second path, LoadData with Search and SaveData, scrapes a founding date
' for rows with no MemberRegDate, lists it and writes it back.
Imports System.Threading
Imports System.Data.OleDb
Public Class FrmGetRegTime
    ''' <summary>
    ''' Path of the Access task file, appended as the Data Source of the Jet 4.0 connection strings;
    ''' it must be set before Start is clicked.
    ''' </summary>
    Public TaskDataFilePath As String
    ''' <summary>
    ''' Built when Start is clicked and used by LoadData and SaveData and given to every FrmOpenWeb,
    ''' so it stays unset until the first start.
    ''' </summary>
    Dim Strconn As String
    Dim T As Thread
    ''' <summary>
    ''' Run flag: Start sets it, while Stop and the finish branch of TimerRun_Tick clear it; the row
    ''' loops in LoadDataGo and LoadData check it before each row.
    ''' </summary>
    Dim Strue As Boolean = False
    Dim h, m, s As Integer
    Dim DoTimes As String
    ''' <summary>
    ''' Page counter shared by Search and OpenWeb; both add one per call, and OpenWeb resets it
    ''' after its pause.
    ''' </summary>
    Dim OpenWebNum As Integer
    ''' <summary>
    ''' Pending rows shared across threads: LoadDataGo fills it on the worker thread and
    ''' TimerRun_Tick reads it on the form's thread at DataListGetID.
    ''' </summary>
    Dim DataListdv As New DataView
    ''' <summary>
    ''' Index of the last pending row, the row count minus one; with no rows it is -1, so the first
    ''' tick finishes at once.
    ''' </summary>
    Dim DataListCount As Integer = 0
    Public DataListGetID As Integer

    Public Delegate Sub AddItemCallback(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
    ''' <summary>
    ''' Lets any thread write to the form: off the UI thread it calls itself again through Invoke,
    ''' which waits until the call has run. StrType picks the action: 完成 replaces the log with a
    ''' timestamped final line and resets the buttons and clock, 显示 adds a result row, and any other
    ''' type appends a log line.
    ''' </summary>
    Private Sub AddItem(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
        On Error Resume Next
        If Me.ListView1.InvokeRequired Then
            Dim AddI As New AddItemCallback(AddressOf AddItem)
            Me.Invoke(AddI, New Object() {StrType, Str1, Str2, Str3})
        Else
            If StrType = "完成" Then
                Me.TextBox1.Text = Date.Now & " " & Str1
                Me.ToolStripButton1.Enabled = True
                Me.ToolStripButton2.Enabled = False
                Me.Timer1.Enabled = False
            ElseIf StrType = "显示" Then
                ' The list is cleared once it already holds more than DataNum rows, so with
                ' DataNum 100 it grows to 101 and the 102nd row starts a fresh list.
                If Me.ListView1.Items.Count > DataNum Then
                    Me.ListView1.Items.Clear()
                End If
                Dim p = Me.ListView1.Items.Add(Str1, 0)
                ' Str1 becomes the item text, then Str2 and Str3 fill the next two columns.
                ' ViewUrl later reads the item text, which is Str1.
                p.SubItems.AddRange(New String() {Str2, Str3})
            Else
                ' The log is cleared past 25000 characters to bound its size, and the caret is
                ' moved to the end so the newest line shows.
                If Me.TextBox1.TextLength > 25000 Then
                    Me.TextBox1.Clear()
                End If
                Me.TextBox1.Text = Me.TextBox1.Text & vbNewLine & Str1
                Me.TextBox1.SelectionStart = Me.TextBox1.Text.Length
                Me.TextBox1.ScrollToCaret()
            End If
        End If
    End Sub


    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        On Error Resume Next
        ' Start proceeds only when both registration flags are set and SoftRegVer is 企业版;
        ' otherwise nothing is changed.
        If SoftRegTrue = False Or DalvaBexTrue = False Or SoftRegVer <> "企业版" Then
            MessageBox.Show("您不是企业版用户，不能使用此功能。", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Me.TextBox1.Text = "开始 " & Date.Now
        Strconn = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source =" & TaskDataFilePath
        Me.Timer1.Enabled = True
        Strue = True
        ' A new run starts from the first pending row.
        DataListGetID = 0
        h = 0 : m = 0 : s = 0
        Me.ToolStripButton1.Enabled = False
        Me.ToolStripButton2.Enabled = True
        ' Loading runs off the form's thread so the form stays responsive, and as a background
        ' thread it does not keep the process alive on exit.
        T = New Thread(AddressOf LoadDataGo)
        T.IsBackground = True
        T.Start()
    End Sub

    ''' <summary>
    ''' Loads the pending rows into DataListdv on the worker thread, then opens the gate and starts
    ''' TimerRun so the rows are handed out one per tick.
    ''' </summary>
    Private Sub LoadDataGo()
        Try
            Dim _strConn As String = "Provider = Microsoft.Jet.OLEDB.4.0;Data Source =" & TaskDataFilePath
            Dim conn2 = New OleDbConnection(_strConn)
            conn2.Open()
            Dim ds0 As DataSet
            Dim dt0 As DataTable
            Dim strsql0 As String = "select ID,CompanyName,AlibabaID,LinkMan,MemberType,Sex,Duty from [DataList] where P_RegTime is null"
            Dim da2 = New OleDbDataAdapter(strsql0, conn2)
            ds0 = New DataSet()
            da2.Fill(ds0, "DataList")
            dt0 = ds0.Tables("DataList")
            DataListdv.Table = dt0
            DataListCount = DataListdv.Count - 1     '数据量
            Dim ID_0, CompanyName_0, AlibabaID_0, LinkMan_0, MemberType_0, Sex_0, Duty_0 As String
            For i As Integer = 0 To DataListCount
                ' Stop ends the run here, before the gate and the row timer are opened below.
                If Strue = False Then
                    conn2.Close()
                    Exit Sub
                End If
                ID_0 = "" : CompanyName_0 = "" : AlibabaID_0 = "" : LinkMan_0 = "" : MemberType_0 = "" : Sex_0 = "" : Duty_0 = ""
                ID_0 = DataListdv.Item(DataListGetID).Row(0).ToString
                CompanyName_0 = DataListdv.Item(DataListGetID).Row(1).ToString
                AlibabaID_0 = DataListdv.Item(DataListGetID).Row(2).ToString
                LinkMan_0 = DataListdv.Item(DataListGetID).Row(3).ToString
                MemberType_0 = DataListdv.Item(DataListGetID).Row(4).ToString
                Sex_0 = DataListdv.Item(DataListGetID).Row(5).ToString
                Duty_0 = DataListdv.Item(DataListGetID).Row(6).ToString

                ' Each pass fetches the row's me.1688.com member page through GetHtmlCode with the
                ' shared S_DalvaBexPassWord.
                Dim GetClass1 As New PrisaZa.GetClass
                Dim Url_0 As String = "http://me.1688.com/info/" & AlibabaID_0 & ".html"
                Dim Src_0 As String = GetClass1.GetHtmlCode(S_DalvaBexPassWord, Url_0, "Default", "", "")

            Next
            conn2.Close()
            conn2.Dispose()
            ' This opens the gate for the next TimerRun tick. The row timer belongs to the form's
            ' thread, so it is started there: on this thread it would never tick.
            DataListSearchTrue = True   '启动
            Me.Invoke(New MethodInvoker(Sub() TimerRun.Enabled = True))
        Catch ex As Exception
            ' A load error is reported as 完成, so the buttons reset and the clock stops while
            ' TimerRun stays off.
            AddItem("完成", "读取任务数据出错！" & ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Same load as LoadDataGo from a given connection string, but it enables TimerRun directly, so
    ''' it must be called on the form's thread; errors are skipped line by line.
    ''' </summary>
    Private Sub LoadDataFrmOpenWeb(ByVal _strConTask As String)
        On Error Resume Next
        Dim conn2 = New OleDbConnection(_strConTask)
        conn2.Open()
        Dim ds0 As DataSet
        Dim dt0 As DataTable
        Dim strsql0 As String = "select ID,CompanyName,AlibabaID,LinkMan,MemberType,Sex,Duty from [DataList] where P_RegTime is null"

        Dim da2 = New OleDbDataAdapter(strsql0, conn2)
        ds0 = New DataSet()
        da2.Fill(ds0, "DataList")
        dt0 = ds0.Tables("DataList")
        DataListdv.Table = dt0
        DataListCount = DataListdv.Count - 1     '数据量
        conn2.Close()
        conn2.Dispose()
        DataListSearchTrue = True   '启动
        TimerRun.Enabled = True
    End Sub

    ''' <summary>
    ''' Handles one pending row per open gate: it logs progress, passes the row to a new FrmOpenWeb,
    ''' then closes the gate and moves to the next row.
    ''' </summary>
    Private Sub TimerRun_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRun.Tick
        On Error Resume Next
        If DataListSearchTrue = False Then
            Exit Sub
        End If
        ' With 3 pending rows DataListCount is 2, so ticks handle indexes 0, 1 and 2, and the tick
        ' that sees 3 stops both timers and reports all done.
        If DataListGetID > DataListCount Then
            TimerRun.Enabled = False
            Timer1.Enabled = False
            Strue = False
            Me.ToolStripButton1.Enabled = True
            Me.ToolStripButton2.Enabled = False
            txtbar.Text = Date.Now & "全部完成"
            Exit Sub
        End If
        Dim ID_0 As String = ""
        Dim CompanyName_0 As String = ""
        Dim AlibabaID_0 As String = ""
        Dim LinkMan_0 As String = ""
        Dim MemberType_0 As String = ""
        Dim Sex_0 As String = ""
        Dim Duty_0 As String = ""
        ID_0 = DataListdv.Item(DataListGetID).Row(0).ToString
        CompanyName_0 = DataListdv.Item(DataListGetID).Row(1).ToString
        AlibabaID_0 = DataListdv.Item(DataListGetID).Row(2).ToString
        LinkMan_0 = DataListdv.Item(DataListGetID).Row(3).ToString
        MemberType_0 = DataListdv.Item(DataListGetID).Row(4).ToString
        Sex_0 = DataListdv.Item(DataListGetID).Row(5).ToString
        Duty_0 = DataListdv.Item(DataListGetID).Row(6).ToString
        If Me.TextBox1.TextLength > 25000 Then
            Me.TextBox1.Clear()
        End If
        Me.TextBox1.AppendText(vbNewLine & Now & " 正在采集 " & DataListGetID + 1 & " 个，公司名称：" & CompanyName_0 & "，会员账户：" & AlibabaID_0)
        ' Shows the total as DataListCount + 1, the success count GetRegTimeInt and the one-based
        ' position of the current row.
        txtbar.Text = Date.Now & " 共有 " & DataListCount + 1 & "/成功 " & GetRegTimeInt & " 个 正在采集 " & DataListGetID + 1 & " 个，会员账户 " & AlibabaID_0
        Dim FrmOpenWeb1 As New FrmOpenWeb
        FrmOpenWeb1.ComName1 = CompanyName_0
        FrmOpenWeb1.AlibabaID1 = AlibabaID_0
        FrmOpenWeb1.LinkMan1 = LinkMan_0
        FrmOpenWeb1.MemberType1 = MemberType_0
        FrmOpenWeb1.ID1 = ID_0
        FrmOpenWeb1.Sex1 = Sex_0
        FrmOpenWeb1.Duty1 = Duty_0
        FrmOpenWeb1.Strconn1 = Strconn   '数据库连接
        ' Show followed by Hide creates and loads the form without leaving it on screen; no
        ' reference to it is kept here.
        FrmOpenWeb1.Show()
        FrmOpenWeb1.Hide()
        ' With the gate closed, later ticks return at once; in this file only LoadDataGo and
        ' LoadDataFrmOpenWeb set it back to True.
        DataListSearchTrue = False    '加个停顿
        DataListGetID = DataListGetID + 1
    End Sub

    ''' <summary>
    ''' Runs LoadData with the connection string built when Start was clicked.
    ''' </summary>
    Private Sub Go()
        LoadData(Strconn)
    End Sub

    ''' <summary>
    ''' Reads rows with no MemberRegDate and calls Search for each one on the calling thread, then
    ''' reports 完成; any exception is dropped without a message.
    ''' </summary>
    Private Sub LoadData(ByVal _strConTask As String)
        Try
            Dim conn2 = New OleDbConnection(_strConTask)
            conn2.Open()
            Dim ds0 As DataSet
            Dim dt0 As DataTable
            Dim strsql0 As String = "select ID,CompanyName,AlibabaID from [DataList] where MemberRegDate is null"

            Dim da2 = New OleDbDataAdapter(strsql0, conn2)


            ds0 = New DataSet()
            da2.Fill(ds0, "DataList")
            dt0 = ds0.Tables("DataList")

            Dim myDV0 As New DataView
            myDV0.Table = dt0
            Dim Num0 As Integer = myDV0.Count - 1
            Dim i0 As Integer
            For i0 = 0 To Num0
                If Strue = False Then
                    Exit Sub
                End If
                Dim ID0 As String = ""
                Dim CompanyName0 As String = ""
                Dim AlibabaID0 As String = ""
                ID0 = myDV0.Item(i0).Row(0).ToString
                CompanyName0 = myDV0.Item(i0).Row(1).ToString
                AlibabaID0 = myDV0.Item(i0).Row(2).ToString
                AddItem("状态", Date.Now & " 会员账户：" & AlibabaID0 & "开始...", "", "")
                Search(ID0, AlibabaID0, CompanyName0)
            Next
            conn2.Close()
            conn2.Dispose()

            AddItem("完成", "全部完成！", "", "")
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Search(ByVal _ID As Integer, ByVal _AlibabaID As String, ByVal _CompanyName As String)
        On Error Resume Next
        Dim UrlStr As String = "http://" & _AlibabaID & ".cn.alibaba.com/athena/certify/" & _AlibabaID & ".html"    '会员信息
        Dim GetClass1 As New PrisaZa.GetClass
        Dim GetStringClass1 As New PrisaZa.GetStringClass
        Dim Src As String = GetClass1.GetHtmlCode(S_DalvaBexPassWord, UrlStr, "Default", "", "")
        OpenWebNum = OpenWebNum + 1
        Dim strReg As String = GetStringClass1.GetContent(Src, "成立日期：</p>", "</p>", 0)
        strReg = GetStringClass1.DELSpace(strReg)
        strReg = GetStringClass1.DELHtml(strReg)
        AddItem("状态", ">> 填补会员注册时间 成功！", "", "")
        AddItem("显示", _AlibabaID, _CompanyName, strReg)
        ' Unregistered users still see the result row, but it is not written to the database.
        If SoftRegTrue = False Or DalvaBexTrue = False Then
            AddItem("状态", "未注册用户不能保存会员注册时间！请升级为注册用户！", "", "")
            Exit Sub
        End If
        If DalvaBexTrue = True Then
            SaveData(strReg, _ID)
        End If
    End Sub
    ''' <summary>
    ''' Writes the date text into MemberRegDate for the row with this ID; errors are skipped line by
    ''' line.
    ''' </summary>
    Private Sub SaveData(ByVal _Str As String, ByVal ID As String)
        On Error Resume Next
        Dim conn10 = New OleDbConnection(Strconn)  '数据库连接字符串
        conn10.Open()   '打开数据库连接
        ' OleDb binds ? placeholders by position, so the name given to AddWithValue plays no part,
        ' only the order does.
        Dim strsql10 As String = "update [DataList] set MemberRegDate = ? where id =" & ID & ""
        Dim sqlComm2 As OleDbCommand = New OleDbCommand(strsql10, conn10)
        sqlComm2.Parameters.AddWithValue("@MemberRegDate", _Str)
        sqlComm2.ExecuteNonQuery()
        sqlComm2.Dispose()
        strsql10 = Nothing
        conn10.Close()
        conn10.Dispose()
    End Sub

    ''' <summary>
    ''' Counts a page opened and pauses for JianGeTime seconds each time GetNum pages have been
    ''' counted, then starts counting again.
    ''' </summary>
    Private Sub OpenWeb()   '暂停
        On Error Resume Next
        OpenWebNum = OpenWebNum + 1
        If JianGeTime > 0 And OpenWebNum >= GetNum Then
            AddItem("状态", "打开网页达到 " & GetNum & " 个,暂停 " & JianGeTime & " 秒后继续采集", "", "")
            ' Sleep blocks whichever thread calls it, so a call from the form's thread freezes the
            ' form for the whole pause.
            System.Threading.Thread.Sleep(CInt(JianGeTime) * 1000)
            OpenWebNum = 0
        End If
    End Sub

    ''' <summary>
    ''' Counts ticks as seconds and shows them as hh:mm:ss; from 00:59:59 the next tick carries s to
    ''' m and m to h, giving 01:00:00.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        s = s + 1
        If s = 60 Then
            m = m + 1
            s = 0
        End If
        If m = 60 Then
            h = h + 1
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
        Me.txtbar2.Text = "计时 " & DoTimes
    End Sub

    Private Sub 查看注册时间网页VToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查看注册时间网页VToolStripMenuItem.Click
        ViewUrl()
    End Sub

    ''' <summary>
    ''' Opens the profile page of the selected account in the default browser; with nothing selected
    ''' it does nothing.
    ''' </summary>
    Private Sub ViewUrl()
        On Error Resume Next
        If Me.ListView1.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim xuhao As Integer = Me.ListView1.SelectedItems(0).Index
        ' The first column holds the member account, which the profile address is made from.
        Dim Alibaba_ID As String = Me.ListView1.Items(xuhao).Text
        System.Diagnostics.Process.Start("http://profile.china.alibaba.com/user/" & Alibaba_ID & ".html")
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
        ViewUrl()
    End Sub

    ''' <summary>
    ''' Stop ends both timers and clears Strue; a worker thread sees the flag only at its next row
    ''' check.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        On Error Resume Next
        Me.Timer1.Enabled = False
        Me.TimerRun.Enabled = False
        Strue = False
        Me.ToolStripButton1.Enabled = True
        Me.ToolStripButton2.Enabled = False
    End Sub

    Private Sub FrmGetRegTime_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' Clears the flag frmgetRegtimeTrue.
        frmgetRegtimeTrue = False
    End Sub

    Private Sub FrmGetRegTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Shows the per-member time limit in the task label and resets the success count for this
        ' form.
        Me.TaskName.Text = Me.TaskName.Text & " 单个会员最大用时 " & DataListSearchMaxTime & " 秒"
        Me.TaskName.ToolTipText = "注：选项中可设置单个会员最大用时（根据您的网速设置，最小5秒，最大120秒）"
        GetRegTimeInt = 0
    End Sub
End Class
