Imports PrisaZa

''' <summary>
''' Pulling links, e-mails, images and flash out of a page, the URL helpers and GetStringClass.
''' </summary>
Public Class ParseTests
    ''' <summary>
    ''' Reuses the constant that the fetching tests use to unlock GetClass.
    ''' </summary>
    Private Const PassWord As String = FetchTests.PassWord
    ''' <summary>
    ''' The page sits in /news/, so relative links resolve against that folder.
    ''' </summary>
    Private Const PageUrl As String = "http://www.firm.com/news/index.html"
    Private ReadOnly Cls As New GetClass

    <Fact>
    Public Sub GetHrefAMakesLinksAbsoluteAndSkipsMailAndFiles()
        ' The input covers relative, quoted, mailto, image, anchor-only, external, upper-case and
        ' mixed-case links.
        Dim Html As String = "<a href=""/about.html"">关于</a><a href='list.asp?id=1&amp;p=2'>x</a><a href=""mailto:a@firm.com"">m</a>" &
            "<a href=""pic.jpg"">p</a><a href=""#"">top</a><a href=""http://other.com/"">o</a><A HREF=""/About.html"">again</A><a hRef=""/mixed.html"">m</a>"
        Dim Links As Hashtable = Cls.GetHrefA(Html, PageUrl)
        ' The mailto link, the .jpg and the # anchor are dropped, and &amp; is decoded.
        ' /About.html collapses into /about.html, and other.com loses its trailing slash. Four
        ' keys remain.
        Assert.Equal(New String() {"http://other.com", "http://www.firm.com/about.html", "http://www.firm.com/mixed.html", "http://www.firm.com/news/list.asp?id=1&p=2"}, Sorted(Links.Keys))
        ' The third argument keeps only links whose host is in firm.com, so other.com drops out.
        Assert.Equal(New String() {"http://www.firm.com/about.html", "http://www.firm.com/mixed.html", "http://www.firm.com/news/list.asp?id=1&p=2"}, Sorted(Cls.GetHrefA(Html, PageUrl, "firm.com").Keys))
        ' A base href replaces the page address.
        Assert.Equal(New String() {"http://cdn.firm.com/x/a.html"}, Sorted(Cls.GetHrefA("<base href=""http://cdn.firm.com/x/""><a href=""a.html"">a</a>", PageUrl).Keys))
        ' An empty page gives an empty table, not Nothing.
        Assert.Equal(0, Cls.GetHrefA("", PageUrl).Count)
    End Sub

    <Fact>
    Public Sub GetHrefKeepsTheRawHrefAsValue()
        ' The .pdf link is dropped. The key is the resolved address and the value the href as
        ' written.
        Dim Links As Hashtable = Cls.GetHref(PassWord, "<a href=""../contact.html"" title=""c"">联系我们</a><a href=""doc.pdf"">d</a>", PageUrl)
        Assert.Equal(1, Links.Count)
        Assert.Equal("../contact.html", Links("http://www.firm.com/contact.html"))
    End Sub

    <Fact>
    Public Sub GetEmailListsEachAddressOnce()
        Dim Html As String = "联系 Sales@Firm.com 或 info#firm.com.cn ，再次 sales@firm.com，图片 logo@2x.png"
        ' Addresses are lower-cased and the # form is read as @. The repeat is dropped, and the
        ' image name with @2x is not taken. Each address is followed by CR LF, in the order first
        ' seen.
        Assert.Equal("sales@firm.com" & vbCrLf & "info@firm.com.cn" & vbCrLf, Cls.GetEmail(PassWord, Html))
        ' No address gives "".
        Assert.Equal("", Cls.GetEmail(PassWord, "没有邮箱"))
    End Sub

    <Fact>
    Public Sub GetImagesAndGetFlashResolveTheirPaths()
        Dim Html As String = "<img src=""/img/a.gif""><img SRC=""b.JPG""><img src=""/img/a.gif""><embed src=""movie/m.swf""><param value=""http://cdn.com/n.swf"">"
        ' The repeated image is listed once, and the case of its path is kept. The embed and param
        ' sources are not counted as images.
        Assert.Equal("http://www.firm.com/img/a.gif" & vbCrLf & "http://www.firm.com/news/b.JPG" & vbCrLf, Cls.GetImages(PassWord, Html, PageUrl))
        ' Flash is taken from both the embed src and the param value, with relative paths resolved
        ' against the page.
        Assert.Equal("http://www.firm.com/news/movie/m.swf" & vbCrLf & "http://cdn.com/n.swf" & vbCrLf, Cls.GetFlash(PassWord, Html, PageUrl))
    End Sub

    <Theory>
    <InlineData("/img/a.gif", "http://www.firm.com/img/a.gif")>
    <InlineData("./a.html", "http://www.firm.com/news/a.html")>
    <InlineData("../a.html", "http://www.firm.com/a.html")>
    <InlineData("sub/a.html", "http://www.firm.com/news/sub/a.html")>
    <InlineData("a.html", "http://www.firm.com/news/a.html")>
    <InlineData("other.com", "http://other.com")>
    <InlineData("www.other.com/dir/", "http://www.other.com/dir")>
    <InlineData("//cdn.com/x.js", "http://cdn.com/x.js")>
    <InlineData("https://secure.com/a", "http://secure.com/a")>
    <InlineData("", "$False$")>
    Public Sub FormatUrlResolvesEachRelativeForm(ByVal Link As String, ByVal Expected As String)
        Assert.Equal(Expected, Cls.FormatUrl(Link, PageUrl))
    End Sub

    <Fact>
    Public Sub FormatUrlKeepsTheSecureSchemeOfThePage()
        Const SecurePage As String = "https://www.firm.com/news/index.html"
        ' On an https page the resolved links keep https.
        Assert.Equal("https://www.firm.com/img/a.gif", Cls.FormatUrl("/img/a.gif", SecurePage))
        Assert.Equal("https://www.firm.com/a.html", Cls.FormatUrl("../a.html", SecurePage))
        Assert.Equal("https://secure.com/a", Cls.FormatUrl("https://secure.com/a", SecurePage))
    End Sub

    <Fact>
    Public Sub UrlHelpersReadExtensionAndDomain()
        ' Only the part after the last dot is taken, lower-cased; a name with no dot gives "".
        Assert.Equal("jpg", Cls.GetFileExtends("photo.Big.JPG"))
        Assert.Equal("", Cls.GetFileExtends("readme"))
        Assert.Equal("firm.com.cn", Cls.GetDomainName("http://www.firm.com.cn/a/b.html"))
        Assert.Equal("firm.com", Cls.GetDomainName("shop.firm.com"))
    End Sub

    <Fact>
    Public Sub GetStringClassCutsAndCleansText()
        Dim Str As New GetStringClass
        ' Only the text between the first start marker and the next end marker is returned, so 123
        ' and not 9.
        Assert.Equal("123", Str.GetContent("共找到<em>123</em>条, 共找到<em>9</em>条", "<em>", "</em>", 0))
        ' A missing end marker gives "", and so does a missing start marker on the next line.
        Assert.Equal("", Str.GetContent("共找到 123", "共找到", "条", 0))
        Assert.Equal("", Str.GetContent("123条", "共找到", "条", 0))
        Assert.Equal("sales@firm.com", Str.DELChinese("sales@firm.com中文"))
        ' Tags are removed with their attributes, while the text and the space between them stay.
        Assert.Equal("粗体 text", Str.DELHtml("<b class=""x"">粗体</b> <i>text</i>"))
        ' Spaces, tabs, CR LF and &nbsp; are all removed.
        Assert.Equal("abc", Str.DELSpace(" a" & vbTab & "b&nbsp;" & vbCrLf & "c "))
    End Sub

    ''' <summary>
    ''' Hashtable key order is not defined, so keys are sorted by ordinal comparison before they are
    ''' compared to the expected arrays.
    ''' </summary>
    Private Shared Function Sorted(ByVal Keys As ICollection) As String()
        Dim List As New List(Of String)
        For Each Key As String In Keys
            List.Add(Key)
        Next
        List.Sort(StringComparer.Ordinal)
        Return List.ToArray()
    End Function
End Class
