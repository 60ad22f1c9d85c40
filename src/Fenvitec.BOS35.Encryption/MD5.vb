Imports System.Text
Imports System.Security.Cryptography
Public Class MD5
    Public Shared Shadows Function Encrypt(ByVal PlainText As String) As String
        Dim o_MD5CSP As New MD5CryptoServiceProvider

        ' Hashes Encoding.Default bytes, unlike the UTF-16 of the ciphers; BitConverter gives
        ' "AB-CD-..." and dropping dashes leaves 32 hex digits.
        Return BitConverter.ToString(o_MD5CSP.ComputeHash(Encoding.Default.GetBytes(PlainText))).Replace("-", "")
    End Function
End Class
