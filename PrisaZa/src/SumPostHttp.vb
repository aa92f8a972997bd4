' Sends blocking HTTP POST requests through MSXML and returns the response body decoded to a
' string, or an empty string when sending fails. One method posts a prebuilt multipart byte body
' under a caller-supplied boundary; the other posts a url-encoded string and can decode the reply
' as UTF-8. Both set the cookie, referer and agent headers the same way before sending.
Imports System.Text
Imports MSXML2
Public Class SumPostHttp
    '自定义函数传入 上个网址,新的网址， POST的中文数据,cookietest（保存cookie信息， 在同一个IE打开中，除了第一次连接为""外，其余都要用到上次的值！！）
    Function PostHttpPagePic(ByVal RefererUrl As String, ByVal PostUrl As String, ByVal PostData As Byte(), ByVal cookietest As String, ByVal GetBoundary As String) As String
        ' Errors never throw here; execution moves on and the Err.Number check after send turns
        ' any failure so far into an empty result.
        On Error Resume Next
        Dim ReHtml As String = ""

        Dim Pobj As New XMLHTTP60
        ' The False argument makes the call synchronous, so send blocks until the whole response
        ' has arrived.
        Pobj.open("POST", PostUrl, False)
        If cookietest <> "" Then
            Pobj.setRequestHeader("Cookie", cookietest) '发送cookie信息（其实根本不用发送也行）
        End If
        Pobj.setRequestHeader("Content-Length", PostData.Length)
        Pobj.setRequestHeader("UserAgent", "Mozilla/4.0 (compatible; MSIE 6.01; Windows NT 5.0)")
        Pobj.setRequestHeader("Referer", RefererUrl) '发送软件的头信息（其实根本不用发送也行，但有些网页需要验证头FORM的来源信息）
        ' The boundary must be the same one used to build the PostData bytes, or the server cannot
        ' split the parts.
        Pobj.setRequestHeader("Content-Type", "multipart/form-data; boundary=" + GetBoundary)
        Pobj.send(PostData)   '这里发送 字节类型的数据
        ' An empty return means either a failed send or a genuinely empty page; callers cannot
        ' tell these apart.
        If Err.Number <> 0 Then
            Pobj = Nothing
            PostHttpPagePic = ""
            Exit Function
        End If

        cookietest = Pobj.getResponseHeader("Set-Cookie") '返回cookie信息
        ' The raw bytes are decoded with the system's default code page, so a page in another
        ' charset comes back garbled.
        ReHtml = System.Text.Encoding.Default.GetString(CType(Pobj.responseBody, Byte())) '返回的区域网页HTML（取出的是一个字节一个字节的数据， 需要用Encoding.Default系统默认编码方式 编码成的字符串）

        Pobj = Nothing
        PostHttpPagePic = ReHtml

    End Function



    '自定义函数传入 上个网址,新的网址， POST的中文数据,cookietest（保存cookie信息， 在同一个IE打开中，除了第一次连接为""外，其余都要用到上次的值！！）
    Function PostHttpPage(ByVal RefererUrl As String, ByVal PostUrl As String, ByVal PostData As String, ByVal cookietest As String, ByVal EncodingStr As String) As String
        On Error Resume Next
        Dim ReHtml As String = ""
        Dim Pobj As New XMLHTTP()
        Pobj.open("POST", PostUrl, False)
        If cookietest <> "" Then
            Pobj.setRequestHeader("Cookie", cookietest) '发送cookie信息（其实根本不用发送也行）
        End If

        Pobj.setRequestHeader("Content-Length", Len(PostData))
        Pobj.setRequestHeader("Content-Type", "application/x-www-form-urlencoded")
        Pobj.setRequestHeader("UserAgent", "Mozilla/4.0 (compatible; MSIE 6.01; Windows NT 5.0)")
        Pobj.setRequestHeader("Referer", RefererUrl) '发送软件的头信息（其实根本不用发送也行，但有些网页需要验证头FORM的来源信息）
        Pobj.send(PostData)   '这里发送POST数据
        If Err.Number <> 0 Then
            Pobj = Nothing
            PostHttpPage = ""
            Exit Function
        End If

        cookietest = Pobj.getResponseHeader("Set-Cookie") '返回cookie信息
        ' Only the exact lowercase string "utf8" selects UTF-8; "UTF-8", "" or anything else falls
        ' through to the default code page.
        If EncodingStr = "utf8" Then
            ReHtml = System.Text.Encoding.UTF8.GetString(CType(Pobj.responseBody, Byte())) '返回的区域网页HTML（取出的是一个字节一个字节的数据， 需要用Encoding.UTF8的UTF8编码 编码成的字符串）
        Else
            ReHtml = System.Text.Encoding.Default.GetString(CType(Pobj.responseBody, Byte())) '返回的区域网页HTML（取出的是一个字节一个字节的数据， 需要用Encoding.Default系统默认编码方式 编码成的字符串）
        End If

        Pobj = Nothing
        PostHttpPage = ReHtml
    End Function
End Class
