Imports System.Text
Imports System.Text.RegularExpressions
''' <summary>
''' The program's helpers: the string helpers of PrisaZa.GetStringClass, the page and text helpers
''' of PrisaZa.GetClass and PrisaZa.TxtClass (with S_DalvaBexPassWord where the library asks for
''' it), and the few that no library class has.
''' </summary>
Public Class SumGetCls
    Inherits PrisaZa.GetStringClass

    ''' <summary>
    ''' Each SumGetCls holds its own library helpers. Every method below passes its arguments
    ''' straight through to one of them.
    ''' </summary>
    Private ReadOnly GetCls As New PrisaZa.GetClass
    Private ReadOnly TxtCls As New PrisaZa.TxtClass

    Function GetHtmlCode(ByVal Url As String, Optional ByVal EncodingStr As String = "Default", Optional ByVal cookietest As String = "", Optional ByVal RefererUrl As String = "") As String
        ' The page, code and email helpers take S_DalvaBexPassWord as their first argument. The
        ' link, domain and text helpers are called without it.
        Return GetCls.GetHtmlCode(S_DalvaBexPassWord, Url, EncodingStr, cookietest, RefererUrl)
    End Function

    Function GetPageCode(ByVal URL As String, ByVal EncodingStr As String, ByVal Timeouts As Integer, ByVal UseProxy As Boolean, ByVal ProxyAddress As String, ByVal ProxyPort As Integer, ByVal UserName As String, ByVal PassWord As String, ByVal Domain As String, ByVal Cookie As String) As String
        Return GetCls.GetPageCode(S_DalvaBexPassWord, URL, EncodingStr, Timeouts, UseProxy, ProxyAddress, ProxyPort, UserName, PassWord, Domain, Cookie)
    End Function

    Function GetEmail(ByVal HtmlCode As String) As String
        Return GetCls.GetEmail(S_DalvaBexPassWord, HtmlCode)
    End Function

    Function GetHrefA(ByVal HtmlCode As String, ByVal PageUrl As String, Optional ByVal FlagStr As String = Nothing) As Hashtable
        Return GetCls.GetHrefA(HtmlCode, PageUrl, FlagStr)
    End Function

    Function FormatUrl(ByVal PrimitiveUrl As String, ByVal PageUrl As String) As String
        Return GetCls.FormatUrl(PrimitiveUrl, PageUrl)
    End Function

    Function GetDomainName(ByVal Url As String) As String
        Return GetCls.GetDomainName(Url)
    End Function

    Function TextRead(ByVal filepath As String) As String
        Return TxtCls.TextRead(filepath)
    End Function

    Function TextWrite(ByVal msg As String, ByVal filepath As String, Optional ByVal opi As Integer = 0) As Boolean
        Return TxtCls.TextWrite(msg, filepath, opi)
    End Function

    ''' <summary>
    ''' 是否为数字（只含0-9）
    ''' </summary>
    Function IsNumber(ByVal Str As String) As Boolean
        ' Nothing becomes "", and "+" needs at least one digit, so Nothing and "" both give False.
        ' A sign, a decimal point, a space or full-width digits also give False: "-1", "1.5" and "
        ' 12" are all rejected.
        Return Regex.IsMatch(If(Str, ""), "^[0-9]+$")
    End Function

    ''' <summary>
    ''' 正则取值，返回第一个匹配，没有则返回""
    ''' </summary>
    Function GetRegValue(ByVal Str As String, ByVal Pattern As String) As String
        ' A failed Match has an empty Value, so both no match and a Nothing Str give "".
        Return Regex.Match(If(Str, ""), Pattern).Value
    End Function

    ''' <summary>
    ''' 网址中的中文按指定编码(GB2312/UTF8)转成%XX，其余不变；编码为空时用系统默认编码
    ''' </summary>
    Function ChangeURL_gb2312_utf8(ByVal URL As String, ByVal Charset As String) As String
        ' A Charset of Nothing also compares equal to "" in VB, so it too falls back to the system
        ' default encoding.
        Dim UrlEncoding As Encoding = Encoding.Default
        ' "UTF8" in any case is lowered to "utf8" and then rewritten as "utf-8", a name
        ' GetEncoding knows. A name GetEncoding does not know throws ArgumentException.
        If Charset <> "" Then UrlEncoding = Encoding.GetEncoding(Replace(LCase(Charset), "utf8", "utf-8"))
        ' Each run of non-ASCII characters is encoded as a whole. ASCII characters, including
        ' spaces and existing % escapes, are left as they are. Example: a Chinese character is two
        ' bytes in GB2312, so it becomes two %XX groups.
        Return Regex.Replace(URL, "[^\x00-\x7F]+", Function(M As Match)
                                                       Dim Code As New StringBuilder
                                                       For Each B As Byte In UrlEncoding.GetBytes(M.Value)
                                                           ' X2 gives two upper-case hex digits per byte, with
                                                           ' a leading zero where needed.
                                                           Code.Append("%" & B.ToString("X2"))
                                                       Next
                                                       Return Code.ToString()
                                                   End Function)
    End Function
End Class
