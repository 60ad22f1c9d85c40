'加密示例：用命令行给出的密钥对文本做 AES、DES、TripleDES 加密解密，并算出 MD5。
'用法：EncryptionExample.exe <文本> <密钥>
Imports Fenvitec.BOS35.Encryption

Module Program
    Sub Main(args As String())
        Try
            Dim aaText As String = args(0)
            ' The same key string seeds all three ciphers.
            Dim aaKey As String = args(1)

            Dim aaAes As New AES(aaKey)
            Dim aaCipher As String = aaAes.Encrypt(aaText)
            ' Decrypt runs on the same instance that encrypted, so the line shows the cipher text
            ' and the restored text side by side.
            Console.WriteLine("AES: {0} -> {1}", aaCipher, aaAes.Decrypt(aaCipher))

            Dim aaDes As New DES(aaKey)
            aaCipher = aaDes.Encrypt(aaText)
            Console.WriteLine("DES: {0} -> {1}", aaCipher, aaDes.Decrypt(aaCipher))

            Dim aaTripleDes As New TripleDES(aaKey)
            aaCipher = aaTripleDes.Encrypt(aaText)
            Console.WriteLine("TripleDES: {0} -> {1}", aaCipher, aaTripleDes.Decrypt(aaCipher))

            ' MD5 is called as a shared method and takes no key.
            Console.WriteLine("MD5: " & MD5.Encrypt(aaText))
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Module
