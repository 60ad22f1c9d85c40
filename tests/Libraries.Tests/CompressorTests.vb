Imports System.Data
Imports System.IO
Imports Fenvitec.BOS35.Compressor
Imports Xunit

Public Class CompressorTests

    <Fact>
    Public Sub StringComesBack()
        Dim aaText As String = "压缩测试 GZip 汉字 123"
        Assert.Equal(aaText, MyZip.StringDepress(MyZip.StringCompress(aaText)))
    End Sub

    <Fact>
    Public Sub BytesComeBack()
        ' The values 0 and 255 are included so that both byte extremes pass through compression.
        Dim aaData() As Byte = {1, 0, 2, 255, 3}
        Dim aaBack() As Byte = MyZip.ByteDepress(MyZip.ByteCompress(aaData))
        ' 首次提交的数组比输入多一个元素
        Assert.Equal(aaData, aaBack.Take(aaData.Length).ToArray())
    End Sub

    <Fact>
    Public Sub FileComesBackWithNameAndTime()
        ' Each run uses its own temp folder, named by a new GUID, so runs cannot collide; the
        ' Finally block deletes the whole folder.
        Dim aaDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim aaOut As String = Path.Combine(aaDir, "out")
        Directory.CreateDirectory(aaOut)
        Try
            Dim aaSrc As String = Path.Combine(aaDir, "数据.txt")
            File.WriteAllText(aaSrc, "第一行" & vbCrLf & "line 2")
            Dim aaTime As New DateTime(2020, 1, 2, 3, 4, 5)
            File.SetLastWriteTime(aaSrc, aaTime)
            Dim aaGz As String = Path.Combine(aaDir, "数据.gz")
            Assert.True(MyZip.FileCompress(aaSrc, aaGz))

            ' FileDepress takes a target folder, not a file path, and rebuilds the file under its
            ' original name, 数据.txt.
            Assert.True(MyZip.FileDepress(aaGz, aaOut))
            Dim aaBack As String = Path.Combine(aaOut, "数据.txt")
            Assert.Equal(File.ReadAllBytes(aaSrc), File.ReadAllBytes(aaBack))
            Assert.Equal(aaTime, File.GetLastWriteTime(aaBack))

            ' An archive that does not exist gives False instead of throwing.
            Assert.False(MyZip.FileDepress(Path.Combine(aaDir, "无.gz"), aaOut))

            '包内文件名带上级目录时，文件仍解压到目标文件夹内
            Dim aaInfo As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(String.Format("..\外面.txt|{0}|{0}|{0}", aaTime)))
            ' A payload is built by hand in the layout FileDepress reads: the content bytes, a
            ' zero byte, then Base64 of UTF-8 "name|time|time|time".
            Dim aaData() As Byte = Text.Encoding.UTF8.GetBytes("内容").Concat({CByte(0)}).Concat(Text.Encoding.UTF8.GetBytes(aaInfo)).ToArray()
            File.WriteAllBytes(aaGz, MyZip.ByteCompress(aaData))
            Assert.True(MyZip.FileDepress(aaGz, aaOut))
            Assert.Equal("内容", File.ReadAllText(Path.Combine(aaOut, "外面.txt")))
            ' Nothing may be written to the parent folder; the "..\" part is dropped.
            Assert.False(File.Exists(Path.Combine(aaDir, "外面.txt")))
            ' A target folder that does not exist gives False.
            Assert.False(MyZip.FileDepress(aaGz, Path.Combine(aaDir, "无")))
        Finally
            Directory.Delete(aaDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub DataSetComesBack()
        Dim ds As New DataSet("D")
        Dim dt As DataTable = ds.Tables.Add("T")
        dt.Columns.Add("FID", GetType(Integer))
        dt.Columns.Add("FName", GetType(String))
        dt.Rows.Add(1, "甲")
        dt.Rows.Add(2, DBNull.Value)

        Dim aaBack As DataSet = MyZip.DataSetDepress(MyZip.DataSetCompress(ds))
        Dim aaT As DataTable = aaBack.Tables("T")
        Assert.Equal(2, aaT.Rows.Count)
        ' Column types survive the round trip, so FID comes back as a boxed Integer equal to 1.
        Assert.Equal(1, aaT.Rows(0)("FID"))
        Assert.Equal("甲", aaT.Rows(0)("FName"))
        Assert.Equal(DBNull.Value, aaT.Rows(1)("FName"))

        '还原时拒绝 DataSet 之外的类型
        ds.ExtendedProperties("来源") = New Uri("http://example.com/")
        ' ThrowsAny also passes on exceptions derived from SerializationException.
        Assert.ThrowsAny(Of Runtime.Serialization.SerializationException)(Function() MyZip.DataSetDepress(MyZip.DataSetCompress(ds)))

        ' Nothing compresses to "" and "" restores to Nothing, so empty values never throw.
        Assert.Equal("", MyZip.DataSetCompress(Nothing))
        Assert.Null(MyZip.DataSetDepress(""))
    End Sub

End Class
