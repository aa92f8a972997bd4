Imports System.IO
Imports PrisaZa

Public Class TxtTests
    Private ReadOnly Txt As New TxtClass

    <Fact>
    Public Sub TextWriteCreatesAppendsAndReplaces()
        ' A fresh temp file name, so the first write creates the file.
        Dim FilePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Assert.True(Txt.TextWrite("第一行", FilePath))
        ' Mode 1 appends a line. Modes 2 and 0 both replace the whole file, and each write ends
        ' its text with Environment.NewLine.
        Assert.True(Txt.TextWrite("second", FilePath, 1))
        Assert.Equal("第一行" & Environment.NewLine & "second" & Environment.NewLine, Txt.TextRead(FilePath))
        Assert.True(Txt.TextWrite("new", FilePath, 2))
        Assert.Equal("new" & Environment.NewLine, Txt.TextRead(FilePath))
        Assert.True(Txt.TextWrite("x", FilePath, 0))
        Assert.Equal("x" & Environment.NewLine, Txt.TextRead(FilePath))
    End Sub

    <Fact>
    Public Sub EmptyOrMissingPathsGiveNothing()
        ' An empty path, or a folder that does not exist, gives False; the folder is not created.
        Assert.False(Txt.TextWrite("x", ""))
        Assert.False(Txt.TextWrite("x", Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "a.txt")))
        ' Reading an empty or missing path gives "" rather than throwing.
        Assert.Equal("", Txt.TextRead(""))
        Assert.Equal("", Txt.TextRead(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())))
    End Sub
End Class
