' Stand-in for the MSXML2 COM library (XMLHTTP, XMLHTTP60), which can't be had here. It holds only
' the members that PrisaZa calls and makes a real synchronous request with HttpWebRequest, so the
' default proxy is honoured and redirects are followed.
Imports System.IO
Imports System.Net
Imports System.Text

Namespace MSXML2

    Public Class XMLHTTP
        Private Request As HttpWebRequest
        Private Response As HttpWebResponse
        Private Body As Byte()
        Private State As Integer

        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing, Optional ByVal bstrUser As Object = Nothing, Optional ByVal bstrPassword As Object = Nothing)
            Request = CType(WebRequest.Create(bstrUrl), HttpWebRequest)
            Request.Method = bstrMethod
            Response = Nothing
            Body = Nothing
            State = 1
        End Sub

        ''' <summary>
        ''' Headers that HttpWebRequest keeps as properties go there; the rest replace any earlier
        ''' value of the same name.
        ''' </summary>
        Public Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String)
            Select Case bstrHeader.ToLower()
                Case "content-length"
                    Request.ContentLength = CLng(bstrValue)
                Case "content-type"
                    Request.ContentType = bstrValue
                Case "referer"
                    Request.Referer = bstrValue
                Case "user-agent"
                    Request.UserAgent = bstrValue
                Case Else
                    Request.Headers(bstrHeader) = bstrValue
            End Select
        End Sub

        ''' <summary>
        ''' Sends a String (as UTF-8) or a Byte() body and waits for the whole response. An HTTP
        ''' error status still gives its body; a failed connection raises.
        ''' </summary>
        Public Sub send(Optional ByVal varBody As Object = Nothing)
            Dim Data As Byte()
            If TypeOf varBody Is Byte() Then
                Data = CType(varBody, Byte())
            Else
                Data = Encoding.UTF8.GetBytes(If(CStr(varBody), ""))
            End If
            If Data.Length > 0 Then
                Request.ContentLength = Data.Length
                Using Stream As Stream = Request.GetRequestStream()
                    Stream.Write(Data, 0, Data.Length)
                End Using
            End If
            Try
                Response = CType(Request.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                Response = CType(ex.Response, HttpWebResponse)
            End Try
            Using Stream As Stream = Response.GetResponseStream(), Buffer As New MemoryStream
                Stream.CopyTo(Buffer)
                Body = Buffer.ToArray()
            End Using
            Response.Close()
            State = 4
        End Sub

        Public ReadOnly Property readyState() As Integer
            Get
                Return State
            End Get
        End Property

        Public ReadOnly Property responseBody() As Byte()
            Get
                Return Body
            End Get
        End Property

        Public Function getResponseHeader(ByVal bstrHeader As String) As String
            Return Response.Headers(bstrHeader)
        End Function
    End Class

    Public Class XMLHTTP60
        Inherits XMLHTTP
    End Class

    Public Class XMLHTTP60Class
        Inherits XMLHTTP60
    End Class

End Namespace
