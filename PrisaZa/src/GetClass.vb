' Fetches web pages and files over HTTP and pulls link, e-mail, image and Flash addresses out of
' fetched markup. Requests go either through HttpWebRequest (GetPageCodeCookies, GetPageCode,
' GetHTML, GetURLCharSet and the DownFile_ size and name probes) or through the synchronous MSXML2
' XMLHTTP60 object (GetHtmlCode, DownFile_GetSaveFile, PostLoginPage). Most public methods first
' compare their dalvabex argument with a fixed string and return an empty value on a mismatch.
' When no encoding is given, GetPageCodeCookies and GetHTML call GetURLCharSet, which requests the
' same URL a second time only to find its charset. The extractors share FormatUrl to make
' references absolute and GetFileExtends to filter by extension, and the class keeps no fields, so
' calls share no state.
Imports System.Text
Imports System.Text.RegularExpressions
Imports MSXML2
Imports System.Net
Imports System.IO

Public Class GetClass

    ''' <summary>
    ''' 抓取网页原代码(可自定义附带cookie抓取，跟随转向)
    ''' </summary>
    ''' <param name="dalvabex">检查密码（A74F14C1BF616F1AB87BB3659D5A0595）</param>
    ''' <param name="URL">抓取地址</param>
    ''' <param name="EncodingStr">编码方式(GB2312/UTF8)，默认源码自动</param>
    ''' <param name="SiteCookie">Cookie文本（可选）</param>
    ''' <param name="Timeouts">超时设置,默认2分钟</param>
    ''' <param name="UseProxy">是否使用代理</param>
    ''' <param name="ProxyAddress">代理IP</param>
    ''' <param name="ProxyPort">代理端口</param>
    ''' <param name="UserName">代理用户名</param>
    ''' <param name="PassWord">代理密码</param>
    ''' <param name="Domain">代理验证域</param>
    ''' <param name="MyAllowAutoRedirect">GET跟随转向(可选）</param>
    ''' <returns>返回抓取结果</returns>
    Function GetPageCodeCookies(ByVal dalvabex As String, ByVal URL As String, Optional ByVal EncodingStr As String = "", Optional ByVal SiteCookie As String = Nothing, Optional ByVal Timeouts As Integer = 120000, Optional ByVal UseProxy As Boolean = False, Optional ByVal ProxyAddress As String = "", Optional ByVal ProxyPort As Integer = 0, Optional ByVal UserName As String = "", Optional ByVal PassWord As String = "", Optional ByVal Domain As String = "", Optional ByVal MyAllowAutoRedirect As Boolean = True) As String

        ' Returns "" unless the first argument equals this fixed string. Every public method that
        ' takes dalvabex applies the same rule.
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return ""

        ' Declared outside the Try so the Catch block can still close a response that was received
        ' before a later step failed.
        Dim rep As HttpWebResponse = Nothing
        Try
            Dim req As HttpWebRequest = HttpWebRequest.Create(URL)
            req.Accept = "image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, application/vnd.ms-excel, application/msword, application/x-shockwave-flash, */*"
            req.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; Maxthon; .NET CLR 2.0.7.1030)"
            req.Headers.Add("Cookie", SiteCookie)
            req.Method = "GET"
            req.Timeout = Timeouts
            ' When False, redirects are not followed, so the response read is the redirecting
            ' response itself rather than its target.
            req.AllowAutoRedirect = MyAllowAutoRedirect
            ' Proxy credentials carry a domain only when Domain is non-empty; otherwise the
            ' two-argument NetworkCredential is used.
            If UseProxy Then
                Dim WebProxy As New Net.WebProxy(ProxyAddress, ProxyPort)
                If Domain <> "" Then
                    WebProxy.Credentials = New NetworkCredential(UserName, PassWord, Domain)
                Else
                    WebProxy.Credentials = New NetworkCredential(UserName, PassWord)
                End If
                req.Proxy = WebProxy
            End If
            rep = req.GetResponse()
            Dim ContentType As String = rep.ContentType
            ' Only content types starting with lowercase "text" are read. "text/html; charset=gbk"
            ' passes, while "image/png", "application/json" or an empty header return "" after
            ' closing the response.
            If Left(ContentType, 4) <> "text" Then
                req = Nothing
                rep.Close()
                rep = Nothing
                Return ""
            End If

            Dim ContentEncoding As String = rep.ContentEncoding
            Dim sm As Stream
            ' Only the exact value "gzip" is decompressed; any other Content-Encoding is read from
            ' the raw stream as it arrives.
            Select Case ContentEncoding
                Case "gzip"
                    sm = New Compression.GZipStream(rep.GetResponseStream(), Compression.CompressionMode.Decompress)
                Case Else
                    sm = rep.GetResponseStream()
            End Select
            Dim sr As StreamReader

            ' The name is lowercased first, so "GB2312" and "gb2312" both select Encoding.Default,
            ' the system ANSI code page. Only "utf8" without a hyphen selects UTF-8; "utf-8" or
            ' any other name falls to Encoding.Default.
            If EncodingStr <> "" Then
                Select Case EncodingStr.ToLower
                    Case "gb2312"
                        sr = New StreamReader(sm, Encoding.Default)
                    Case "utf8"
                        sr = New StreamReader(sm, Encoding.UTF8)
                    Case Else
                        sr = New StreamReader(sm, Encoding.Default)
                End Select
            Else
                ' Issues a second, separate request to the same URL. An empty result means no
                ' charset was found or that request failed, and the body is then decoded with
                ' Encoding.Default.
                Dim codestr As String = GetURLCharSet(URL)
                If codestr = "" Then
                    sr = New StreamReader(sm, Encoding.Default)
                Else
                    ' An unknown charset name makes GetEncoding throw, which lands in the Catch
                    ' and makes the whole call return "".
                    sr = New StreamReader(sm, System.Text.Encoding.GetEncoding(codestr))
                End If
            End If

            ' The whole body is read into memory before the streams and response are closed.
            Dim returnStr = sr.ReadToEnd
            sm.Close()
            sm.Dispose()
            sm = Nothing
            sr.Close()
            sr.Dispose()
            sr = Nothing
            req = Nothing
            rep.Close()
            rep = Nothing
            Return returnStr
        Catch ex As Exception
            If rep IsNot Nothing Then rep.Close()
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 抓取网页源代码(老用户默认使用这条)
    ''' </summary>
    ''' <param name="dalvabex">检查密码（A74F14C1BF616F1AB87BB3659D5A0595）</param>
    ''' <param name="URL">抓取地址</param>
    ''' <param name="EncodingStr">编码方式(GB2312/UTF8)，默认Default</param>
    ''' <param name="Timeouts">超时设置</param>
    ''' <param name="UseProxy">是否使用代理</param>
    ''' <param name="ProxyAddress">代理IP</param>
    ''' <param name="ProxyPort">代理端口</param>
    ''' <param name="UserName">代理授权用户名</param>
    ''' <param name="PassWord">代理授权密码</param>
    ''' <param name="Domain">代理验证域</param>
    ''' <param name="Cookie">COOKIE值</param>
    ''' <returns>返回抓取到的源代码部分</returns>
    Function GetPageCode(ByVal dalvabex As String, ByVal URL As String, Optional ByVal EncodingStr As String = "Default", Optional ByVal Timeouts As Integer = 120000, Optional ByVal UseProxy As Boolean = False, Optional ByVal ProxyAddress As String = "", Optional ByVal ProxyPort As Integer = 0, Optional ByVal UserName As String = "", Optional ByVal PassWord As String = "", Optional ByVal Domain As String = "", Optional ByVal Cookie As String = Nothing) As String
        ' With On Error Resume Next, a failing statement is skipped and execution carries on with
        ' the next one, so no error reaches the caller.
        On Error Resume Next
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return ""
        Dim req As HttpWebRequest = TryCast(HttpWebRequest.Create(URL), HttpWebRequest)
        req.Accept = "image/gif, image/x-xbitmap, image/jpeg, image/pjpeg, application/vnd.ms-excel, application/msword, application/x-shockwave-flash, */*"
        req.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; SV1; Maxthon; .NET CLR 2.0.7.1030)"
        ' The Cookie header is set only when a non-empty value is given. VB compares a Nothing
        ' string equal to "", so a Nothing Cookie skips this block without error.
        If Cookie IsNot Nothing And Cookie <> "" Then
            req.Headers("Cookie") = Cookie
        End If
        If UseProxy Then
            Dim WebProxy As New Net.WebProxy(ProxyAddress, ProxyPort)
            If Domain <> "" Then
                WebProxy.Credentials = New NetworkCredential(UserName, PassWord, Domain)
            Else
                WebProxy.Credentials = New NetworkCredential(UserName, PassWord)
            End If
            req.Proxy = WebProxy
        End If
        req.Method = "GET"
        req.Timeout = Timeouts
        ' Unlike GetPageCodeCookies, no content-type check or gzip handling is done here; the body
        ' is read whatever its type.
        Dim rep As WebResponse = req.GetResponse()
        Dim sr As System.IO.StreamReader
        ' The match is case-sensitive here. Only the exact "utf8" picks UTF-8, and every other
        ' value, including the default "Default" and "GB2312", decodes with Encoding.Default.
        Select Case EncodingStr
            Case "gb2312"
                sr = New System.IO.StreamReader(rep.GetResponseStream(), System.Text.Encoding.Default)
            Case "utf8"
                sr = New System.IO.StreamReader(rep.GetResponseStream(), System.Text.Encoding.UTF8)
            Case Else
                sr = New System.IO.StreamReader(rep.GetResponseStream(), System.Text.Encoding.Default)
        End Select
        Dim returnStr = sr.ReadToEnd
        sr.Close()
        sr.Dispose()
        Return returnStr
    End Function

    ''' <summary>
    ''' 抓取页面源代码（程序自动分析页面编码，GZIP压缩~效果更赞，但有略慢，建议在需要的时候使用该方式，特别是在抓别人页面的时候使用[其实有时候是被人骗我转）
    ''' </summary>
    ''' <param name="dalvabex">检查密码（A74F14C1BF616F1AB87BB3659D5A0595）</param>
    ''' <param name="URL">抓取地址</param>
    ''' <returns>返回抓取到的源代码</returns>
    ''' <remarks>
    ''' 适合一般网页抓取，无POST和Cookie记忆要求的时候用，效果也不错，一般的抓取都可以搞定的
    ''' </remarks>
    Function GetHTML(ByVal dalvabex As String, ByVal URL As String) As String
        ' Works like GetPageCodeCookies with no options: it sends no custom headers and uses the
        ' request's default timeout. It always asks GetURLCharSet for the encoding, so each call
        ' makes two requests.
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return ""
        Dim Rep As HttpWebResponse = Nothing
        Try
            Dim Req As HttpWebRequest = HttpWebRequest.Create(URL)
            Rep = Req.GetResponse()
            Dim ContentType As String = Rep.ContentType
            If Left(ContentType, 4) <> "text" Then
                Req = Nothing
                Rep.Close()
                Rep = Nothing
                Return ""
            End If
            Dim ContentEncoding As String = Rep.ContentEncoding
            Dim sm As Stream
            Select Case ContentEncoding
                Case "gzip"
                    sm = New Compression.GZipStream(Rep.GetResponseStream(), Compression.CompressionMode.Decompress)
                Case Else
                    sm = Rep.GetResponseStream()
            End Select

            ' A charset found in the markup wins over the header. If neither has a charset,
            ' Encoding.Default is used.
            Dim codestr As String = GetURLCharSet(URL)
            Dim sr As StreamReader
            If codestr = "" Then
                sr = New StreamReader(sm, Encoding.Default)
            Else
                sr = New StreamReader(sm, System.Text.Encoding.GetEncoding(codestr))
            End If
            Dim returnStr = sr.ReadToEnd

            sm.Close()
            sm.Dispose()
            sm = Nothing
            sr.Close()
            sr.Dispose()
            sr = Nothing
            Req = Nothing
            Rep.Close()
            Rep = Nothing
            Return returnStr
        Catch ex As Exception
            If Rep IsNot Nothing Then Rep.Close()
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Downloads the page independently of the caller's request and returns its charset name,
    ''' lowercased when taken from the markup. It returns "" for non-text responses, for pages
    ''' without a charset and on any error.
    ''' </summary>
    Private Function GetURLCharSet(ByVal URL As String) As String
        Try
            Dim Req As HttpWebRequest = HttpWebRequest.Create(URL)
            Dim Rep As HttpWebResponse = Req.GetResponse()
            Dim ContentType As String = Rep.ContentType
            If Left(ContentType, 4) <> "text" Then
                Req = Nothing
                Rep.Close()
                Rep = Nothing
                Return ""
            End If
            Dim ContentEncoding As String = Rep.ContentEncoding
            Dim sm As Stream
            Select Case ContentEncoding
                Case "gzip"
                    sm = New Compression.GZipStream(Rep.GetResponseStream(), Compression.CompressionMode.Decompress)
                Case Else
                    sm = Rep.GetResponseStream()
            End Select
            ' The body is decoded as ASCII, which is enough to find charset names because they are
            ' ASCII. Any non-ASCII bytes only become replacement characters.
            Dim sr As StreamReader = New StreamReader(sm, Encoding.ASCII)
            Dim returnStr = sr.ReadToEnd
            ' The value may stand in double quotes, single quotes or none, and ends at a quote,
            ' a space, ">" or ";". Both content="text/html; charset=utf-8" and charset='utf-8'
            ' yield "utf-8".
            Dim codestr As String = Regex.Match(returnStr, "charset\b\s*=\s*['""]?(?<charset>[^""'\s>;]*)", RegexOptions.IgnoreCase).Groups("charset").Value

            ' The text is trimmed and lowercased, and any leftover "charset=" text is removed from
            ' the captured value.
            If codestr <> "" Then
                codestr = codestr.Trim.ToLower
                codestr = codestr.Replace("charset=", "")
            End If
            ' No charset in the markup, so the charset from the response's Content-Type header is
            ' used instead, when the header names one.
            If codestr = "" And InStr(LCase(ContentType), "charset") > 0 Then
                codestr = Rep.CharacterSet
            End If

            sm.Close()
            sm.Dispose()
            sm = Nothing
            sr.Close()
            sr.Dispose()
            sr = Nothing
            Req = Nothing
            Rep.Close()
            Rep = Nothing
            Return codestr
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 抓取网页(借用MSXML2.XMLHTTP来抓取)
    ''' </summary>
    ''' <param name="dalvabex">检查密码（A74F14C1BF616F1AB87BB3659D5A0595）</param>
    ''' <param name="Url">地址</param>
    ''' <param name="EncodingStr">编码（GB2312，UTF8），默认:GB2312</param>
    ''' <returns>返回抓取到的源代码</returns>
    Function GetHtmlCode(ByVal dalvabex As String, ByVal Url As String, Optional ByVal EncodingStr As String = "Default", Optional ByVal cookietest As String = "", Optional ByVal RefererUrl As String = "") As String
        Try
            ' Uses a synchronous XMLHTTP60 request: open is called with async False, so send
            ' blocks until the response has arrived. A dalvabex mismatch skips everything and
            ' returns the initial "".
            Dim xml As XMLHTTP60
            Dim ReturnStr As String
            ReturnStr = ""
            If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
                xml = New XMLHTTP60Class
                xml.open("GET", Url, False)
                If cookietest <> "" Then
                    xml.setRequestHeader("Cookie", cookietest)
                    xml.setRequestHeader("Cookie", cookietest)
                End If
                If RefererUrl <> "" Then
                    xml.setRequestHeader("Referer", RefererUrl)
                End If
                xml.send("")
                ' readyState 4 means the request completed. In any other state the method returns
                ' "".
                If xml.readyState = 4 Then
                    ' Here "gb2312" decodes with the actual GB2312 encoding rather than
                    ' Encoding.Default. Any other name, including the default "Default", also
                    ' starts with GB2312.
                    Select Case EncodingStr.ToLower
                        Case "gb2312"
                            ReturnStr = Encoding.GetEncoding("GB2312").GetString(xml.responseBody)
                        Case "utf8"
                            ReturnStr = Encoding.UTF8.GetString(xml.responseBody)
                        Case Else
                            ReturnStr = Encoding.GetEncoding("GB2312").GetString(xml.responseBody)
                            ' If the GB2312-decoded text contains "charset=utf-8", the page is
                            ' fetched again through a recursive call with "utf8". That call cannot
                            ' recurse further because its branch never checks the text. The search
                            ' is case-sensitive, so a page declaring "charset=UTF-8" stays
                            ' GB2312-decoded.
                            If InStr(ReturnStr, "charset=utf-8") > 0 Then
                                ReturnStr = GetHtmlCode(dalvabex, Url, "utf8", cookietest, RefererUrl)
                            End If
                    End Select
                End If
            End If
            Return ReturnStr
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 获取超级链接，包含标题返回HASHTABLE
    ''' </summary>
    ''' <param name="HtmlCode">源代码</param>
    ''' <param name="FlagStr">标记整除的字符串</param>
    ''' <param name="PageUrl">当前页面地址</param>
    ''' <returns>返回Hashtable</returns>
    Function GetHrefA(ByVal HtmlCode As String, ByVal PageUrl As String, Optional ByVal FlagStr As String = Nothing) As Hashtable
        ' Needs no dalvabex. It returns a Hashtable keyed by absolute URL, with the same URL as
        ' the value, and errors inside the loop are skipped by On Error Resume Next.
        On Error Resume Next
        Dim HrefStr As New Hashtable
        If HtmlCode <> "" Then
            Dim strstr As New GetStringClass
            Dim basestr As String = ""
            ' GetContent is asked for the text after '<base href="' (then "<base href='") in a
            ' lowercased copy of the markup, so any base URL found is in lowercase.
            basestr = strstr.GetContent(HtmlCode.ToLower, "<base href=""", """", 0)
            If basestr = "" Then
                basestr = strstr.GetContent(HtmlCode.ToLower, "<base href='", "'", 0)
            End If
            Dim hrefpattern As String, getchk As String, mystr As String, match As System.Text.RegularExpressions.Match, getmatchvaltol As String, getmatchval As String
            ' Matches each opening <a ...> tag carrying an href attribute. The href value is then
            ' taken from the whole matched tag text rather than from the named group.
            hrefpattern = "<[A|a]\s+[^>]*[h|H)(r|R)(e|E)(f|F]=['""]{0,1}(?<url>[^""'<>]*)['""]{0,1}(|\s+[^>]*)>"
            getchk = ""
            For Each match In Regex.Matches(HtmlCode, hrefpattern)
                getmatchvaltol = match.Value
                ' Rewrites any case of "href" to lowercase so the fixed "href=" markers passed to
                ' GetContent below match tags written as HREF or Href.
                getmatchvaltol = Regex.Replace(getmatchvaltol, "href", "href", RegexOptions.IgnoreCase)
                getmatchvaltol = Replace(getmatchvaltol, "HREF", "href")
                ' Tries a double-quoted value, then a single-quoted one, then an unquoted value
                ' ending at ">" and finally at a space. For example, <a href=page.htm> yields
                ' "page.htm".
                getmatchval = strstr.GetContent(getmatchvaltol, "href=""", """", 0)
                If getmatchval = "" Then getmatchval = strstr.GetContent(getmatchvaltol, "href='", "'", 0)
                If getmatchval = "" Then
                    getmatchval = strstr.GetContent(getmatchvaltol, "href=", ">", 0)
                    If getmatchval = "" Then
                        getmatchval = strstr.GetContent(getmatchvaltol, "href=", " ", 0)
                    End If
                End If
                ' Removes every "amp;", turning "list.asp?a=1&amp;b=2" into "list.asp?a=1&b=2".
                getmatchval = Replace(getmatchval, "amp;", "").Trim
                ' GetFileExtends returns the text after the last dot. For "show.asp?id=3" it
                ' returns "asp?id=3", which is not found in the list below, so the link is kept.
                mystr = GetFileExtends(getmatchval)
                ' The extension is looked up in this dotted list by substring. Links ending in
                ' jpg, pdf, zip and similar are dropped, while htm, asp or extension-less links go
                ' on.
                Dim filestr As String = ".png.bmp.jpg.jpeg.gif.doc.zip.rar.exe.mpg.mp3.rm.asf.avi.mpge.swf.pdf"
                ' Skips MSN chat links, mailto links and the bare "#" and "/" targets.
                If InStr(getmatchval, "msnim:chat?") = 0 And InStr(getmatchval, "mailto:") = 0 And getmatchval <> "#" And getmatchval <> "/" Then
                    If mystr <> "" Then
                        If InStr(filestr, mystr) = 0 Then
                            ' With a base href, the link is appended to the base text as written,
                            ' without FormatUrl resolution. Without one, it is resolved against
                            ' PageUrl.
                            If basestr = "" Then
                                getmatchval = FormatUrl(getmatchval, PageUrl)
                            Else
                                getmatchval = basestr & getmatchval
                            End If
                            ' A Nothing or empty FlagStr means no filter, because VB compares a
                            ' Nothing string equal to "". Otherwise only URLs containing FlagStr,
                            ' matched case-sensitively, are kept.
                            If FlagStr <> Nothing Then
                                If InStr(getmatchval, FlagStr) > 0 Then
                                    If InStr(getchk, getmatchval.ToLower) = 0 Then
                                        getchk = getchk & getmatchval.ToLower
                                        HrefStr.Add(getmatchval, getmatchval)
                                    End If
                                End If
                            Else
                                If InStr(getchk, getmatchval.ToLower) = 0 Then
                                    getchk = getchk & getmatchval.ToLower
                                    HrefStr.Add(getmatchval, getmatchval)
                                End If
                            End If
                        End If
                    Else
                        ' The extension-less branch applies the same resolution, filter and
                        ' duplicate check as the branch above.
                        If basestr = "" Then
                            getmatchval = FormatUrl(getmatchval, PageUrl)
                        Else
                            getmatchval = basestr & getmatchval
                        End If
                        If FlagStr <> Nothing Then
                            If InStr(getmatchval, FlagStr) > 0 Then
                                If InStr(getchk, getmatchval.ToLower) = 0 Then
                                    getchk = getchk & getmatchval.ToLower
                                    HrefStr.Add(getmatchval, getmatchval)
                                End If
                            End If
                        Else
                            If InStr(getchk, getmatchval.ToLower) = 0 Then
                                getchk = getchk & getmatchval.ToLower
                                HrefStr.Add(getmatchval, getmatchval)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return HrefStr
    End Function


    ''' <summary>
    ''' 获取超级链接，包含标题返回HASHTABLE
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="HtmlCode">源代码</param>
    ''' <param name="FlagStr">标记整除的字符串</param>
    ''' <param name="PageUrl">当前页面地址</param>
    ''' <returns>返回Hashtable</returns>
    Function GetHref(ByVal dalvabex As String, ByVal HtmlCode As String, ByVal PageUrl As String, Optional ByVal FlagStr As String = Nothing) As Hashtable
        ' Differs from GetHrefA: the anchor must be closed by </a>, the href comes from the url
        ' group, base href is ignored and each stored value is the raw href.
        On Error Resume Next
        Dim HrefStr As New Hashtable
        If HtmlCode <> "" Then
            ' Every "title=" in the markup, including in page text, is removed before matching.
            Dim gethtmlcode = Replace(HtmlCode, "title=", "")
            If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
                Dim getchk As String, hrefpattern As String, getmatch As System.Text.RegularExpressions.Match, getmatchitem As String, getmatchval As String, getmatchvalol As String, mystr As String
                getchk = ""
                ' Like GetHrefA's pattern, but it also requires the anchor's inner content and
                ' closing </a>. The captured title group is not read below.
                hrefpattern = "<[A|a]\s+[^>]*[h|H)(r|R)(e|E)(f|F]=['""]{0,1}(?<url>[^""'<>]*)['""]{0,1}(|\s+[^>]*)>(?:(?:<[^<>]+>)*(?<title>[^<>]*)(?:<[^<>]+>)*)</[a|A]>"
                For Each getmatch In Regex.Matches(gethtmlcode, hrefpattern)
                    getmatchvalol = getmatch.Value
                    getmatchval = getmatch.Groups("url").Value.Trim
                    ' Keeps the href exactly as written in the page. It becomes the Hashtable
                    ' value, while the key is the resolved absolute URL.
                    getmatchitem = getmatchval
                    ' The extension is computed before "amp;" is removed. This list also drops xls
                    ' and txt links, which GetHrefA keeps.
                    mystr = GetFileExtends(getmatchval)
                    Dim filestr As String = ".png.bmp.jpg.jpeg.gif.doc.xls.txt.zip.rar.exe.mpg.mp3.rm.asf.avi.mpge.swf.pdf"
                    getmatchval = Replace(getmatchval, "amp;", "")
                    If InStr(getmatchval, "msnim:chat?") = 0 And InStr(getmatchval, "mailto:") = 0 And getmatchval <> "#" And getmatchval <> "/" Then
                        If mystr <> "" Then
                            If InStr(filestr, mystr) = 0 Then
                                getmatchval = FormatUrl(getmatchval, PageUrl)
                                If FlagStr <> Nothing Then
                                    If InStr(getmatchval, FlagStr) > 0 Then
                                        ' Duplicate check by substring of the lowercase
                                        ' accumulated list, as in GetHrefA, so a key already
                                        ' present is never added a second time by this path.
                                        If InStr(getchk, getmatchval.ToLower) = 0 Then
                                            getchk = getchk & getmatchval.ToLower
                                            HrefStr.Add(getmatchval, getmatchitem)
                                        End If
                                    End If
                                Else
                                    If InStr(getchk, getmatchval.ToLower) = 0 Then
                                        getchk = getchk & getmatchval.ToLower
                                        HrefStr.Add(getmatchval, getmatchitem)
                                    End If
                                End If
                            End If
                        Else
                            getmatchval = FormatUrl(getmatchval, PageUrl)
                            If FlagStr <> Nothing Then
                                If InStr(getmatchval, FlagStr) > 0 Then
                                    If InStr(getchk, getmatchval.ToLower) = 0 Then
                                        getchk = getchk & getmatchval.ToLower
                                        HrefStr.Add(getmatchval, getmatchitem)
                                    End If
                                End If
                            Else
                                If InStr(getchk, getmatchval.ToLower) = 0 Then
                                    getchk = getchk & getmatchval.ToLower
                                    HrefStr.Add(getmatchval, getmatchitem)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return HrefStr
    End Function

    ''' <summary>
    ''' 获取EMAIL地址
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="HtmlCode">源代码</param>
    Function GetEmail(ByVal dalvabex As String, ByVal HtmlCode As String) As String
        ' Returns the addresses found as one string, each followed by CRLF, or "" when none are
        ' found or dalvabex does not match.
        On Error Resume Next
        Dim emailList As String = ""
        If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
            Dim emailstr As String, getmatch As System.Text.RegularExpressions.Match, getval As String, myfilterstr As String, fileextends As String
            ' Accepts "#" as well as "@" between the local part and the domain. The domain is
            ' either dotted labels or a bracketed IPv4 prefix, and it ends in two or three letters
            ' or one to three digits.
            emailstr = "([a-zA-Z]|[0-9])\w+([-+.]\w+)*[@|#]((\[[0-9]{1,3}\.[0-9]{1,3}\.[0-9]{1,3}\.)|(([\w-]+\.)+))([a-zA-Z]{2,3}|[0-9]{1,3})"
            For Each getmatch In Regex.Matches(HtmlCode, emailstr)
                getval = getmatch.Value
                Dim delstr As New GetStringClass
                ' The match is passed through GetStringClass.DELChinese and lowercased before the
                ' duplicate check.
                getval = delstr.DELChinese(getval).ToLower
                ' Duplicates are found by substring against the accumulated text, and this check
                ' runs before "#" is turned into "@".
                If InStr(emailList, getval) <= 0 Then
                    getval = Replace(getval, "#", "@")
                    If InStr(getval, "@") > 0 Then
                        myfilterstr = ".com|.ac|.net|.cn|.org|.edu|.gov|.biz|.cc|.info|.tv|.name|.其它|.hk|co.uk|.中国|.公司|.网络|.政务|.公益|.中國|.com.cn|.net.cn|.org.cn|.gov.cn|.edu.cn|.ac.cn|.bj.cn|.sh.cn|.tj.cn|.cq.cn|.he.cn|.sx.cn|.nm.cn|.ln.cn|.jl.cn|.hl.cn|.js.cn|.zj.cn|.ah.cn|.fj.cn|.jx.cn|.sd.cn|.ha.cn|.hb.cn|.hn.cn|.gd.cn|.gx.cn|.hi.cn|.sc.cn|.gz.cn|.yn.cn|.xz.cn|.sn.cn|.gs.cn|.qh.cn|.nx.cn|.xj.cn|.tw.cn|.hk.cn|.mo.cn|.其它.cn|.mil.cn|.政務|.網絡|.政务.cn|.公益.cn|.政務.中國|.公益.中國|.政务.中国|.公益.中国|.政務.cn|.政务.中國|.政務.中国|.com|.ad|.ae|.aero|.af|.ag|.ai|.al|.am|.an|.ao|.aq|.ar|.arpa|.as|.asia|.at|.au|.aw|.ax|.az|.ba|.bb|.bd|.be|.bf|.bg|.bh|.bi|.bj|.bm|.bn|.bo|.br|.bs|.bt|.bv|.bw|.by|.bz|.ca|.cat|.cd|.cf|.cg|.ch|.ci|.ck|.cl|.cm|.co|.coop|.cr|.cu|.cv|.cx|.cy|.cz|.de|.dj|.dk|.dm|.do|.dz|.ec|.ee|.eg|.er|.es|.et|.eu|.fi|.fj|.fk|.fm|.fo|.fr|.ga|.gb|.gd|.ge|.gf|.gg|.gh|.gi|.gl|.gm|.gn|.gp|.gq|.gr|.gs|.gt|.gu|.gw|.gy|.hm|.hn|.hr|.ht|.hu|.id|.ie|.il|.im|.in|.int|.io|.iq|.ir|.is|.it|.je|.jm|.jo|.jobs|.jp|.ke|.kg|.kh|.ki|.km|.kn|.kp|.kr|.kw|.ky|.kz|.la|.lb|.lc|.li|.lk|.lr|.ls|.lt|.lu|.lv|.ly|.ma|.mc|.md|.me|.mg|.mh|.mil|.mk|.ml|.mm|.mn|.mo|.mobi|.mp|.mq|.mr|.ms|.mt|.mu|.museum|.mv|.mw|.mx|.my|.mz|.na|.nc|.ne|.nf|.ng|.ni|.nl|.no|.np|.nr|.nu|.nz|.om|.pa|.pe|.pf|.pg|.ph|.pk|.pl|.pm|.pn|.pr|.pro|.ps|.pt|.pw|.py|.qa|.re|.ro|.rs|.ru|.rw|.sa|.sb|.sc|.sd|.se|.sg|.sh|.si|.sj|.sk|.sl|.sm|.sn|.so|.sr|.st|.su|.sv|.sy|.sz|.tc|.td|.tel|.tf|.tg|.th|.tj|.tk|.tl|.tm|.tn|.to|.tp|.tr|.travel|.tt|.tw|.tz|.ua|.ug|.uk|.us|.uy|.uz|.va|.vc|.ve|.vg|.vi|.vn|.vu|.wf|.ws|.ye|.yt|.za|.zm|.zw|.com.hk|.com.tw|.com.sg|.com.au"
                        fileextends = GetFileExtends(getval)
                        If InStr(myfilterstr, fileextends) > 0 Then
                            emailList = emailList & getval & vbCrLf
                        End If
                    End If
                End If
            Next
        End If
        Return emailList
    End Function

    ''' <summary>
    ''' 获取页面图片地址
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="HtmlCode">源代码</param>
    ''' <param name="PageUrl">当前页面地址</param>
    Function GetImages(ByVal dalvabex As String, ByVal HtmlCode As String, ByVal PageUrl As String) As String
        On Error Resume Next
        Dim getimg As String = ""
        If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
            Dim getchk As String = "", imgstr As String, getmatch As System.Text.RegularExpressions.Match, getval As String
            ' Matches a src attribute with a double-quoted or bare value followed by an image
            ' extension. For src="img/a.gif", the bare alternative matches and the match text is
            ' src="img/a.gif.
            imgstr = "(src|SRC)\s*=\s*(?:""(?<1>[^""]*)""|(?<1>\S+))\s*(.gif|.GIF|.jpg|.JPG|.png|.PNG|.bmp|.BMP)"
            For Each getmatch In Regex.Matches(HtmlCode, imgstr)
                getval = getmatch.Value
                ' Strips the attribute name and quotes from the whole match, leaving for example
                ' "img/a.gif".
                getval = Replace(getval, "SRC=", "")
                getval = Replace(getval, "src=", "")
                getval = Replace(getval, """", "")
                getval = Replace(getval, "'", "")
                getval = FormatUrl(getval, PageUrl)
                ' Duplicates are found by lowercase substring against all earlier addresses, but
                ' each address is output in its original case, one per line.
                If InStr(getchk, getval.ToLower) = 0 Then
                    getchk = getchk & getval.ToLower
                    getimg = getimg & getval & vbCrLf
                End If
            Next
        End If
        Return getimg
    End Function

    ''' <summary>
    ''' 获取界面FLASH文件地址 
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="HtmlCode">源代码</param>
    ''' <param name="PageUrl">当前页面地址</param>
    Function GetFlash(ByVal dalvabex As String, ByVal HtmlCode As String, ByVal PageUrl As String) As String
        On Error Resume Next
        Dim getchk As String = ""
        If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
            Dim flashstr As String, getmatch As System.Text.RegularExpressions.Match, getval As String
            ' Covers both src attributes and value attributes, which catches Flash movies given in
            ' a param tag. Values must end in .swf in either case.
            flashstr = "(src|SRC|value|VALUE)\s*=\s*(?:""(?<1>[^""]*)""|(?<1>\S+))\s*(.swf|.SWF)"
            For Each getmatch In Regex.Matches(HtmlCode, flashstr)
                getval = getmatch.Value
                getval = Replace(getval, "src=", "")
                getval = Replace(getval, "SRC=", "")
                getval = Replace(getval, "src=", "")
                getval = Replace(getval, "VALUE=", "")
                getval = Replace(getval, "value=", "")
                getval = Replace(Replace(getval, """", ""), "'", "")
                getval = FormatUrl(getval, PageUrl)
                ' Duplicate detection here is case-sensitive and runs against the result text
                ' itself, which is returned as CRLF-separated lines.
                If InStr(getchk, getval) <= 0 Then
                    getchk = getchk & getval & vbCrLf
                End If
            Next
        End If
        Return getchk
    End Function


    ''' <summary>
    ''' 下载文件（含返回文件名）
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="FileUrl">文件地址（完整地址)</param>
    ''' <param name="SaveFilePath">保存的目录</param>
    ''' <param name="cookietest">Cookie值</param>
    ''' <returns>返回文件名</returns>
    Function DownFile_GetSaveFile(ByVal dalvabex As String, ByVal FileUrl As String, ByVal SaveFilePath As String, ByVal cookietest As String) As String
        ' The URL is requested twice: once inside DownFile_GetFileName for the name and once here
        ' for the body. Errors are skipped by On Error Resume Next, and the name is returned even
        ' if the download step failed.
        On Error Resume Next
        Dim SaveFileName As String = ""
        If dalvabex = "A74F14C1BF616F1AB87BB3659D5A0595" Then
            ' The name comes from DownFile_GetFileName, which makes its own request. The URL's
            ' extension is appended after a dot when the name has none. SaveFilePath is joined
            ' without a separator, so it must end with one.
            SaveFileName = DownFile_GetFileName("A74F14C1BF616F1AB87BB3659D5A0595", FileUrl)
            If GetFileExtends(SaveFileName) = "" Then SaveFileName = SaveFileName & "." & GetFileExtends(FileUrl)
            Dim strpath As String = SaveFilePath & SaveFileName
            ' A synchronous XMLHTTP60 GET. send returns only after the whole body has arrived.
            Dim XMLHTTPRequest As XMLHTTP60 = New XMLHTTP60Class
            XMLHTTPRequest.open("GET", FileUrl, False, Nothing, Nothing)
            If cookietest <> "" Then
                XMLHTTPRequest.setRequestHeader("Cookie", cookietest)
                XMLHTTPRequest.setRequestHeader("Cookie", cookietest)
            End If
            XMLHTTPRequest.send("")
            If XMLHTTPRequest.readyState = 4 Then
                ' Any existing file is deleted first because FileMode.CreateNew throws when the
                ' target already exists.
                If System.IO.File.Exists(strpath) Then
                    System.IO.File.Delete(strpath)
                End If
                Dim fs As New System.IO.FileStream(strpath, System.IO.FileMode.CreateNew)
                Dim m_Stream As New System.IO.BinaryWriter(fs)
                ' The whole response body is written in one call as a byte array.
                m_Stream.Write(CType(XMLHTTPRequest.responseBody, Byte()))
                m_Stream.Close()
                fs.Close()
            End If
        End If
        Return SaveFileName
    End Function

    ''' <summary>
    ''' 获取大小
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="sUrl">远程文件的URL地址</param>
    Function DownFile_GetFileSize(ByVal dalvabex As String, ByVal sUrl As String) As Long '获取远程文件的大小
        ' Returns 0 both for a dalvabex mismatch and for any failure, so 0 does not tell an empty
        ' file apart from an error.
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return 0
        Dim HttpReq As HttpWebRequest = Nothing
        Dim HttpResp As HttpWebResponse = Nothing

        Try
            HttpReq = CType(HttpWebRequest.Create(sUrl), HttpWebRequest)
            ' Allows 5000 milliseconds and at most three redirects. MaximumResponseHeadersLength
            ' is measured in kilobytes, so headers longer than 4 KB make GetResponse throw and the
            ' method return 0.
            HttpReq.Timeout = 5000
            HttpReq.AllowAutoRedirect = True
            HttpReq.MaximumAutomaticRedirections = 3
            HttpReq.MaximumResponseHeadersLength = 4
            HttpReq.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727;)"
            ' A GET is sent, but only the headers are used. The Finally block closes the response
            ' and aborts the request without reading the body.
            HttpResp = CType(HttpReq.GetResponse(), HttpWebResponse)
            ' GetValues returns Nothing when Content-Length is absent, so indexing it throws and
            ' the Catch returns 0. A value such as "10240" converts to 10240.
            Dim HeaderVal As String() = HttpResp.Headers.GetValues("Content-Length")
            Return CType(HeaderVal(0), Long)
        Catch ex As Exception
            Return 0
        Finally
            If HttpResp IsNot Nothing Then
                HttpResp.Close()
                HttpResp = Nothing
            End If
            If HttpReq IsNot Nothing Then
                HttpReq.Abort()
                HttpReq = Nothing
            End If
        End Try


    End Function

    ''' <summary>
    ''' 获取文件名
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="sUrl">文件地址</param>
    ''' <returns>返回文件名</returns>
    Function DownFile_GetFileName(ByVal dalvabex As String, ByVal sUrl As String) As String
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return ""
        Dim HttpReq As HttpWebRequest = Nothing
        Dim HttpResp As HttpWebResponse = Nothing
        Try
            HttpReq = CType(HttpWebRequest.Create(sUrl), HttpWebRequest)
            HttpReq.Timeout = 5000
            HttpReq.AllowAutoRedirect = True
            HttpReq.MaximumAutomaticRedirections = 3
            HttpReq.MaximumResponseHeadersLength = 4
            HttpReq.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727;)"
            HttpResp = CType(HttpReq.GetResponse(), HttpWebResponse)
            Dim strFileDisposition As String = String.Empty
            ' The header lookup ignores case. An absent header gives Nothing, which VB's = treats
            ' as equal to String.Empty, so the URL branch is taken.
            Dim HeaderVal As String = HttpResp.Headers("Content-disposition")

            If HeaderVal = String.Empty Then
                Dim NameIdx As Integer = sUrl.LastIndexOf("/") + 1
                Return MakeFileNameValid(sUrl.Substring(NameIdx, sUrl.Length - NameIdx))
            Else
                ' Captures everything after "filename=" to the end of the header. For 'attachment;
                ' filename="r.pdf"' this is '"r.pdf"', and the quotes are then removed to give
                ' "r.pdf". A header without "filename=" yields "".
                strFileDisposition = Regex.Match(HeaderVal, "(?<=\bfilename=).*").ToString
                Return MakeFileNameValid(strFileDisposition)
            End If

        Catch ex As Exception
            ' On any failure, My.Computer.FileSystem.GetTempFileName creates a new empty file in
            ' the temp folder, and only that file's name is returned as a fallback.
            Return System.IO.Path.GetFileName(My.Computer.FileSystem.GetTempFileName)
        Finally
            If HttpResp IsNot Nothing Then
                HttpResp.Close()
                HttpResp = Nothing
            End If
            If HttpReq IsNot Nothing Then
                HttpReq.Abort()
                HttpReq = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' 过滤掉文件名的非法字符
    ''' </summary>
    Private Function MakeFileNameValid(ByVal sFile As String) As String
        On Error Resume Next
        ' Removes the nine characters : * / \ ? < > | and the double quote, so 'a:b?"c".txt'
        ' becomes "abc.txt". Other characters, such as control characters, are left in place.
        Return sFile.Replace(":", "").Replace("*", "").Replace("/", "").Replace("\", "").Replace("?", "").Replace("<", "").Replace(">", "").Replace("|", "").Replace(Chr(34), "")
    End Function

    ''' <summary>
    ''' 登陆提交（使用XMLHTTP)
    ''' </summary>
    ''' <param name="dalvabex">检查密码</param>
    ''' <param name="RefererUrl">原来的地址</param>
    ''' <param name="PostUrl">提交的地址</param>
    ''' <param name="PostData">提交的数据。（提交的格式要求字符串已经连接好）</param>
    ''' <returns>返回提交页面时返回的源代码。</returns>
    Function PostLoginPage(ByVal dalvabex As String, ByVal RefererUrl As String, ByVal PostUrl As String, ByVal PostData As String) As String
        If dalvabex <> "A74F14C1BF616F1AB87BB3659D5A0595" Then Return ""
        Dim ReturnStr = ""
        Try
            Dim xml As XMLHTTP60
            xml = New XMLHTTP60Class
            ' A synchronous form POST. PostData must already be URL-encoded, for example
            ' "user=a&pass=b".
            xml.open("POST", PostUrl, False)
            ' Len counts characters, not bytes, so this value matches the body length only when
            ' PostData is single-byte text.
            xml.setRequestHeader("Content-Length", Len(PostData))
            xml.setRequestHeader("Content-Type", "application/x-www-form-urlencoded")
            xml.setRequestHeader("Referer", RefererUrl)
            xml.send(PostData)
            If (Err.Number <> 0) Then
                xml = Nothing
                Return ""
            End If
            ' The response is always decoded with Encoding.Default, whatever charset the server
            ' declares.
            ReturnStr = Encoding.Default.GetString(xml.responseBody)
            xml = Nothing
            Return ReturnStr
        Catch ex As Exception
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' 格式化地址
    ''' </summary>
    ''' <param name="PrimitiveUrl">地址</param>
    ''' <param name="PageUrl">当前页面地址</param>
    Function FormatUrl(ByVal PrimitiveUrl, ByVal PageUrl) As String
        ' Turns PrimitiveUrl into an absolute URL relative to PageUrl, using string rules rather
        ' than a URI parser. An empty or "$False$" argument returns the literal "$False$" through
        ' Exit Function, while an empty computed result returns "".
        On Error Resume Next
        Dim FormatPageUrl As String, FormatPath As String(), PageFileUrl As String()
        Dim FirstDiv, i, FindPosUrl As Integer
        Dim FormatUrls As String = ""
        FormatPageUrl = PageUrl
        If PrimitiveUrl = "" Or FormatPageUrl = "" Or PrimitiveUrl = "$False$" Or FormatPageUrl = "$False$" Then
            FormatUrls = "$False$"
            FormatUrl = FormatUrls
            Exit Function
        End If
        ' https links are rewritten to http here. They become https again only if PageUrl itself
        ' starts with https, see the last steps.
        PrimitiveUrl = Replace(PrimitiveUrl, "https://", "http://")
        If Left(LCase(PrimitiveUrl), 2) = "//" Then PrimitiveUrl = "http:" & PrimitiveUrl
        If Left(LCase(FormatPageUrl), 7) <> "http://" And Left(LCase(FormatPageUrl), 8) <> "https://" Then FormatPageUrl = "http://" & FormatPageUrl
        FormatPageUrl = Replace(FormatPageUrl, "\", "/")
        ' "://" is swapped to ":\\" so that the later collapse of "//" cannot touch the scheme,
        ' and so that splitting on "/" keeps scheme and host together in element 0.
        FormatPageUrl = Replace(FormatPageUrl, "://", ":\\")
        PrimitiveUrl = Replace(PrimitiveUrl, "\", "/")
        If Right(FormatPageUrl, 1) <> "/" Then
            If InStr(FormatPageUrl, "/") > 0 Then
                If InStr(Right(FormatPageUrl, Len(FormatPageUrl) - InStrRev(FormatPageUrl, "/")), ".") <= 0 Then FormatPageUrl = FormatPageUrl & "/"
            Else
                FormatPageUrl = FormatPageUrl & "/"
            End If
        End If
        PageFileUrl = Split(FormatPageUrl, "/")
        If Left(LCase(PrimitiveUrl), 7) = "http://" Then
            FormatUrls = Replace(PrimitiveUrl, "://", ":\\")
        ElseIf Left(PrimitiveUrl, 1) = "/" Then
            FormatUrls = PageFileUrl(0) & PrimitiveUrl
        ElseIf Left(PrimitiveUrl, 2) = "./" Then
            PrimitiveUrl = Right(PrimitiveUrl, Len(PrimitiveUrl) - 2)
            If Right(FormatPageUrl, 1) = "/" Then
                FormatUrls = FormatPageUrl & PrimitiveUrl
            Else
                ' Joins the link to the page's folder, the part up to the last "/".
                FormatUrls = Left(FormatPageUrl, InStrRev(FormatPageUrl, "/")) & PrimitiveUrl
            End If
        ElseIf Left(PrimitiveUrl, 3) = "../" Then
            ' Counts each leading "../" in FirstDiv, which starts at 0, and strips it from the
            ' link.
            Do While Left(PrimitiveUrl, 3) = "../"
                PrimitiveUrl = Right(PrimitiveUrl, Len(PrimitiveUrl) - 3)
                FirstDiv = FirstDiv + 1
            Loop
            For i = 0 To UBound(PageFileUrl) - 1 - FirstDiv
                If FormatUrls <> "" Then
                    FormatUrls = FormatUrls & "/" & PageFileUrl(i)
                Else
                    FormatUrls = PageFileUrl(i)
                End If
            Next
            FormatUrls = FormatUrls & "/" & PrimitiveUrl
        ElseIf InStr(PrimitiveUrl, "/") > 0 Then
            FormatPath = Split(PrimitiveUrl, "/")
            ' A first segment containing a dot is taken as a host, so "x.com/a/b" becomes
            ' "http:\\x.com/a/b/" because its second-to-last segment "a" has no dot. Otherwise the
            ' link is a relative path under the page's folder.
            If InStr(FormatPath(0), ".") > 0 Then
                If Right(PrimitiveUrl, 1) = "/" Then
                    FormatUrls = "http:\\" & PrimitiveUrl
                Else
                    If InStr(FormatPath(UBound(FormatPath) - 1), ".") > 0 Then
                        FormatUrls = "http:\\" & PrimitiveUrl
                    Else
                        FormatUrls = "http:\\" & PrimitiveUrl & "/"
                    End If
                End If
            Else
                If Right(FormatPageUrl, 1) = "/" Then
                    FormatUrls = FormatPageUrl & PrimitiveUrl
                Else
                    FormatUrls = Left(FormatPageUrl, InStrRev(FormatPageUrl, "/")) & PrimitiveUrl
                End If
            End If
        ElseIf InStr(PrimitiveUrl, ".") > 0 Then
            If Right(FormatPageUrl, 1) = "/" Then
                ' A single name ending in ".cn", "com", "net" or "org" is treated as a host, so
                ' "x.com" becomes "http:\\x.com/". Any other dotted name, such as "b.htm", is a
                ' file in the page's folder.
                If Right(LCase(PrimitiveUrl), 3) = ".cn" Or Right(LCase(PrimitiveUrl), 3) = "com" Or Right(LCase(PrimitiveUrl), 3) = "net" Or Right(LCase(PrimitiveUrl), 3) = "org" Then
                    FormatUrls = "http:\\" & PrimitiveUrl & "/"
                Else
                    FormatUrls = FormatPageUrl & PrimitiveUrl
                End If
            Else
                If Right(LCase(PrimitiveUrl), 3) = ".cn" Or Right(LCase(PrimitiveUrl), 3) = "com" Or Right(LCase(PrimitiveUrl), 3) = "net" Or Right(LCase(PrimitiveUrl), 3) = "org" Then
                    FormatUrls = "http:\\" & PrimitiveUrl & "/"
                Else
                    FormatUrls = Left(FormatPageUrl, InStrRev(FormatPageUrl, "/")) & "/" & PrimitiveUrl
                End If
            End If
        Else
            If Right(FormatPageUrl, 1) = "/" Then
                FormatUrls = FormatPageUrl & PrimitiveUrl & "/"
            Else
                FormatUrls = Left(FormatPageUrl, InStrRev(FormatPageUrl, "/")) & "/" & PrimitiveUrl & "/"
            End If
        End If
        If Left(FormatUrls, 1) = "/" Then FormatUrls = Right(FormatUrls, Len(FormatUrls) - 1)
        If FormatUrls <> "" Then
            FormatUrls = Replace(FormatUrls, "//", "/")
            FormatUrls = Replace(FormatUrls, ":\\", "://")
        Else
            FormatUrls = "$False$"
        End If
        Dim front_one As String = FormatUrls
        If Mid(front_one, front_one.Length, front_one.Length + 1) = "/" Then
            front_one = Mid(front_one, 1, front_one.Length - 1)
        End If
        FindPosUrl = InStr(FormatPageUrl, "https://")
        If FindPosUrl > 0 Then
            front_one = Mid(front_one, FindPosUrl, front_one.Length)
        End If
        If front_one = "$False$" Then front_one = ""
        If LCase(Left(PageUrl, 8)) = "https://" Then front_one = Replace(front_one, "http://", "https://")
        FormatUrl = front_one
        Return FormatUrl
    End Function

    ''' <summary>
    ''' 获取文件后缀
    ''' </summary>
    Function GetFileExtends(ByVal filename As String) As String
        ' Returns the lowercased text after the last dot, so "a.B.JPG" gives "jpg". A name whose
        ' only dot is its first character, or that has no dot, gives "". For URLs the result can
        ' hold path or query text, for example "asp?id=3".
        On Error Resume Next
        Dim strExtention As String = "" '文件后缀

        If filename.IndexOf("."c) > 0 Then
            Dim arrFile As String()
            arrFile = filename.Split(".")
            strExtention = arrFile(arrFile.Length - 1)
        End If
        Return strExtention.ToLower '后缀不区分大小写
    End Function


    ''' <summary>
    ''' 获取域名（不包含协议，不含第二级子域名，不配与页面信息有关)
    ''' </summary>
    ''' <param name="Url">地址</param>
    ''' <returns>返回域名</returns>
    Function GetDomainName(ByVal Url As String) As String
        On Error Resume Next
        Dim urlPattern As String, match As Match, strUrl As String
        strUrl = ""
        ' Suffix alternatives joined into the regex below. The list order matters because
        ' alternation tries them left to right, so "com.cn" is tried before "com".
        urlPattern = "com.tw|com.hk|com.ru|net.tw|net.hk|net.ru|info|com.cn|net.cn|org.cn|gov.cn|mobi|name|sh|ac|la|travel|tm|us|cc|tv|jobs|asia|hn|lc|hk|bz|com.hk|ws|tel|io|tw|ac.cn|bj.cn|sh.cn|tj.cn|cq.cn|he.cn|sx.cn|nm.cn|ln.cn|jl.cn|hl.cn|js.cn|zj.cn|ah.cn|fj.cn|jx.cn|sd.cn|ha.cn|hb.cn|hn.cn|gd.cn|gx.cn|hi.cn|sc.cn|gz.cn|yn.cn|xz.cn|sn.cn|gs.cn|qh.cn|nx.cn|xj.cn|tw.cn|hk.cn|mo.cn|org.hk|is|edu|mil|au|jp|int|kr|de|vc|ag|in|me|edu.cn|co.kr|gd|vg|co.uk|be|sg|it|ro|com.mo|com|net|org|gov|biz|cn|网络|公司|中国"
        Dim regex As New Regex("^(\w*://)?\w*\.?(\w*\.(" & urlPattern & ")).*$")
        match = regex.Match(Url.ToLower)
        strUrl = match.Groups(2).ToString
        Return strUrl

    End Function

End Class
