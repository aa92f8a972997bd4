' Writes a message as one line to a text file, and reads a whole file back, both with the system
' default encoding. Errors are suppressed: the writer reports success as a Boolean, and the reader
' returns an empty string on failure.
Imports System.IO
Imports System.Text
Public Class TxtClass
    '创建/写入/追加/ text txt文本方法，
    '  例如第一个参数信息，第二个参数文件全路径，第三种放入方式(0创建并写入,1追加,2创建)，返回true,false
    Function TextWrite(ByVal msg As String, ByVal filepath As String, Optional ByVal opi As Integer = 0) As Boolean
        On Error Resume Next

        If filepath = "" Then
            TextWrite = False
            Exit Function
        End If

        Dim Line As FileMode
        ' Only opi = 1 appends; 0, 2 and any other value truncate the file. For example, opi = 5
        ' overwrites.
        Select Case opi
            Case 1
                Line = FileMode.Append
            Case 2
                Line = FileMode.Create
            Case Else
                Line = FileMode.Create
        End Select

        If IO.File.Exists(filepath) = False Then
            IO.File.CreateText(filepath).Close()
        End If

        Dim fs As System.IO.FileStream = New System.IO.FileStream(filepath, Line)
        Dim sw As StreamWriter = New StreamWriter(fs, Encoding.Default)
        ' WriteLine adds a line break after msg, so each append call adds exactly one line.
        sw.WriteLine(msg)
        sw.Close()
        fs.Close()
        ' Any error raised earlier in the method, such as a locked file, leaves Err.Number nonzero
        ' and yields False.
        TextWrite = (Err.Number = 0)
    End Function

    '读取text txt文本方法，例如传入文件全路径，返回读取的字符
    Function TextRead(ByVal filepath As String) As String
        On Error Resume Next

        If filepath = "" Then
            TextRead = ""
            Exit Function
        End If

        ' A missing file and an empty file both return an empty string.
        If System.IO.File.Exists(filepath) = True Then
            Dim fs As FileStream = New FileStream(filepath, FileMode.Open)
            Dim sr As StreamReader = New StreamReader(fs, Encoding.Default)
            Dim line As String = sr.ReadToEnd()
            sr.Close()
            fs.Close()
            TextRead = line
        Else
            TextRead = ""
        End If
    End Function
End Class
