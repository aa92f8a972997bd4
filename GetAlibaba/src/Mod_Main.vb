' Loads the program's startup state into shared module fields and maintains its task XML files.
' LoadMain runs the sequence: it derives a user code, checks a license file against it to set the
' window title and SoftRegTrue, then reads Root.xml, Config.xml and TaskTimesList.xml into public
' fields that other code reads. EditTaskState rewrites one task file's state, and CheckHosts scans
' the system hosts file for a marker string. Most loaders swallow errors, so a missing file or
' node leaves the matching fields at their earlier values.
Imports System.Net
Imports System.Xml
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Text

Public Class PrivilegeException
    Inherits Exception
    Sub New()
    End Sub
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Module Mod_Main

    Public S_UserKey As String = "GetAlibaba"
    ''' <summary>
    ''' Passed as the same argument to both GetUserCode and GetRegCode, so the license check below
    ''' only matches if both calls use it.
    ''' </summary>
    Public S_UserInt As Short = 8
    ''' <summary>
    ''' Passed only to GetRegCode, as its last argument.
    ''' </summary>
    Public S_KeyNum As Short = 32
    Public S_UserCode As String
    Public DalvaBexTrue As Boolean = False
    Public SoftRegTrue As Boolean = False
    Public SoftRegVer As String
    Public IfTrySoft As Boolean = False
    '类库 PrisaZa 的检查密码
    Public S_DalvaBexPassWord As String = "A7E28D2F1C26E3B8F7200EC714CDF03C"

    Public UserConfig_FilePath As String = System.Windows.Forms.Application.StartupPath & "\UserConfig.xml"
    Public TaskTimesListFilePath As String = System.Windows.Forms.Application.StartupPath & "\TaskTimesList.xml"

    '完成进程是否启动
    Public TT_True As Boolean = False
    Public EmailReURLstr As String
    Public GetEmailMaxTime As Integer
    Public txtProxyAddress As String
    Public txtProxyPort As Integer
    Public txtUserName As String
    Public txtPassword As String
    Public txtDomain As String
    Public chkUseProxy As Boolean
    Public HttpTimeout As Integer
    Public Reptile_Name As String
    Public Test_Url As String
    Public SoftIcoTrue As Boolean
    Public SetupVer As String = System.Windows.Forms.Application.ProductVersion
    Public TautologyNum As Integer
    Public ReWebNum As Integer
    Public RuningTaskNum As Integer

    Public GetNum As String
    Public JianGeTime As String
    Public ReTime As String
    Public DataNum As String

    '--------root-----------------------------------------------
    '是否删除阿里巴巴网址
    Public T_IFDelAlibabaUrl As Boolean
    '是否自动续费
    Public T_IFReNum As Boolean
    '是否打开阿里巴巴官方网址
    Public T_IFOpenAlibabaSiteURL As Boolean

    '------------TaskTimes-----------------
    '是否计次执行
    Public TT_AutoRun As Boolean
    Public TT_TimesRun As Boolean
    Public TT_IFReturn As Boolean
    Public TT_IfShowDown As Boolean
    Public TT_DateTime_Day As String
    Public TT_DateTime_Hours As Short
    Public TT_DateTime_Minutes As Short
    Public TT_DateTime_Seconds As Short
    Public TT_InfoList_Xnl As System.Xml.XmlNodeList

    Public Sub LoadMain()
        On Error Resume Next

        Dim sumreg As New SumRegCls

        ' Must run before LoadUserRegTrue, which treats an empty S_UserCode as unregistered.
        S_UserCode = sumreg.GetUserCode(S_UserKey, S_UserInt, 16)

        '已注册用户观摩
        Call LoadUserRegTrue()
        '显示工作文件
        Call LoadRoot()
        '显示配置文件
        Call LoadConfig()
        '显示任务时间表
        Call LoadTaskTimes()

    End Sub

    Private Sub LoadUserRegTrue()
        On Error Resume Next

        ' An empty user code goes straight to the trial title without looking for a license file.
        If S_UserCode = "" Then
            CType(FrmSetup, Form).Text = "阿里巴巴会员信息采集软件(中国站) [试用版] V" & SetupVer
            SoftRegTrue = False
            Exit Sub
        End If


        Dim RegLicenseFile As String = System.Windows.Forms.Application.StartupPath & "\GetAlibaba.License"
        If File.Exists(RegLicenseFile) = False Then
            CType(FrmSetup, Form).Text = "阿里巴巴会员信息采集软件(中国站) [试用版] V" & SetupVer
            SoftRegTrue = False
            Exit Sub
        End If


        Dim Text_Line As String
        Dim TextSp() As String

        Dim sumget As New SumGetCls
        Text_Line = sumget.TextRead(RegLicenseFile).Trim


        ' The license text is expected as three fields joined by "||", for example "个人版||x||CODE",
        ' which splits into a UBound of 2. The middle field is never read.
        TextSp = Split(Text_Line, "||")

        ' Any other field count sets neither the title nor SoftRegTrue, so both keep their earlier
        ' values.
        If UBound(TextSp) = 2 Then

            Dim sumreg As New SumRegCls
            Dim RegCodeStr As String

            ' The edition name in the first field picks the key suffix ("Personal" or
            ' "Enterprise") passed to GetRegCode. An unknown name leaves RegCodeStr empty, which
            ' the check below always rejects.
            If TextSp(0) = "个人版" Then
                RegCodeStr = sumreg.GetRegCode(S_UserCode, S_UserKey & "Personal", S_UserInt, S_KeyNum)
                SoftRegVer = "个人版"
            ElseIf TextSp(0) = "企业版" Then
                RegCodeStr = sumreg.GetRegCode(S_UserCode, S_UserKey & "Enterprise", S_UserInt, S_KeyNum)
                SoftRegVer = "企业版"
            Else
                RegCodeStr = ""
                SoftRegVer = "试用版"
            End If

            ' Registration holds only when the computed code equals the third field exactly and
            ' neither one is empty.
            If RegCodeStr = TextSp(2) And RegCodeStr <> "" And TextSp(2) <> "" Then
                CType(FrmSetup, Form).Text = "阿里巴巴会员信息采集软件(中国站) [" & SoftRegVer & "] V" & SetupVer
                SoftRegTrue = True
            Else
                CType(FrmSetup, Form).Text = "阿里巴巴会员信息采集软件(中国站) [试用版] V" & SetupVer
                SoftRegTrue = False
            End If

        End If

    End Sub

    Public Sub LoadRoot()
        Try
            Dim RootDoc As XmlDocument = New XmlDocument
            RootDoc.Load(System.Windows.Forms.Application.StartupPath & "\Root.xml")

            ' The XML text is converted implicitly to Boolean, so it must read like "True" or
            ' "False". If the first read fails, the second is skipped and T_IFReNum keeps its old
            ' value.
            T_IFDelAlibabaUrl = RootDoc.SelectSingleNode("Root/IFDelAlibabaUrl").InnerText
            T_IFReNum = RootDoc.SelectSingleNode("Root/IFReNum").InnerText

            RootDoc = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Public Sub LoadTaskTimes()
        Try

            Dim TaskDoc As XmlDocument = New XmlDocument
            TaskDoc.Load(TaskTimesListFilePath)

            TT_TimesRun = TaskDoc.SelectSingleNode("Root/TimesRun").InnerText
            TT_IFReturn = TaskDoc.SelectSingleNode("Root/IFReturn").InnerText
            TT_IfShowDown = TaskDoc.SelectSingleNode("Root/IfShowDown").InnerText
            TT_DateTime_Day = TaskDoc.SelectSingleNode("Root/DateTime_Day").InnerText
            ' CInt is stored into a Short, so an hour value above 32767 throws. The Catch then
            ' drops the rest, including the minutes, the seconds and the task list.
            TT_DateTime_Hours = CInt(TaskDoc.SelectSingleNode("Root/DateTime_Hours").InnerText)
            TT_DateTime_Minutes = CInt(TaskDoc.SelectSingleNode("Root/DateTime_Minutes").InnerText)
            TT_DateTime_Seconds = CInt(TaskDoc.SelectSingleNode("Root/DateTime_Seconds").InnerText)

            ' Holds every Root/Task node of the loaded document for later use. An empty list is
            ' kept as a zero-length node list.
            TT_InfoList_Xnl = TaskDoc.SelectNodes("Root/Task")

            TaskDoc = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Typed as Object, but starts out holding a CookieContainer.
    ''' </summary>
    Public cookieContainer As Object = New CookieContainer, aspcookies As String = "", alikey As String
    '-----------------config root------------------------------------
    Public DataListSearchTrue As Boolean = False
    Public DataListSearchMaxTime As Integer = 60

    Public Sub LoadConfig()

        ' Each failed line below is skipped and its field keeps its prior value. If Load itself
        ' fails, every node lookup fails and no field changes.
        On Error Resume Next

        Dim ConfigFilePath As String = System.Windows.Forms.Application.StartupPath & "\Config.xml"
        Dim ConfigDoc As XmlDocument = New XmlDocument
        ConfigDoc.Load(ConfigFilePath)

        ' The file holds seconds, for example "30" becomes 30000. This is why the stored value is
        ' in milliseconds.
        HttpTimeout = Trim(ConfigDoc.SelectSingleNode("Configuration/HttpTimeout").InnerText) * 1000
        TautologyNum = Trim(ConfigDoc.SelectSingleNode("Configuration/TautologyNum").InnerText)
        ReWebNum = Trim(ConfigDoc.SelectSingleNode("Configuration/ReWebNum").InnerText)

        RuningTaskNum = Trim(ConfigDoc.SelectSingleNode("Configuration/RuningTaskNum").InnerText)
        SoftIcoTrue = Trim(ConfigDoc.SelectSingleNode("Configuration/SoftIcoTrue").InnerText)

        chkUseProxy = Trim(ConfigDoc.SelectSingleNode("Configuration/chkUseProxy").InnerText)
        txtProxyAddress = Trim(ConfigDoc.SelectSingleNode("Configuration/txtProxyAddress").InnerText)
        txtProxyPort = Trim(ConfigDoc.SelectSingleNode("Configuration/txtProxyPort").InnerText)
        txtUserName = Trim(ConfigDoc.SelectSingleNode("Configuration/txtUserName").InnerText)
        txtPassword = Trim(ConfigDoc.SelectSingleNode("Configuration/txtPassword").InnerText)
        txtDomain = Trim(ConfigDoc.SelectSingleNode("Configuration/txtDomain").InnerText)

        Test_Url = Trim(ConfigDoc.SelectSingleNode("Configuration/Test_Url").InnerText)
        Reptile_Name = Trim(ConfigDoc.SelectSingleNode("Configuration/Reptile_Name").InnerText)

        GetNum = Trim(ConfigDoc.SelectSingleNode("Configuration/GetNum").InnerText)
        JianGeTime = Trim(ConfigDoc.SelectSingleNode("Configuration/JianGeTime").InnerText)
        ReTime = Trim(ConfigDoc.SelectSingleNode("Configuration/ReTime").InnerText)
        DataNum = Trim(ConfigDoc.SelectSingleNode("Configuration/DataNum").InnerText)

        EmailReURLstr = Trim(ConfigDoc.SelectSingleNode("Configuration/EmailReURLstr").InnerText)

        GetEmailMaxTime = Trim(ConfigDoc.SelectSingleNode("Configuration/GetEmailMaxTime").InnerText)
        DataListSearchMaxTime = Trim(ConfigDoc.SelectSingleNode("Configuration/DataListSearchMaxTime").InnerText)

        '是否打开阿里巴巴官网
        T_IFOpenAlibabaSiteURL = Trim(ConfigDoc.SelectSingleNode("Configuration/IFOpenAlibabaSiteURL").InnerText)
    End Sub

    Public Sub EditTaskState(ByVal TaskPath As String, ByVal StateType As String)
        Try
            Dim TaskDoc As XmlDocument = New XmlDocument
            TaskDoc.Load(TaskPath)

            ' The document's root element must be named Task and have a TaskState child. Otherwise
            ' Item returns Nothing, the assignment throws, and the error box is shown without
            ' saving.
            TaskDoc.Item("Task").Item("TaskState").InnerText = StateType
            TaskDoc.Save(TaskPath)

            TaskDoc = Nothing
        Catch ex As Exception
            MessageBox.Show("写入任务文件出错!", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public frmgetRegtimeTrue As Boolean = False
    Public GetRegTimeInt As Integer = 0

    Public Function CheckHosts() As Boolean
        On Error Resume Next

        ' Returns True only when the hosts file text contains "dalvabex.". An unreadable or
        ' missing file gives False.
        If InStr(Readtext(System.Environment.SystemDirectory & "\Drivers\Etc\hosts"), "dalvabex.") > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the whole file as text decoded with the system's default code page. It returns ""
    ''' for an empty path or a missing file, which makes CheckHosts return False.
    ''' </summary>
    Private Function Readtext(ByVal filepath As String)
        On Error Resume Next

        If filepath = "" Then
            Return ""
        End If

        If File.Exists(filepath) Then
            ' FileMode.Open requires the file to exist, which the check above ensures. If reading
            ' still fails, the Close and Return lines are skipped, and CheckHosts finds no match.
            Dim Stream As New FileStream(filepath, FileMode.Open)
            Dim Fileread As New StreamReader(Stream, System.Text.Encoding.Default)
            Dim FileText As String = Fileread.ReadToEnd().ToString()
            Fileread.Close()
            Stream.Close()
            Return FileText
        Else
            Return ""
        End If

    End Function


End Module
