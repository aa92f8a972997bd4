Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs one scenario against the program from its start. The program takes its data files from
''' the folder of the process's first argument, so each scenario runs in a child process started
''' from a fresh copy of the program's folder: the child starts the program through its own Main
''' and drives its windows from a second thread, as a person would.
''' </summary>
Public Class AppRun

    ''' <summary>
    ''' The folder the program runs in.
    ''' </summary>
    Public ReadOnly Dir As String = Application.StartupPath

    ''' <summary>
    ''' Test side: copies the program, lets Prepare add files, runs the scenario and fails with
    ''' its output unless it passed.
    ''' </summary>
    Public Shared Sub Check(ByVal Scenario As Action(Of AppRun), Optional ByVal Prepare As Action(Of String) = Nothing)
        Dim Source As String = Path.GetDirectoryName(GetType(AppRun).Assembly.Location)
        Dim Dir As String = Path.Combine(Path.GetTempPath(), "getalibaba-" & Guid.NewGuid().ToString("N"))
        For Each Sub_Dir As String In New String() {"", "Task", "Data"}
            Directory.CreateDirectory(Path.Combine(Dir, Sub_Dir))
        Next
        For Each FilePath As String In Directory.GetFiles(Source)
            File.Copy(FilePath, Path.Combine(Dir, Path.GetFileName(FilePath)))
        Next
        If Prepare IsNot Nothing Then Prepare(Dir)
        Dim Info As New ProcessStartInfo("mono", "--debug """ & Path.Combine(Dir, "GetAlibaba.Tests.exe") & """ " & Scenario.Method.DeclaringType.FullName & " " & Scenario.Method.Name)
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using Child As Process = Process.Start(Info)
            Dim Err As Threading.Tasks.Task(Of String) = Child.StandardError.ReadToEndAsync()
            Dim Output As Threading.Tasks.Task(Of String) = Child.StandardOutput.ReadToEndAsync()
            If Not Child.WaitForExit(180000) Then Child.Kill()
            Child.WaitForExit()
            Directory.Delete(Dir, True)
            Assert.True(Output.Result.Contains("SCENARIO PASSED"), Output.Result & Err.Result)
        End Using
    End Sub

    ''' <summary>
    ''' Child side: the program runs on this thread, the scenario on another.
    ''' </summary>
    <STAThread>
    Public Shared Sub Main(ByVal Args As String())
        Dim Scenario As MethodInfo = Type.GetType(Args(0)).GetMethod(Args(1), BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static)
        Dim T As New Thread(Sub()
                                Dim Failure As Exception = Nothing
                                ' Work sent to the program's thread must run in that thread's own
                                ' context, where My.Forms keeps the program's default instances.
                                ExecutionContext.SuppressFlow()
                                Try
                                    Scenario.Invoke(Nothing, New Object() {New AppRun})
                                Catch ex As TargetInvocationException
                                    Failure = ex.InnerException
                                Catch ex As Exception
                                    Failure = ex
                                End Try
                                Console.WriteLine(If(Failure Is Nothing, "SCENARIO PASSED", "SCENARIO FAILED: " & Failure.ToString()))
                                Console.Out.Flush()
                                ' The scenario is over: end the program at once, whatever it still has open.
                                Process.GetCurrentProcess().Kill()
                            End Sub)
        T.IsBackground = True
        T.Start()
        GetAlibaba.My.MyApplication.Main(New String() {})
        T.Join()
    End Sub

    ''' <summary>
    ''' Waits up to Seconds until Condition, run on the program's thread, gives something other
    ''' than Nothing or False.
    ''' </summary>
    Public Function WaitFor(Of T)(ByVal Condition As Func(Of T), Optional ByVal Seconds As Integer = 20) As T
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do
            Dim Result As T = Nothing
            Try
                Result = UI(Condition)
            Catch ex As InvalidOperationException
            End Try
            If Result IsNot Nothing AndAlso Not Result.Equals(False) Then Return Result
            If Now > Until Then Throw New TimeoutException("Nothing came in " & Seconds & "s: " & Condition.Method.Name)
            Thread.Sleep(100)
        Loop
    End Function

    ''' <summary>
    ''' Runs Work on the program's thread, through the main window once there is one.
    ''' </summary>
    Public Function UI(Of T)(ByVal Work As Func(Of T)) As T
        ' Mono's Invoke may run Work on this thread; BeginInvoke always queues it on the
        ' program's thread.
        Dim Main As Form = MainForm()
        Return CType(Main.EndInvoke(Main.BeginInvoke(Work)), T)
    End Function

    ''' <summary>
    ''' Queues Work on the program's thread without waiting, since it may open a modal dialog.
    ''' Later calls run after it, or inside that dialog's loop.
    ''' </summary>
    Public Sub UI(ByVal Work As Action)
        MainForm().BeginInvoke(Work)
    End Sub

    Private Function MainForm() As Form
        Dim Main As Form = Nothing
        While Main Is Nothing
            For Each Frm As Form In Application.OpenForms
                If TypeOf Frm Is GetAlibaba.FrmSetup AndAlso Frm.IsHandleCreated Then Main = Frm
            Next
            If Main Is Nothing Then Thread.Sleep(100)
        End While
        Return Main
    End Function

    ''' <summary>
    ''' The newest open window of type F, waiting for it to be shown.
    ''' </summary>
    Public Function Window(Of F As Form)(Optional ByVal Seconds As Integer = 20) As F
        Return WaitFor(Function()
                           Dim Found As F = Nothing
                           For Each Frm As Form In Application.OpenForms
                               If TypeOf Frm Is F AndAlso Frm.Visible Then Found = CType(Frm, F)
                           Next
                           Return Found
                       End Function, Seconds)
    End Function

    ''' <summary>
    ''' Waits for a message box, answers it and gives its text.
    ''' </summary>
    Public Function Message(Optional ByVal Answer As DialogResult = DialogResult.OK, Optional ByVal Seconds As Integer = 20) As String
        Return WaitFor(Function()
                           For Each Frm As Form In Application.OpenForms
                               If Frm.GetType().Name = "MessageBoxForm" AndAlso Frm.Visible Then
                                   Dim Text As String = CStr(Frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Frm))
                                   Frm.DialogResult = Answer
                                   Return Text
                               End If
                           Next
                           Return Nothing
                       End Function, Seconds)
    End Function

    ''' <summary>
    ''' Sends the program's requests, to any host, through the test site, which answers https
    ''' too with a certificate that only this process accepts.
    ''' </summary>
    Public Sub UseProxy(ByVal Site As TestSite)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy(Site.Root)
        Net.ServicePointManager.ServerCertificateValidationCallback = Function(Sender, Certificate, Chain, Errors) True
    End Sub

    ''' <summary>
    ''' Makes the task database Data\Name.mdb from the program's template with these rows,
    ''' each a list of column and value pairs, and writes its task file.
    ''' </summary>
    Public Shared Sub WriteTaskDb(ByVal Dir As String, ByVal Name As String, ByVal ParamArray Rows As String()())
        MainWindowTests.WriteTask(Dir, Name, Rows.Length)
        Dim DbPath As String = Path.Combine(Dir, "Data", Name & ".mdb")
        File.Copy(Path.Combine(Dir, "Mode.dll"), DbPath)
        Using Conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & DbPath)
            Conn.Open()
            For Each Row As String() In Rows
                Using Cmd As New Mono.Data.Sqlite.SqliteCommand(Conn)
                    Dim Names As New List(Of String)
                    For i As Integer = 0 To Row.Length - 1 Step 2
                        Names.Add(Row(i))
                        Cmd.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter With {.Value = Row(i + 1)})
                    Next
                    Cmd.CommandText = "insert into DataList (" & String.Join(",", Names) & ") values (" & String.Join(",", Names.ConvertAll(Function(n) "?")) & ")"
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>
    ''' One column of a task database, by ID.
    ''' </summary>
    Public Function ReadColumn(ByVal Name As String, ByVal Column As String) As Dictionary(Of Integer, String)
        Dim Values As New Dictionary(Of Integer, String)
        Using Conn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Dir, "Data", Name & ".mdb"))
            Conn.Open()
            Using Cmd As New Mono.Data.Sqlite.SqliteCommand("select ID, " & Column & " from DataList", Conn), Reader As Data.IDataReader = Cmd.ExecuteReader()
                While Reader.Read()
                    Values(CInt(Reader(0))) = If(Reader.IsDBNull(1), Nothing, CStr(Reader(1)))
                End While
            End Using
        End Using
        Return Values
    End Function

    ''' <summary>
    ''' The splash screen, which shows on a thread of its own before the main window.
    ''' </summary>
    Public Function Splash() As GetAlibaba.WelCome
        For i As Integer = 1 To 200
            Try
                For Each Frm As Form In Application.OpenForms
                    If TypeOf Frm Is GetAlibaba.WelCome Then Return CType(Frm, GetAlibaba.WelCome)
                Next
            Catch ex As InvalidOperationException
            End Try
            Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The main window, once it has loaded.
    ''' </summary>
    Public Function Main() As GetAlibaba.FrmSetup
        Return Window(Of GetAlibaba.FrmSetup)()
    End Function
End Class
