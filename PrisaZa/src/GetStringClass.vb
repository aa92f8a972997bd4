Imports System.Text.RegularExpressions
Public Class GetStringClass

    ''' <summary>
    ''' 截取字符串
    ''' </summary>
    ''' <param name="Str">源字符串</param>
    ''' <param name="StrL">左边标记</param>
    ''' <param name="StrR">右边标记</param>
    ''' <param name="Mode">截取方式（只有 0：不含左右标记）</param>
    ''' <returns>第一个左标记与其后第一个右标记之间的字符串，找不到任一标记时返回""</returns>
    Function GetContent(ByVal Str As String, ByVal StrL As String, ByVal StrR As String, ByVal Mode As Integer) As String
        ' Mode is never read. In VB a Nothing string equals "", so Nothing in any argument also
        ' returns "".
        If Str = "" Or StrL = "" Or StrR = "" Then Return ""
        Dim StartPos As Integer = Str.IndexOf(StrL)
        If StartPos < 0 Then Return ""
        StartPos = StartPos + StrL.Length
        ' The search for the right marker starts after the left marker, so one marker can serve as
        ' both. Example: "a[x]b" with "[" and "]" finds StartPos 2 and EndPos 3, which gives "x".
        Dim EndPos As Integer = Str.IndexOf(StrR, StartPos)
        If EndPos < 0 Then Return ""
        Return Str.Substring(StartPos, EndPos - StartPos)
    End Function

    ''' <summary>
    ''' 去掉中文字符
    ''' </summary>
    Function DELChinese(ByVal Str As String) As String
        ' Only the range 4E00–9FA5 is removed, so Chinese punctuation and full-width characters
        ' stay.
        Return Regex.Replace(Str, "[\u4e00-\u9fa5]", "")
    End Function

    ''' <summary>
    ''' 去掉HTML标记
    ''' </summary>
    Function DELHtml(ByVal Str As String) As String
        ' A "<" with no closing ">" after it is not matched, so it stays in the text.
        Return Regex.Replace(Str, "<[^>]*>", "")
    End Function

    ''' <summary>
    ''' 去掉空格、制表符、换行及&amp;nbsp;
    ''' </summary>
    Function DELSpace(ByVal Str As String) As String
        Return Regex.Replace(Str, "\s|&nbsp;", "", RegexOptions.IgnoreCase)
    End Function

End Class
