' Stand-in for the browser control, which has no engine under Mono: a browser engine is a renderer
' that is not rebuilt. Navigate fetches the page with HttpWebRequest (default proxy, redirects
' followed, one cookie container per browser), shows its text, then raises StatusTextChanged and
' DocumentCompleted on the form's thread. Only the members the forms use are here.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Global.System.Windows.Forms

    Public Class WebBrowser
        Inherits Control

        ''' <summary>
        ''' These three settings are stored only. Nothing here reads them, unlike the real control,
        ''' where they change its script-error dialogs, shortcuts and context menu.
        ''' </summary>
        Public Property ScriptErrorsSuppressed As Boolean
        Public Property WebBrowserShortcutsEnabled As Boolean = True
        Public Property IsWebBrowserContextMenuEnabled As Boolean = True
        Public ReadOnly Property Url As Uri
        Public ReadOnly Property IsBusy As Boolean
        Public ReadOnly Property StatusText As String = ""
        Public ReadOnly Property Document As HtmlDocument

        Public Event StatusTextChanged As EventHandler
        Public Event DocumentCompleted As WebBrowserDocumentCompletedEventHandler

        Private ReadOnly Cookies As New CookieContainer

        Public Sub Navigate(ByVal urlString As String)
            Dim Address As New Uri(urlString)
            Dim Context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext)
            _IsBusy = True
            Dim T As New Thread(Sub()
                                    Dim Loaded As Uri = Address
                                    Dim Html As String = ""
                                    Dim Status As String = "完成"
                                    Try
                                        Html = Fetch(Address, Loaded)
                                    Catch ex As Exception
                                        Status = ex.Message
                                    End Try
                                    Context.Post(Sub(State) Completed(Loaded, Html, Status), Nothing)
                                End Sub)
            T.IsBackground = True
            T.Start()
        End Sub

        ''' <summary>
        ''' Reads the page in the charset its header or its markup names, UTF-8 by default. An
        ''' error status still gives its page.
        ''' </summary>
        Private Function Fetch(ByVal Address As Uri, ByRef Loaded As Uri) As String
            Dim Request As HttpWebRequest = CType(WebRequest.Create(Address), HttpWebRequest)
            Request.CookieContainer = Cookies
            Dim Response As HttpWebResponse
            Try
                Response = CType(Request.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                Response = CType(ex.Response, HttpWebResponse)
            End Try
            Dim Body As New MemoryStream
            Dim ContentType As String
            Using Response
                Response.GetResponseStream().CopyTo(Body)
                Loaded = Response.ResponseUri
                ContentType = Response.ContentType
            End Using
            Dim Bytes As Byte() = Body.ToArray()
            Dim Charset As String = Regex.Match(ContentType & Encoding.ASCII.GetString(Bytes), "charset=[""']?([\w-]+)", RegexOptions.IgnoreCase).Groups(1).Value
            Dim PageEncoding As Encoding = Encoding.UTF8
            Try
                If Charset <> "" Then PageEncoding = Encoding.GetEncoding(Charset)
            Catch ex As ArgumentException
            End Try
            Return PageEncoding.GetString(Bytes)
        End Function

        Private Sub Completed(ByVal Loaded As Uri, ByVal Html As String, ByVal Status As String)
            _Url = Loaded
            _Document = New HtmlDocument(Html, Cookies.GetCookieHeader(Loaded))
            _IsBusy = False
            _StatusText = Status
            Invalidate()
            RaiseEvent StatusTextChanged(Me, EventArgs.Empty)
            RaiseEvent DocumentCompleted(Me, New WebBrowserDocumentCompletedEventArgs(Loaded))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If _Document IsNot Nothing Then TextRenderer.DrawText(e.Graphics, _Document.Body.InnerText, Font, ClientRectangle, ForeColor, TextFormatFlags.WordBreak)
        End Sub
    End Class

    Public Class HtmlDocument
        Public ReadOnly Property Body As HtmlElement
        Public ReadOnly Property Cookie As String

        Friend Sub New(ByVal Html As String, ByVal Cookie As String)
            ' Only the markup fetched from the server is kept. Scripts in the page never run,
            ' unlike the real control, whose Document reflects changes that scripts make.
            Dim Inner As Match = Regex.Match(Html, "<body[^>]*>(.*)</body>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            _Body = New HtmlElement(If(Inner.Success, Inner.Groups(1).Value, Html))
            _Cookie = Cookie
        End Sub
    End Class

    Public Class HtmlElement
        Public ReadOnly Property InnerHtml As String

        Friend Sub New(ByVal InnerHtml As String)
            _InnerHtml = InnerHtml
        End Sub

        Public ReadOnly Property InnerText As String
            Get
                Return WebUtility.HtmlDecode(Regex.Replace(_InnerHtml, "<[^>]*>", ""))
            End Get
        End Property
    End Class

End Namespace
