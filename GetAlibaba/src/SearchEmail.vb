Public Class SearchEmail
    ''' <summary>
    ''' OleDb connection string; SelectData and SaveData each open their own connection with it.
    ''' </summary>
    Public EStrconn As String
    Public Eid As Integer
    Public EConame As String
    Public EURL As String
    ''' <summary>
    ''' Separator added after every saved address, including the last one, and used again to split
    ''' them when IFSaveOne is False.
    ''' </summary>
    Public compart As String
    ''' <summary>
    ''' Cap on the linked pages fetched for each URL piece; zero or less means no cap.
    ''' </summary>
    Public MaxInt As Integer
    ''' <summary>
    ''' Seconds to pause after saving, before 完成 is sent.
    ''' </summary>
    Public SleepInt As Integer
    Public IfSearchBaidu As Boolean = False
    ''' <summary>
    ''' True stores every new address found; False stores only the first.
    ''' </summary>
    Public IFSaveOne As Boolean = True
    Dim Td As Threading.Thread
    Dim StopSearchTrue As Boolean = False
    ''' <summary>
    ''' Timer1 tick counter, compared against GetEmailMaxTime.
    ''' </summary>
    Dim n As Integer
    ''' <summary>
    ''' Enables the first Baidu query in SearchToBaidu.
    ''' </summary>
    Public IFSearchCom As Boolean
    ''' <summary>
    ''' Enables the second Baidu query, which runs only when the first found nothing.
    ''' </summary>
    Public IFSearchLinkMan As Boolean

    ''' <summary>
    ''' Matches AddItem's signature so AddItem can re-invoke itself on the UI thread.
    ''' </summary>
    Delegate Sub AddItemCallback(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
    ''' <summary>
    ''' StrType picks the action: 完成 ends this record, 显示 adds a company and address row to
    ''' ListView1, and 状态 appends a log entry to FrmSearchEmail2.
    ''' </summary>
    Private Sub AddItem(ByVal StrType As String, ByVal Str1 As String, ByVal Str2 As String, ByVal Str3 As String)
        On Error Resume Next
        ' Calls come from the worker thread, so they are marshalled with a synchronous Invoke and
        ' the worker waits until the UI update is done.
        If Me.TextBox1.InvokeRequired Then
            Dim d As New AddItemCallback(AddressOf AddItem)
            Me.Invoke(d, New Object() {StrType, Str1, Str2, Str3})
        Else
            If StrType = "完成" Then
                StopSearchTrue = True
                Me.Close()
                ' The log box is cleared once it passes 25000 characters, so it cannot grow
                ' without limit over many members.
                If FrmSearchEmail2.TextBox1.TextLength > 25000 Then FrmSearchEmail2.TextBox1.Clear()
                FrmSearchEmail2.TextBox1.AppendText(Str1 & "完成,继续下一个会员...")
                FrmSearchEmail2.TextBox1.AppendText(vbCrLf)
                FrmSearchEmail2.TextBox1.AppendText("-----------------------------")
                FrmSearchEmail2.TextBox1.AppendText(vbCrLf)
                ' Re-enabling TimerGo is what lets FrmSearchEmail2 move on to the next member.
                FrmSearchEmail2.TimerGo.Enabled = True
            ElseIf StrType = "显示" Then
                Dim lvt As ListViewItem = FrmSearchEmail2.ListView1.Items.Add(Str1, 0)
                lvt.SubItems.AddRange(New String() {Str2})
            ElseIf StrType = "状态" Then
                If FrmSearchEmail2.TextBox1.TextLength > 25000 Then FrmSearchEmail2.TextBox1.Clear()
                FrmSearchEmail2.TextBox1.AppendText(Str1 & Str2)
                FrmSearchEmail2.TextBox1.AppendText(vbCrLf)
                FrmSearchEmail2.TextBox1.AppendText("-----------------------------")
                FrmSearchEmail2.TextBox1.AppendText(vbCrLf)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reached through 完成, through the Timer1 timeout or when the user closes the form; in each
    ''' case it sets the stop flag and aborts the worker thread.
    ''' </summary>
    Private Sub SearchEmail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        StopSearchTrue = True
        Td.Abort()
    End Sub

    Private Sub SearchEmail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' A background thread keeps the form responsive, and IsBackground lets the process exit
    ''' without waiting for it.
    ''' </summary>
    Public Sub Go()
        On Error Resume Next
        Td = New Threading.Thread(AddressOf SearchEmailGo)
        Td.IsBackground = True
        Td.Start()
    End Sub

    ''' <summary>
    ''' A thread entry point takes no arguments, so the record comes from the Eid, EConame and EURL
    ''' fields.
    ''' </summary>
    Private Sub SearchEmailGo()
        Search(Eid, EConame, EURL)
    End Sub

    Private Sub Search(ByVal ID As Integer, ByVal CompanyNameStr As String, ByVal SiteUrl As String)
        On Error Resume Next
        ' A member with no site either goes straight to Baidu or is saved with the none marker.
        If SiteUrl = "" Then
            If IfSearchBaidu Then
                AddItem("状态", "该会员没有企业网站，转到百度进行搜索.", "", "")
                SearchToBaidu(ID, CompanyNameStr)
                Exit Sub
            Else
                AddItem("状态", CompanyNameStr & " 该会员没有企业网站，继续下一个", "", "")
                SaveEmailToData("无", ID, CompanyNameStr)
                Exit Sub
            End If
        End If

        Dim sc As New SumGetCls
        Dim CurrentDoMainName As String
        Dim CurrentURL As String
        Dim CurrentCode As String
        Dim EStr As String
        AddItem("状态", CompanyNameStr & ":" & SiteUrl, "", "")

        If InStr(SiteUrl, "https://") > 0 Then SiteUrl = Replace(SiteUrl, "https://", "http://")
        Dim StrArr() As String = Split(SiteUrl, "http://")
        Dim Ui As Integer = UBound(StrArr)

        For i As Integer = 0 To Ui
            CurrentDoMainName = StrArr(i)
            If CheckUrl(CurrentDoMainName) = True Then
                CurrentURL = "http://" & CurrentDoMainName
                AddItem("状态", CompanyNameStr & ",采集网址:", CurrentURL, "")
                AddItem("状态", CompanyNameStr & ":" & CurrentURL, "", "")
                Dim Domain As String = sc.GetDomainName(CurrentURL)
                CurrentCode = sc.GetPageCode(CurrentURL, "gb2312", HttpTimeout, False, "", 0, "", "", "", Nothing)

                If Not CurrentCode = "" Then
                    If InStr(CurrentCode, "<meta http-equiv=""refresh"" content=") > 0 Then
                        EStr = sc.GetContent(CurrentCode, "<meta http-equiv=""refresh"" content=", ">", 0)
                        ' Takes the text between the first "URL=" and the next double quote, then
                        ' resolves it against the current URL.
                        EStr = sc.GetContent(CurrentCode, "URL=", """", 0)
                        EStr = sc.FormatUrl(EStr, CurrentURL)
                        ' The target page stands in for CurrentURL from here on, for a utf-8
                        ' fetch and for its links.
                        CurrentURL = EStr
                        CurrentCode = sc.GetPageCode(EStr, "", HttpTimeout, False, "", 0, "", "", "", Nothing)
                    End If


                    ' Refetching as utf8 lets addresses decode correctly on pages that declare
                    ' that charset.
                    If InStr(CurrentCode.ToLower, "charset=utf-8") > 0 Then CurrentCode = sc.GetPageCode(CurrentURL, "utf8", HttpTimeout, False, "", 0, "", "", "", Nothing)

                    Dim ResultEmailStr As String = ""
                    ResultEmailStr = sc.GetEmail(CurrentCode)
                    ' The first page that yields any address ends the search for this record, so
                    ' the remaining pieces and links are not visited.
                    If Not ResultEmailStr = "" Then
                        SaveEmailToData(ResultEmailStr, ID, CompanyNameStr)
                        Exit Sub
                    Else
                        ' Links come back as Hashtable keys, whose enumeration order is not
                        ' defined, so which links fall under MaxInt cannot be predicted.
                        Dim MyHashtable As Hashtable = sc.GetHrefA(CurrentCode, CurrentURL, Domain)
                        Dim di As DictionaryEntry
                        Dim URLStr As String
                        Dim Int2 As Integer = 0
                        Dim EmailStr2 As String
                        Dim CodeStr2 As String
                        For Each di In MyHashtable
                            URLStr = CStr(di.Key)
                            If CheckUrl(URLStr) Then
                                ' Only links that pass CheckUrl are counted. With MaxInt 3, the
                                ' fourth accepted link exits the loop, so three pages are fetched.
                                If MaxInt > 0 Then
                                    Int2 = Int2 + 1
                                    If Int2 > MaxInt Then
                                        Exit For
                                    End If
                                End If

                                AddItem("状态", CompanyNameStr & " " & URLStr, "", "")
                                CodeStr2 = sc.GetPageCode(URLStr, "", HttpTimeout, False, "", 0, "", "", "", Nothing)
                                EmailStr2 = ""
                                EmailStr2 = sc.GetEmail(CodeStr2)
                                If Not EmailStr2 = "" Then
                                    SaveEmailToData(EmailStr2, ID, CompanyNameStr)
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Next

        ' Reached only when no piece and no linked page produced an address.
        If IfSearchBaidu Then
            AddItem("状态", CompanyNameStr & " 会员企业网站搜索不到邮箱，转到百度进行搜索...", "", "")
            SearchToBaidu(ID, CompanyNameStr)
        Else
            AddItem("状态", CompanyNameStr & " 搜索不到邮箱，继续下一个", "", "")
            SaveEmailToData("无", ID, CompanyNameStr)
        End If
    End Sub

    ''' <summary>
    ''' Matching is by substring, so "xx.com" also rejects a host such as "boxx.com".
    ''' </summary>
    Private Function CheckUrl(ByVal URL As String) As Boolean
        On Error Resume Next
        If URL = "" Or URL = "—" Then
            CheckUrl = False
            Exit Function
        End If

        Dim CheckStr1 As String = "alibaba.com|/athena/|365e.com|xx.com|taobao.com|hc360.com"
        Dim TmpArr1() As String = Split(CheckStr1, "|")
        For j As Integer = 0 To UBound(TmpArr1)
            If InStr(URL, TmpArr1(j)) > 0 Then
                CheckUrl = False
                Exit Function
            End If
        Next

        ' EmailReURLstr holds one exclusion pattern per CRLF line. Blank lines are skipped because
        ' InStr with an empty search string returns 1, which would reject every URL.
        Dim TmpArr3() As String = Split(EmailReURLstr, vbCrLf)
        For j As Integer = 0 To UBound(TmpArr3)
            If Not TmpArr3(j) = "" Then
                If InStr(URL, TmpArr3(j)) > 0 Then
                    CheckUrl = False
                    Exit Function
                End If
            End If
        Next

        CheckUrl = True
    End Function

    ''' <summary>
    ''' Each Baidu query that runs uses the company name plus mailto "@". Result pages are
    ''' lowercased and their highlight tags stripped, so an address split by &lt;em&gt; or
    ''' &lt;font&gt; markup becomes one run of text for GetEmail.
    ''' </summary>
    Private Sub SearchToBaidu(ByVal ID As Integer, ByVal CompanyNameStr As String)
        On Error Resume Next
        Dim Str1 As String
        Dim Baiduurl1 As String
        Dim sc As New SumGetCls()

        If IFSearchCom = True Then
            Baiduurl1 = "http://www.baidu.com/s?lm=0&si=&rn=50&ie=gb2312&ct=0&wd=" & CompanyNameStr & "%20mailto%20""@""&pn=0&ver=0&cl=3&uim=3&usm=0"
            AddItem("状态", "以公司名称为关键词查询：" & Baiduurl1, "", "")
            Str1 = sc.GetPageCode(Baiduurl1, "", HttpTimeout, False, "", 0, "", "", "", Nothing)
        Else
            Str1 = ""
        End If

        ' Lowercasing the whole page also means any address found here is returned in lowercase.
        Str1 = Replace(Str1.ToLower, "<font color=#c60a00>", "")
        Str1 = Replace(Str1, "<font color=""#c60a00"">", "")
        Str1 = Replace(Str1, "</font>", "")
        Str1 = Replace(Str1, "<em>", "")
        Str1 = Replace(Str1, "</em>", "")

        Dim EmailStr As String = ""
        EmailStr = sc.GetEmail(Str1)
        ' The second query runs only when the first returned no address and IFSearchLinkMan is
        ' set.
        If EmailStr = "" Then
            If IFSearchLinkMan = True Then
                Baiduurl1 = "http://www.baidu.com/s?lm=0&si=&rn=50&ie=gb2312&ct=0&wd=" & CompanyNameStr & "%20mailto%20""@""&pn=0&ver=0&cl=3&uim=3&usm=0"
                AddItem("状态", "以公司名称为关键词查不到邮箱，将以个人姓名为关键词查询:" & Baiduurl1, "", "")
                Str1 = sc.GetPageCode(Baiduurl1, "", HttpTimeout, False, "", 0, "", "", "", Nothing)
                EmailStr = sc.GetEmail(Str1)
            Else
                Str1 = ""
            End If
        End If

        If Not EmailStr = "" Then
            SaveEmailToData(EmailStr, ID, CompanyNameStr)
        Else
            AddItem("状态", CompanyNameStr & " 搜索不到邮箱，继续下一个", "", "")
            SaveEmailToData("无", ID, CompanyNameStr)
        End If
    End Sub

    Private Sub SaveEmailToData(ByVal EmailStr As String, ByVal ID As String, ByVal CompanyNameStr As String)
        On Error Resume Next
        Dim EmailStrs As String = ""
        ' Callers pass 无 as the none marker, which skips the address check.
        If Not EmailStr = "无" Then
            Dim MyArr As String() = Split(EmailStr, vbCrLf)
            For i As Integer = 0 To UBound(MyArr)
                If Not MyArr(i) = "" Then
                    If SelectData(MyArr(i)) = True Then
                        If Not EmailStrs = "" Then
                            EmailStrs = EmailStrs & MyArr(i) & compart
                        Else
                            EmailStrs = MyArr(i) & compart
                        End If
                    Else
                        AddItem("状态", MyArr(i).ToLower & " 此邮箱已经存在...", "", "")
                    End If
                End If
            Next

            ' When every address is already in the table, the record gets the none marker. When
            ' IFSaveOne is False, only the first new address is saved and shown.
            If EmailStrs = "" Then
                SaveData(ID, "无")
                AddItem("状态", CompanyNameStr, " 查不到邮件继续下一个会员...", "")
            ElseIf IFSaveOne = False Then
                Dim MyArr2 As String() = Split(EmailStrs, compart)
                ' The first element of the split is the first new address.
                Dim StrDisplay As String = MyArr2(0)
                SaveData(ID, StrDisplay)
                AddItem("显示", CompanyNameStr, StrDisplay, "")
                AddItem("状态", CompanyNameStr, "共有邮箱：" & EmailStrs & vbCrLf & vbCrLf & "未选中保存多个，当前只保存一个：" & StrDisplay, "")
            Else
                SaveData(ID, EmailStrs)
                AddItem("显示", CompanyNameStr, EmailStrs, "")
                AddItem("状态", CompanyNameStr, EmailStrs, "")
            End If
        Else
            EmailStrs = "无"
            SaveData(ID, "无")
            AddItem("状态", CompanyNameStr, " 查不到邮件继续下一个会员...", "")
        End If

        ' The sleep runs on the worker thread before 完成, so the next member starts only after the
        ' pause.
        If SleepInt > 0 Then
            AddItem("状态", "暂停　" & SleepInt & " 秒后继续下一个会员", "", "")
            Threading.Thread.Sleep(SleepInt * 1000)
        End If

        ' 完成 closes this form and hands control back to FrmSearchEmail2.
        AddItem("完成", CompanyNameStr, "", "")
    End Sub

    Private Function SelectData(ByVal Email As String) As Boolean
        Try
            Dim cn As New OleDb.OleDbConnection(EStrconn)
            cn.Open()
            Dim sql As String = "select * from [DataList] where email like ?"
            Dim cmd As New OleDb.OleDbCommand(sql, cn)
            cmd.Parameters.AddWithValue("?", "%" & Email & "%")
            Dim RStr As Integer = 0
            If cmd.ExecuteScalar Is Nothing Then
                RStr = 1
            Else
                RStr = 0
            End If
            cn.Close()
            cn.Dispose()
            If RStr = 1 Then
                SelectData = True
            Else
                SelectData = False
            End If
        Catch ex As Exception
            AddItem("状态", "数据库查询出错,可能不能正常保存邮箱...", "", "")
            SelectData = False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the email column of the row with this id. OleDb parameters are positional, so the
    ''' AddWithValue order must match the order of the ? marks.
    ''' </summary>
    Private Sub SaveData(ByVal ID As Integer, ByVal Email As String)
        Try
            Dim EConn As New OleDb.OleDbConnection(EStrconn)
            EConn.Open()
            Dim ESql As String = "update [DataList] set email=? where id =?"
            Dim ECmd = New OleDb.OleDbCommand(ESql, EConn)
            ' A Nothing email becomes an empty string.
            ECmd.Parameters.AddWithValue("?", If(Email, ""))
            ECmd.Parameters.AddWithValue("?", ID)
            ECmd.ExecuteNonQuery()
            ECmd.Dispose()
            ESql = Nothing
            EConn.Close()
            EConn.Dispose()
        Catch ex As Exception
            AddItem("状态", "SaveData出错 " & ex.Message, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Each tick increments n and shows n/GetEmailMaxTime. Past the limit, the record gets the none
    ''' marker, closing the form aborts the worker through FormClosing, and TimerGo moves on to the
    ''' next member.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next
        n = n + 1
        Me.TextBox1.Text = CStr(n) & "/" & GetEmailMaxTime
        If n > GetEmailMaxTime Then
            StopSearchTrue = True
            SaveData(Eid, "无")
            Me.Close()
            FrmSearchEmail2.TextBox1.AppendText("达到最大用时仍未填补到邮箱，继续下一个会员...")
            FrmSearchEmail2.TextBox1.AppendText(vbCrLf & vbCrLf & vbCrLf)
            FrmSearchEmail2.TimerGo.Enabled = True
        End If
    End Sub
End Class
