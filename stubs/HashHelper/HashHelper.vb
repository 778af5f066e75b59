' Stand-in for HashHelper of the library maker's update-check code, which can't be had here: only
' the three members that GrooveCheck calls, each giving the digest as a lowercase hex string.
Public Class HashHelper
    Public Shared Function GetMD5Hash(data As Byte()) As String
        Return Convert.ToHexStringLower(MD5.HashData(data))
    End Function
    Public Shared Function GetSHA1Hash(data As Byte()) As String
        Return Convert.ToHexStringLower(SHA1.HashData(data))
    End Function
    Public Shared Function GetMD5Hash(text As String) As String
        Return GetMD5Hash(System.Text.Encoding.UTF8.GetBytes(text))
    End Function
End Class
