''' <summary>
''' This machine's network identity for the trial/licence check (SchoolJwSoft.InitUserRegInfoGet and
''' Index.InitUserRegInfo): its IP address and its network card's MAC address, and the one-way digests
''' from which the site's feature code (JM1) and registration key (JM3 of JM2) are made.
''' </summary>
Public Class GetIPNet

    '本机的IP地址: 第一个非回环的IPv4地址
    Public Function CareFGetIP() As String
        For Each Card As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            If Card.NetworkInterfaceType = System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then Continue For
            For Each Addr As System.Net.NetworkInformation.UnicastIPAddressInformation In Card.GetIPProperties().UnicastAddresses
                If Addr.Address.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then Return Addr.Address.ToString()
            Next
        Next
        Return "127.0.0.1"
    End Function

    '本机网卡的MAC地址: 第一块有物理地址的网卡
    Public Function CareFGetMac() As String
        For Each Card As System.Net.NetworkInformation.NetworkInterface In System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            Dim Mac() As Byte = Card.GetPhysicalAddress().GetAddressBytes()
            If Mac.Length > 0 AndAlso Card.NetworkInterfaceType <> System.Net.NetworkInformation.NetworkInterfaceType.Loopback Then
                Return BitConverter.ToString(Mac).Replace("-", ":")
            End If
        Next
        Return "00:00:00:00:00:00"
    End Function

    '去掉分隔符和空白, 只留下字母和数字
    Public Function strCheck(ByVal Str As String) As String
        Dim Ret As New System.Text.StringBuilder
        For Each C As Char In Str
            If Char.IsLetterOrDigit(C) Then Ret.Append(C)
        Next
        Return Ret.ToString()
    End Function

    '网站特征码
    Public Function JM1(ByVal Str As String) As String
        Return HexDigest(System.Security.Cryptography.MD5.Create(), Str)
    End Function

    Public Function JM2(ByVal Str As String) As String
        Return HexDigest(System.Security.Cryptography.SHA1.Create(), Str)
    End Function

    '注册码
    Public Function JM3(ByVal Str As String) As String
        Return HexDigest(System.Security.Cryptography.SHA256.Create(), Str).Substring(0, 32)
    End Function

    Private Function HexDigest(ByVal Algorithm As System.Security.Cryptography.HashAlgorithm, ByVal Str As String) As String
        Return BitConverter.ToString(Algorithm.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Str))).Replace("-", "")
    End Function
End Class
