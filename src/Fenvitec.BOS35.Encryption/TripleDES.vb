Imports System.IO
Imports System.Text
Imports System.Security.Cryptography
Public Class TripleDES

    ''' <summary>
    ''' Keyed once in New; Encrypt and Decrypt each create a new transform from it, so one instance
    ''' works both ways.
    ''' </summary>
    Private TripleDes As TripleDESCryptoServiceProvider

    ''' <summary>
    ''' SHA-1 of the UTF-16 key bytes is 20 bytes; ReDim zero-fills to 24 for the default 192-bit
    ''' key and cuts to 8 for the IV.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()
        Dim sha1 As New SHA1CryptoServiceProvider

        Dim KeyBytes() As Byte = Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(KeyBytes)

        ReDim Preserve hash(length - 1)
        Return hash
    End Function

    Sub New(ByVal Key As String)

        Me.TripleDes = New TripleDESCryptoServiceProvider()
        Me.TripleDes.Key = TruncateHash(Key, Me.TripleDes.KeySize \ 8)
        ' The IV takes no argument, so instances given equal keys read each other's output.
        Me.TripleDes.IV = TruncateHash("", Me.TripleDes.BlockSize \ 8)

    End Sub

    Public Function Encrypt(ByVal PlainText As String) As String

        Try
            Dim plaintextBytes() As Byte = Encoding.Unicode.GetBytes(PlainText)

            Dim ms As New MemoryStream()
            Dim encStream As New CryptoStream(ms, Me.TripleDes.CreateEncryptor(), CryptoStreamMode.Write)
            encStream.Write(plaintextBytes, 0, plaintextBytes.Length)
            ' Emits the padded last block: UTF-16 "AB" is 4 bytes, padded to 8, so 12 Base64
            ' characters.
            encStream.FlushFinalBlock()

            Return Convert.ToBase64String(ms.ToArray)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function Decrypt(ByVal EncryptedText As String) As String

        Try
            Dim encryptedBytes() As Byte = Convert.FromBase64String(EncryptedText)

            Dim ms As New MemoryStream()
            Dim decStream As New CryptoStream(ms, Me.TripleDes.CreateDecryptor(), CryptoStreamMode.Write)

            decStream.Write(encryptedBytes, 0, encryptedBytes.Length)
            ' Strips padding; bad Base64, a wrong key or damaged data throws, and the Catch
            ' returns an empty string.
            decStream.FlushFinalBlock()

            Return Encoding.Unicode.GetString(ms.ToArray)
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
