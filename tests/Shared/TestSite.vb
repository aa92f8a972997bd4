Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' One request as the test site saw it. Url is absolute: a request sent through the site as a
''' proxy keeps the host it was meant for.
''' </summary>
Public Class SiteRequest
    Public Method As String
    Public Url As Uri
    ''' <summary>
    ''' Names are matched without regard to case, so Header("cookie") finds Cookie. A repeated
    ''' header line replaces the earlier value.
    ''' </summary>
    Public Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Body As Byte()

    Public Function Header(ByVal Name As String) As String
        ' A missing header gives "", so the echo page prints nothing for it.
        Return If(Headers.ContainsKey(Name), Headers(Name), "")
    End Function
End Class

Public Class SiteResponse
    Public Status As Integer = 200
    Public Headers As New List(Of String)
    ''' <summary>
    ''' An empty default body means a bare response is sent with Content-Length 0.
    ''' </summary>
    Public Body As Byte() = New Byte() {}

    Public Shared Function Page(ByVal Html As String, Optional ByVal ContentType As String = "text/html", Optional ByVal Charset As String = "utf-8") As SiteResponse
        Dim r As New SiteResponse
        r.Headers.Add("Content-Type: " & ContentType)
        ' The charset only chooses the body bytes; the Content-Type header is written without it.
        r.Body = Encoding.GetEncoding(Charset).GetBytes(Html)
        Return r
    End Function
End Class

''' <summary>
''' A small HTTP server on 127.0.0.1 for the tests. It answers requests made to it directly and,
''' as a proxy, requests for any other host, so code that names a fixed site reaches it.
''' </summary>
Public Class TestSite
    Implements IDisposable

    Private ReadOnly Listener As TcpListener
    Private ReadOnly Handler As Func(Of SiteRequest, SiteResponse)
    Public ReadOnly Requests As New List(Of SiteRequest)

    Public Sub New(ByVal Handler As Func(Of SiteRequest, SiteResponse))
        Me.Handler = Handler
        ' Port 0 lets the system pick a free port, which the Port property then reads back.
        Listener = New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim T As New Thread(AddressOf Accept)
        ' A background thread does not keep the test process alive after the tests end.
        T.IsBackground = True
        T.Start()
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public ReadOnly Property Root() As String
        Get
            Return "http://127.0.0.1:" & Port & "/"
        End Get
    End Property

    ''' <summary>
    ''' Loops until Listener.Stop makes AcceptTcpClient throw; the empty catch is what ends the
    ''' loop.
    ''' </summary>
    Private Sub Accept()
        Try
            Do
                Dim Client As TcpClient = Listener.AcceptTcpClient()
                ' Each connection gets its own thread and carries one request, since every answer
                ' says Connection: close.
                Dim T As New Thread(Sub() Serve(Client))
                T.IsBackground = True
                T.Start()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Serve(ByVal Client As TcpClient)
        Try
            Using Client
                Dim Stream As Stream = Client.GetStream()
                Dim Req As SiteRequest = ReadRequest(Stream, "http://127.0.0.1:" & Port)
                ' For CONNECT the site answers 200, wraps the same stream in TLS with the test
                ' certificate, then reads the tunnelled request with an https origin.
                If Req.Method = "CONNECT" Then
                    Dim Host As String = Req.Url.Host
                    Dim Hello As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    Stream.Write(Hello, 0, Hello.Length)
                    Dim Tls As New System.Net.Security.SslStream(Stream)
                    Tls.AuthenticateAsServer(TestCertificate.Value)
                    Stream = Tls
                    Req = ReadRequest(Stream, "https://" & Host)
                End If
                ' Serve threads run at the same time, so additions to the shared list are locked.
                SyncLock Requests
                    Requests.Add(Req)
                End SyncLock
                Dim Res As SiteResponse = Handler(Req)
                ' The reason phrase is a fixed placeholder. Handlers must not add their own
                ' Content-Length, because one is always appended from the body.
                Dim Head As New StringBuilder("HTTP/1.1 " & Res.Status & " X" & vbCrLf)
                For Each H As String In Res.Headers
                    Head.Append(H & vbCrLf)
                Next
                Head.Append("Content-Length: " & Res.Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                Dim HeadBytes As Byte() = Encoding.UTF8.GetBytes(Head.ToString())
                Stream.Write(HeadBytes, 0, HeadBytes.Length)
                Stream.Write(Res.Body, 0, Res.Body.Length)
                Stream.Flush()
            End Using
        Catch ex As Exception
            ' A failed connection is logged and closed; the other connections go on.
            Console.WriteLine("SITEERR " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Reads one byte at a time, so no bytes past the header are consumed before the body is read.
    ''' CR is dropped, LF ends the line, and end of stream ends it too.
    ''' </summary>
    Private Shared Function ReadLine(ByVal Stream As Stream) As String
        Dim Line As New List(Of Byte)
        Do
            Dim b As Integer = Stream.ReadByte()
            If b < 0 Or b = 10 Then Exit Do
            If b <> 13 Then Line.Add(CByte(b))
        Loop
        Return Encoding.UTF8.GetString(Line.ToArray())
    End Function

    Private Shared Function ReadRequest(ByVal Stream As Stream, ByVal Origin As String) As SiteRequest
        Dim Req As New SiteRequest
        ' The request line splits into method, target and version.
        Dim Parts As String() = ReadLine(Stream).Split(" "c)
        Req.Method = Parts(0)
        Do
            Dim Line As String = ReadLine(Stream)
            If Line = "" Then Exit Do
            Dim Colon As Integer = Line.IndexOf(":"c)
            ' The name is everything before the first colon, and the value is the trimmed rest.
            Req.Headers(Line.Substring(0, Colon)) = Line.Substring(Colon + 1).Trim()
        Loop
        If Req.Method = "CONNECT" Then
            ' A CONNECT target is host:port, so it is given an https scheme to parse.
            Req.Url = New Uri("https://" & Parts(1))
        ElseIf Parts(1).StartsWith("/") Then
            ' A path-only target takes its host from the tunnel origin for https, or from the Host
            ' header for plain requests.
            Req.Url = New Uri(If(Origin.StartsWith("https"), Origin, "http://" & Req.Header("Host")) & Parts(1))
        Else
            ' Clients using the site as a proxy send the absolute URL, which keeps the host they
            ' meant.
            Req.Url = New Uri(Parts(1))
        End If
        ' Reads exactly Content-Length bytes. If the stream ends early the loop stops, and the
        ' rest of the array stays zero.
        Dim Length As Integer = If(Req.Headers.ContainsKey("Content-Length"), CInt(Req.Headers("Content-Length")), 0)
        Req.Body = New Byte(Length - 1) {}
        Dim Got As Integer = 0
        While Got < Length
            Dim n As Integer = Stream.Read(Req.Body, Got, Length - Got)
            If n <= 0 Then Exit While
            Got += n
        End While
        Return Req
    End Function

    ''' <summary>
    ''' A throwaway certificate for the CONNECT tunnels, made once with openssl.
    ''' </summary>
    Private Shared ReadOnly TestCertificate As New Lazy(Of System.Security.Cryptography.X509Certificates.X509Certificate2)(
        Function()
            ' One folder per process, so parallel test runs do not share certificate files.
            Dim Dir As String = Path.Combine(Path.GetTempPath(), "testsite-" & Process.GetCurrentProcess().Id)
            Directory.CreateDirectory(Dir)
            Dim Pfx As String = Path.Combine(Dir, "site.pfx")
            Dim Script As String = "cd '" & Dir & "' && openssl req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -subj /CN=test -days 2 2>/dev/null && openssl pkcs12 -export -inkey k.pem -in c.pem -out site.pfx -passout pass:test -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1"
            ' Runs openssl through sh, so both must be on the path. Lazy makes sure this runs at
            ' most once per process.
            Process.Start("sh", "-c """ & Script & """").WaitForExit()
            Return New System.Security.Cryptography.X509Certificates.X509Certificate2(Pfx, "test")
        End Function)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the accept thread leave its loop; open connections finish on
        ' their own threads.
        Listener.Stop()
    End Sub
End Class
