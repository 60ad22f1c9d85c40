Imports System.IO
Imports System.IO.Compression
Imports System.Text
Public Class MyZip

    ''' <summary>
    ''' Returns the Base64 text produced by the module's string Compress. The Catch only rethrows,
    ''' so callers see the original exception unchanged, as in the other wrappers here.
    ''' </summary>
    Public Shared Function StringCompress(ByVal str As String) As String
        Try
            Return Compress(str)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Inverse of StringCompress: it expects Base64 text produced by it and returns the original
    ''' string.
    ''' </summary>
    Public Shared Function StringDepress(ByVal str As String) As String
        Try
            Return Depress(str)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Packs one file into decFileName as the file bytes, a single zero byte, then the Base64 text
    ''' of name|created|written|accessed, all passed through Compress. Returns False only when the
    ''' source file is missing, and an existing target is deleted first.
    ''' </summary>
    Public Shared Function FileCompress(ByVal scrFileName As String, ByVal decFileName As String) As Boolean
        Try

            Dim fi As New FileInfo(scrFileName)
            If fi.Exists Then
                scrFileName = fi.FullName
                ' The times are formatted with the current culture and FileDepress reads them back
                ' with CDate, so both ends need compatible culture settings.
                Dim fileinfo As String = String.Format("{0}|{1}|{2}|{3}", fi.Name, fi.CreationTime.ToString, fi.LastWriteTime.ToString, fi.LastAccessTime.ToString)
                fi = New FileInfo(decFileName)
                If fi.Exists Then
                    fi.Delete()
                End If
                decFileName = fi.FullName
                Dim data() As Byte = My.Computer.FileSystem.ReadAllBytes(scrFileName)
                ' Base64 keeps the metadata free of zero bytes, which lets FileDepress find the
                ' separator by scanning backwards for the last zero.
                fileinfo = Convert.ToBase64String(Encoding.UTF8.GetBytes(fileinfo))
                Dim fileinfobyte() As Byte = Encoding.UTF8.GetBytes(fileinfo)
                ' VB array bounds are upper bounds, so the ReDim grows data by fileinfobyte.Length
                ' + 1, and the element at the old length stays zero as the separator. Example: a
                ' 10-byte file and 8 metadata bytes give 19 bytes, with the zero at index 10 and
                ' the metadata at 11 to 18.
                Dim idx As Integer = data.Length + 1
                ReDim Preserve data(data.Length + fileinfobyte.Length)
                For i As Integer = 0 To fileinfobyte.Length - 1
                    data(idx + i) = fileinfobyte(i)
                Next
                data = Compress(data)
                My.Computer.FileSystem.WriteAllBytes(decFileName, data, False)
                Return True
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Reverses FileCompress into the existing folder decPath, using the stored name and restoring
    ''' the three timestamps. Returns False when the source or folder is missing, no separator is
    ''' found, or the metadata does not split into four fields.
    ''' </summary>
    Public Shared Function FileDepress(ByVal scrFileName As String, ByVal decPath As String) As Boolean
        Try
            Dim fi As New FileInfo(scrFileName)
            If fi.Exists Then
                Dim di As New DirectoryInfo(decPath)
                If di.Exists Then
                    Dim data() As Byte = My.Computer.FileSystem.ReadAllBytes(scrFileName)
                    data = Depress(data)
                    Dim last_idx As Integer = 0
                    ' Depress returns one extra trailing zero byte, so the scan starts at Length -
                    ' 2 and the first zero found is the separator. A separator at index 0, from an
                    ' empty original file, leaves last_idx at 0 and the method returns False.
                    For i As Integer = data.Length - 2 To 0 Step -1
                        If data(i) = 0 Then
                            last_idx = i
                            Exit For
                        End If
                    Next
                    If last_idx > 0 Then
                        ' Copies everything after the separator, including the trailing zero from
                        ' Depress, which the next check trims from the decoded text.
                        Dim fileinfo(data.Length - last_idx - 2) As Byte
                        For i As Integer = 0 To fileinfo.Length - 1
                            fileinfo(i) = data(last_idx + i + 1)
                        Next

                        Dim finfostr As String = Encoding.UTF8.GetString(fileinfo)
                        If Asc(Right(finfostr, 1)) = 0 Then
                            finfostr = Left(finfostr, finfostr.Length - 1)
                        End If
                        fileinfo = Convert.FromBase64String(finfostr)
                        finfostr = Encoding.UTF8.GetString(fileinfo)
                        If Asc(Right(finfostr, 1)) = 0 Then
                            finfostr = Left(finfostr, finfostr.Length - 1)
                        End If

                        Dim finfoarray() As String = finfostr.Split("|"c)
                        If finfoarray.Length = 4 Then
                            ' 只取名称中的文件名部分，文件总写在目标文件夹内
                            Dim filename As String = Path.GetFileName(finfoarray(0).Replace("\"c, Path.DirectorySeparatorChar))
                            ' Truncates data to its first last_idx bytes, which are the original
                            ' file contents before the separator.
                            ReDim Preserve data(last_idx - 1)
                            Dim decFileName As String = di.FullName
                            If Right(decFileName, 1) <> "\" Then
                                decFileName = decFileName & "\"
                            End If
                            decFileName = decFileName & filename
                            fi = New FileInfo(decFileName)
                            If fi.Exists Then
                                fi.Delete()
                            End If
                            My.Computer.FileSystem.WriteAllBytes(decFileName, data, False)
                            fi = New FileInfo(decFileName)
                            If fi.Exists Then
                                ' CDate parses with the current culture, and a value it cannot
                                ' parse throws after the file has already been written.
                                fi.CreationTime = CDate(finfoarray(1))
                                fi.LastWriteTime = CDate(finfoarray(2))
                                fi.LastAccessTime = CDate(finfoarray(3))
                            End If
                            Return True
                        End If
                        Return False
                    End If
                    Return False
                End If
                Return False
            End If
            Return False
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Serializes the DataSet in binary remoting format with BinaryFormatter, compresses it with
    ''' the length-prefixed gzip Compress and returns Base64. Nothing gives an empty string, which
    ''' DataSetDepress maps back to Nothing.
    ''' </summary>
    Public Shared Function DataSetCompress(ByVal ds As DataSet) As String
        Try
            If ds IsNot Nothing Then
                ds.RemotingFormat = SerializationFormat.Binary
                Dim idata() As Byte
                Using ms As New MemoryStream
                    Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    bf.Serialize(ms, ds)
                    idata = ms.ToArray
                    ms.Close()
                End Using
                idata = Compress(idata)
                Dim str As String = Convert.ToBase64String(idata)
                If Asc(Right(str, 1)) = 0 Then
                    str = Left(str, str.Length - 1)
                End If
                Return str
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Reverses DataSetCompress. An empty string gives Nothing, while a Nothing argument fails at
    ''' str.Length. Deserialization goes through DataSetBinder, so any type outside its rules raises
    ''' SerializationException.
    ''' </summary>
    Public Shared Function DataSetDepress(ByVal str As String) As DataSet
        Try
            If str.Length > 0 Then
                Dim idata() As Byte = Convert.FromBase64String(str)
                idata = Depress(idata)
                Dim obj As Object
                Using ms As New MemoryStream(idata)
                    Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                    bf.Binder = New DataSetBinder
                    obj = bf.Deserialize(ms)
                    ms.Close()
                End Using
                Return CType(obj, DataSet)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Exposes the module's byte Compress, whose output is a 4-byte original length followed by
    ''' gzip data.
    ''' </summary>
    Public Shared Function ByteCompress(ByVal data() As Byte) As Byte()
        Try
            Return Compress(data)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function ByteDepress(ByVal data() As Byte) As Byte()
        Try
            Return Depress(data)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ' 还原时只认 DataSet 二进制序列化里出现的类型：System.Data 的类型和下列类型，其他类型拒绝
    Private Class DataSetBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Private Shared ReadOnly AllowedTypes() As Type = {GetType(Version), GetType(Guid), GetType(DateTimeOffset),
            GetType(System.Collections.ArrayList), GetType(System.Collections.BitArray), GetType(System.Collections.Hashtable)}

        ''' <summary>
        ''' assemblyName is ignored. The name is first looked up in the assembly that defines
        ''' DataSet, then matched against AllowedTypes by full name, and otherwise an exception
        ''' stops deserialization.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = GetType(DataSet).Assembly.GetType(typeName)
            If t Is Nothing Then t = AllowedTypes.FirstOrDefault(Function(a) a.FullName = typeName)
            If t Is Nothing Then Throw New System.Runtime.Serialization.SerializationException(String.Format("不允许还原类型：{0}", typeName))
            Return t
        End Function
    End Class

End Class
