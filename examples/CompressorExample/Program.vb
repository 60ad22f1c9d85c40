'压缩示例：对命令行给出的文本、文件各调用一次 MyZip 的每个功能，并打印结果。
'用法：CompressorExample.exe <文本> <文件> <输出文件夹>
Imports System.Data
Imports System.IO
Imports System.Text
Imports Fenvitec.BOS35.Compressor

Module Program
    Sub Main(args As String())
        Try
            ' args(0) is the text and args(2) the output folder; missing arguments throw
            ' IndexOutOfRangeException, which the Catch prints.
            Dim aaText As String = args(0)
            Dim aaOut As String = args(2)
            ' Does nothing if the folder already exists, so the program can be rerun with the same
            ' output folder.
            Directory.CreateDirectory(aaOut)

            '文本
            Dim aaZip As String = MyZip.StringCompress(aaText)
            Console.WriteLine("StringCompress: " & aaZip)
            Console.WriteLine("StringDepress: " & MyZip.StringDepress(aaZip))

            '字节
            Dim aaBytes() As Byte = Encoding.UTF8.GetBytes(aaText)
            Dim aaZipBytes() As Byte = MyZip.ByteCompress(aaBytes)
            Console.WriteLine("ByteCompress: {0} -> {1} bytes", aaBytes.Length, aaZipBytes.Length)
            ' Prints the restored bytes as hyphen-separated hex, e.g. text "AB" gives 41-42.
            Console.WriteLine("ByteDepress: " & BitConverter.ToString(MyZip.ByteDepress(aaZipBytes)))

            '文件
            Dim aaGz As String = Path.Combine(aaOut, Path.GetFileName(args(1)) & ".gz")
            ' The archive is the input file name plus .gz inside the output folder, e.g.
            ' data\a.txt with folder out gives out\a.txt.gz.
            Console.WriteLine("FileCompress: {0} -> {1}", MyZip.FileCompress(args(1), aaGz), aaGz)
            Console.WriteLine("FileDepress: {0} -> {1}", MyZip.FileDepress(aaGz, aaOut), aaOut)

            'DataSet
            Dim ds As New DataSet("DS")
            Dim dt As DataTable = ds.Tables.Add("T")
            dt.Columns.Add("FID", GetType(Integer))
            dt.Columns.Add("FText", GetType(String))
            dt.Rows.Add(1, aaText)
            Dim aaDs As String = MyZip.DataSetCompress(ds)
            Console.WriteLine("DataSetCompress: " & aaDs)
            ' Reads back row 0 of table T from the restored DataSet so both columns can be
            ' printed.
            Dim aaRow As DataRow = MyZip.DataSetDepress(aaDs).Tables("T").Rows(0)
            Console.WriteLine("DataSetDepress: FID={0} FText={1}", aaRow("FID"), aaRow("FText"))
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Module
