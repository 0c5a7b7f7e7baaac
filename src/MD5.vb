Namespace D
    ''' <summary>The password digest that Admin_Power stores and the login checks.</summary>
    Public Class MD5
        '小写的十六进制MD5; 16位取第9位起的16个字符, 否则32位
        Public Shared Function Encrypt(ByVal Str As String, ByVal Code As Integer) As String
            Dim Hash() As Byte = System.Security.Cryptography.MD5.Create().ComputeHash(System.Text.Encoding.UTF8.GetBytes(Str))
            Dim Ret As String = BitConverter.ToString(Hash).Replace("-", "").ToLower()
            If Code = 16 Then Return Ret.Substring(8, 16)
            Return Ret
        End Function
    End Class
End Namespace
