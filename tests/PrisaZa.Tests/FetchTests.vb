Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports PrisaZa

''' <summary>
''' The fetching jobs of GetClass against pages that the test serves on 127.0.0.1.
''' </summary>
Public Class FetchTests
    Implements IDisposable

    ''' <summary>
    ''' Every GetClass method takes this value as its first argument; any other value makes it
    ''' return empty, as WrongPassWordGivesNothing shows.
    ''' </summary>
    Public Const PassWord As String = "A7E28D2F1C26E3B8F7200EC714CDF03C"
    ''' <summary>
    ''' Each test instance starts its own site on a free loopback port, and xUnit's call to Dispose
    ''' stops it after each test.
    ''' </summary>
    Private ReadOnly Site As New TestSite(AddressOf Answer)
    Private ReadOnly Cls As New GetClass

    ''' <summary>
    ''' Routing is by path only; the query matters only for the report file.
    ''' </summary>
    Private Shared Function Answer(ByVal Req As SiteRequest) As SiteResponse
        Select Case Req.Url.AbsolutePath
            Case "/gb"
                ' The body is GB2312 bytes, and the charset is named only in the meta tag, because
                ' Page puts no charset in the Content-Type header.
                Return SiteResponse.Page("<meta http-equiv=""Content-Type"" content=""text/html; charset=gb2312""><p>中文页面</p>", "text/html", "GB2312")
            Case "/quoted"
                Return SiteResponse.Page("<meta charset='utf-8'><p>中文页面</p>")
            Case "/plain"
                ' No charset is declared anywhere, and the body is encoded in whatever
                ' Encoding.Default is on the machine running the tests.
                Return SiteResponse.Page("<p>中文页面</p>", "text/html", Encoding.Default.WebName)
            Case "/utf8"
                Return SiteResponse.Page("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><p>中文页面</p>")
            Case "/gzip"
                ' Page("") is used for its Content-Type header; its empty body is replaced by the
                ' compressed bytes.
                Dim r As SiteResponse = SiteResponse.Page("")
                Using Buffer As New MemoryStream
                    ' The GZipStream must be closed before Buffer.ToArray, or the compressed
                    ' stream would be missing its final bytes.
                    Using Zip As New GZipStream(Buffer, CompressionMode.Compress)
                        Dim Data As Byte() = Encoding.UTF8.GetBytes("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""><p>压缩页面</p>")
                        Zip.Write(Data, 0, Data.Length)
                    End Using
                    r.Body = Buffer.ToArray()
                End Using
                r.Headers.Add("Content-Encoding: gzip")
                Return r
            Case "/echo"
                ' Echoes back the cookie, the referer and the request body, so tests can see
                ' exactly what a method sent.
                Return SiteResponse.Page("cookie=" & Req.Header("Cookie") & ";referer=" & Req.Header("Referer") & ";body=" & Encoding.UTF8.GetString(Req.Body))
            Case "/logo.gif"
                ' The gif content type lets the tests check that non-text answers are not read.
                Return SiteResponse.Page("GIF89a", "image/gif")
            Case "/files/report.txt"
                Dim r As SiteResponse = SiteResponse.Page("report body", "application/octet-stream")
                ' This filename contains a colon, which the download name must drop. The quoted
                ' form below keeps its space.
                If Req.Url.Query = "?named" Then r.Headers.Add("Content-Disposition: attachment; filename=year:2026.txt")
                If Req.Url.Query = "?quoted" Then r.Headers.Add("Content-Disposition: attachment; filename=""year 2026.txt""")
                Return r
        End Select
        ' Any other path gets a 404 with an empty body.
        Return New SiteResponse With {.Status = 404}
    End Function

    <Fact>
    Public Sub GetPageCodeCookiesFindsTheCharsetAndSendsTheCookie()
        Assert.Contains("中文页面", Cls.GetPageCodeCookies(PassWord, Site.Root & "gb"))
        Assert.Contains("压缩页面", Cls.GetPageCodeCookies(PassWord, Site.Root & "gzip"))
        Assert.Contains("压缩页面", Cls.GetPageCodeCookies(PassWord, Site.Root & "gzip", "utf8"))
        Assert.Contains("中文页面", Cls.GetPageCodeCookies(PassWord, Site.Root & "utf8", "utf8"))
        Assert.Contains("cookie=a=1", Cls.GetPageCodeCookies(PassWord, Site.Root & "echo", "", "a=1"))
        ' Only text is read.
        Assert.Equal("", Cls.GetPageCodeCookies(PassWord, Site.Root & "logo.gif"))
        Assert.Equal("", Cls.GetPageCodeCookies(PassWord, Site.Root & "missing"))
    End Sub

    <Fact>
    Public Sub GetPageCodeReadsInTheGivenEncoding()
        Assert.Contains("中文页面", Cls.GetPageCode(PassWord, Site.Root & "utf8", "utf8"))
        ' The positional arguments before the cookie only need to be valid here; the eleventh
        ' argument is the cookie that the echo page reflects.
        Assert.Contains("cookie=b=2", Cls.GetPageCode(PassWord, Site.Root & "echo", "utf8", 5000, False, "", 0, "", "", "", "b=2"))
        ' A failed request gives Nothing, which Visual Basic compares equal to "".
        Assert.True(Cls.GetPageCode(PassWord, Site.Root & "missing") = "")
    End Sub

    <Fact>
    Public Sub GetHTMLDecodesByThePageCharset()
        Assert.Contains("中文页面", Cls.GetHTML(PassWord, Site.Root & "gb"))
        Assert.Contains("压缩页面", Cls.GetHTML(PassWord, Site.Root & "gzip"))
        ' A charset in single quotes, and no charset at all, which reads in the system code page.
        Assert.Contains("中文页面", Cls.GetHTML(PassWord, Site.Root & "quoted"))
        Assert.Contains("中文页面", Cls.GetHTML(PassWord, Site.Root & "plain"))
        Assert.Equal("", Cls.GetHTML(PassWord, Site.Root & "logo.gif"))
    End Sub

    <Fact>
    Public Sub GetHtmlCodeReadsGB2312AndRefetchesUtf8Pages()
        Assert.Contains("中文页面", Cls.GetHtmlCode(PassWord, Site.Root & "gb"))
        Assert.Contains("中文页面", Cls.GetHtmlCode(PassWord, Site.Root & "utf8"))
        Assert.Contains("中文页面", Cls.GetHtmlCode(PassWord, Site.Root & "gb", "gb2312"))
        ' The fourth argument is the cookie and the fifth the referer. The body is empty because
        ' this is a GET.
        Assert.Equal("cookie=c=3;referer=http://from.example/;body=", Cls.GetHtmlCode(PassWord, Site.Root & "echo", "utf8", "c=3", "http://from.example/"))
        ' Port 1 on loopback refuses the connection, and the failure comes back as "".
        Assert.Equal("", Cls.GetHtmlCode(PassWord, "http://127.0.0.1:1/"))
    End Sub

    <Fact>
    Public Sub WrongPassWordGivesNothing()
        Dim Url As String = Site.Root & "utf8"
        ' Each method refuses the wrong value before making any request: strings come back "", the
        ' link table empty and the size 0.
        Assert.Equal("", Cls.GetPageCodeCookies("dalvabex", Url))
        Assert.Equal("", Cls.GetPageCode("dalvabex", Url))
        Assert.Equal("", Cls.GetHTML("dalvabex", Url))
        Assert.Equal("", Cls.GetHtmlCode("dalvabex", Url))
        Assert.Equal("", Cls.PostLoginPage("dalvabex", Url, Site.Root & "echo", "a=1"))
        Assert.Equal("", Cls.GetEmail("dalvabex", "sales@firm.com"))
        Assert.Equal("", Cls.GetImages("dalvabex", "<img src=""a.gif"">", Url))
        Assert.Equal(0, Cls.GetHref("dalvabex", "<a href=""b.html"">b</a>", Url).Count)
        Assert.Equal(0L, Cls.DownFile_GetFileSize("dalvabex", Site.Root & "files/report.txt"))
        Assert.Equal("", Cls.DownFile_GetFileName("dalvabex", Site.Root & "files/report.txt"))
        Assert.Equal("", Cls.DownFile_GetSaveFile("dalvabex", Site.Root & "files/report.txt", Path.GetTempPath(), ""))
    End Sub

    <Fact>
    Public Sub DownloadsAFileWithItsSizeAndName()
        Dim Url As String = Site.Root & "files/report.txt"
        ' 11 is the length of "report body".
        Assert.Equal(11L, Cls.DownFile_GetFileSize(PassWord, Url))
        Assert.Equal("report.txt", Cls.DownFile_GetFileName(PassWord, Url))
        ' A Content-Disposition name takes precedence over the name in the URL: "year:2026.txt"
        ' loses its colon and becomes year2026.txt.
        Assert.Equal("year2026.txt", Cls.DownFile_GetFileName(PassWord, Url & "?named"))
        Assert.Equal("year 2026.txt", Cls.DownFile_GetFileName(PassWord, Url & "?quoted"))
        Dim Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Dir)
        ' An empty fourth argument leaves the file name to be taken from the download, here
        ' report.txt.
        Dim Name As String = Cls.DownFile_GetSaveFile(PassWord, Url, Dir, "")
        Assert.Equal("report.txt", Name)
        Assert.Equal("report body", File.ReadAllText(Dir & Name))
    End Sub

    <Fact>
    Public Sub PostsFormsAndReadsTheAnswer()
        Dim Url As String = Site.Root & "echo"
        ' The arguments are referer, URL and form data. No cookie is given, so the echo shows an
        ' empty cookie.
        Assert.Equal("cookie=;referer=http://from.example/;body=user=a&pw=b", Cls.PostLoginPage(PassWord, "http://from.example/", Url, "user=a&pw=b"))
        Dim Post As New SumPostHttp
        Assert.Equal("cookie=k=v;referer=http://from.example/;body=q=1", Post.PostHttpPage("http://from.example/", Url, "q=1", "k=v", "utf8"))
        ' The multipart body is built by hand around the boundary XyZ, which is also passed to
        ' PostHttpPagePic so it can name it in the request.
        Dim Parts As String = "--XyZ" & vbCrLf & "Content-Disposition: form-data; name=""f""" & vbCrLf & vbCrLf & "v" & vbCrLf & "--XyZ--"
        Assert.Equal("cookie=;referer=http://from.example/;body=" & Parts, Post.PostHttpPagePic("http://from.example/", Url, Encoding.UTF8.GetBytes(Parts), "", "XyZ"))
        ' Port 1 is unreachable, so both post methods return "" instead of throwing.
        Assert.Equal("", Post.PostHttpPage("", "http://127.0.0.1:1/", "q=1", "", "utf8"))
        Assert.Equal("", Post.PostHttpPagePic("", "http://127.0.0.1:1/", New Byte() {1}, "", "XyZ"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener ends the site's accept loop.
        Site.Dispose()
    End Sub
End Class
