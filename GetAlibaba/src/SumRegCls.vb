Imports System.Security.Cryptography
Imports System.Text
''' <summary>
''' 注册码计算：机器码与注册码都是单向散列，由机器码算不出注册码所用的键。
''' </summary>
Public Class SumRegCls

    ''' <summary>
    ''' 本机机器码：本机标识（计算机名、用户名、系统版本）与键的散列，取前 UserLen 位
    ''' </summary>
    Function GetUserCode(ByVal UserKey As String, ByVal UserInt As Short, ByVal UserLen As Short) As String
        ' The machine code changes whenever the computer name, the user name or the OS version
        ' string changes.
        Dim Machine As String = Environment.MachineName & "|" & Environment.UserName & "|" & Environment.OSVersion.VersionString
        ' SHA-256 hex is 64 characters, so a UserLen above 64 gives the whole hash.
        Return Left(HashStr(Machine & "|" & UserKey, UserInt), UserLen)
    End Function

    ''' <summary>
    ''' 机器码对应的注册码：机器码与键的散列，取前 KeyNum 位
    ''' </summary>
    Function GetRegCode(ByVal UserCode As String, ByVal UserKey As String, ByVal UserInt As Short, ByVal KeyNum As Short) As String
        ' The hash is taken over the UserCode exactly as passed, which is the truncated code from
        ' GetUserCode.
        Return Left(HashStr(UserCode & "|" & UserKey, UserInt), KeyNum)
    End Function

    ''' <summary>
    ''' SHA256 散列 Rounds 次，返回大写十六进制
    ''' </summary>
    Private Function HashStr(ByVal Str As String, ByVal Rounds As Short) As String
        Dim Data As Byte() = Encoding.UTF8.GetBytes(Str)
        Using Sha As SHA256 = SHA256.Create()
            ' A Rounds of zero or less still hashes once.
            For i As Integer = 1 To Math.Max(Rounds, CShort(1))
                Data = Sha.ComputeHash(Data)
            Next
        End Using
        ' BitConverter gives upper-case pairs joined by "-", such as "AB-CD". With the dashes
        ' removed, 32 bytes become 64 characters.
        Return BitConverter.ToString(Data).Replace("-", "")
    End Function
End Class
