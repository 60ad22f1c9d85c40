Imports System.IO
Imports System.IO.Compression
Imports System.Text
Module mdlFuns

    ''' <summary>
    ''' Encodes the text as UTF-8, runs the byte Compress and returns Base64.
    ''' </summary>
    Public Function Compress(ByVal str As String) As String
        Try
            Dim data() As Byte = Encoding.UTF8.GetBytes(str)
            Dim values() As Byte = Compress(data)
            str = Convert.ToBase64String(values)
            If Asc(Right(str, 1)) = 0 Then
                str = Left(str, str.Length - 1)
            End If
            Return str
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Compress(ByRef data() As Byte) As Byte()
        Try
            Dim values() As Byte
            Using ms As New MemoryStream
                ' leaveOpen is True so ms survives disposing gs, which flushes the last gzip block
                ' before the buffer is read.
                Using gs As New GZipStream(ms, System.IO.Compression.CompressionMode.Compress, True)
                    gs.Write(data, 0, data.Length)
                End Using
                ms.Position = 0
                ' ReDim takes an upper bound, so values is one byte longer than the stream and
                ' ends in a zero. ret_values adds 5 more, giving a 4-byte original length in
                ' BitConverter byte order, then the gzip bytes, then two zero bytes.
                ReDim values(CInt(ms.Length))
                ms.Read(values, 0, values.Length)
                ms.Close()
            End Using
            Dim ret_values(values.Length + 4) As Byte
            Buffer.BlockCopy(values, 0, ret_values, 4, values.Length)
            Buffer.BlockCopy(BitConverter.GetBytes(data.Length), 0, ret_values, 0, 4)
            Return ret_values
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Depress(ByVal str As String) As String
        Try
            Dim data() As Byte = Convert.FromBase64String(str)
            Dim values() As Byte = Depress(data)
            str = Encoding.UTF8.GetString(values)
            If Asc(Right(str, 1)) = 0 Then
                str = Left(str, str.Length - 1)
            End If
            Return str
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reads the original length from the first 4 bytes and gunzips the rest with a single Read of
    ''' up to count bytes.
    ''' </summary>
    Public Function Depress(ByRef data() As Byte) As Byte()
        Try
            Using ms As New MemoryStream
                Dim count As Integer = BitConverter.ToInt32(data, 0)
                ms.Write(data, 4, data.Length - 4)
                ms.Position = 0
                ' count is used as an upper bound, so the result has count + 1 bytes ending in a
                ' zero, which the string Depress and FileDepress strip. Example: "abc" gives count
                ' 3 and the bytes a, b, c, 0.
                Dim values(count) As Byte
                Using gs As New GZipStream(ms, CompressionMode.Decompress)
                    gs.Read(values, 0, count)
                End Using
                Return values
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Function

End Module
