Imports GetAlibaba

''' <summary>
''' The rules of the program's own helpers that the task jobs rest on.
''' </summary>
Public Class SumGetClsTests
    ''' <summary>
    ''' xUnit creates a new test-class instance for each fact, so every test gets its own SumGetCls.
    ''' </summary>
    Private ReadOnly Cls As New SumGetCls

    <Fact>
    Public Sub IsNumberTakesDigitsOnly()
        Assert.True(Cls.IsNumber("45"))
        Assert.False(Cls.IsNumber(""))
        ' The comma is rejected, so this is a check for digits only, not a numeric parse. Nothing
        ' gives False instead of throwing.
        Assert.False(Cls.IsNumber("4,5"))
        Assert.False(Cls.IsNumber(Nothing))
    End Sub

    <Fact>
    Public Sub GetRegValueGivesTheFirstMatchOrNothing()
        ' Only the first match is returned. The [^"]* keeps the match inside the p2 link.
        Assert.Equal("<a href=""p2"">下一页</a>", Cls.GetRegValue("<a href=""p1"">1</a><a href=""p2"">下一页</a>", "<a href=""[^""]*"">下一页</a>"))
        ' No match gives "" rather than Nothing.
        Assert.Equal("", Cls.GetRegValue("没有下一页", "<a href=.*>"))
    End Sub

    <Fact>
    Public Sub ChangeUrlEncodesOnlyTheChineseInTheCharset()
        ' Only the Chinese characters are encoded: two characters become four bytes in gb2312 here
        ' and six in utf8, while the ASCII parts and the &p=1 stay as written.
        Assert.Equal("http://s.example/q?k=%C2%DD%CB%BF&p=1", Cls.ChangeURL_gb2312_utf8("http://s.example/q?k=螺丝&p=1", "gb2312"))
        Assert.Equal("http://s.example/q?k=%E8%9E%BA%E4%B8%9D", Cls.ChangeURL_gb2312_utf8("http://s.example/q?k=螺丝", "utf8"))
    End Sub
End Class
