'转换示例：对命令行给出的汉字、数字、图片各调用一次 Translator 的每个功能，并打印结果。
'用法：TranslatorExample.exe <汉字> <数字> <图片文件> [输出 JPEG 文件]
'汉字区位码按当前区域的 ANSI 代码页计算，Mono 下以 LANG=zh_CN.UTF-8 运行。
Imports System.Data
Imports System.IO
Imports Fenvitec.BOS35.Translator

Module Program
    Sub Main(args As String())
        Try
            ' UTF8Encoding(False) writes UTF-8 without a byte order mark, so Chinese text prints
            ' correctly and no BOM bytes start the output.
            Console.OutputEncoding = New System.Text.UTF8Encoding(False)
            Dim aaText As String = args(0)
            ' CLng throws on non-numeric input, and the Catch prints it.
            Dim aaNumber As Long = CLng(args(1))
            ' Without a fourth argument the JPEG path is derived from the image path, e.g. pic.png
            ' becomes pic.out.jpg.
            Dim aaJpeg As String = If(args.Length > 3, args(3), Path.ChangeExtension(args(2), ".out.jpg"))

            Dim aaMy As New MyNumber(16)
            ' Converts the number to text and that text back to a Long, printing both.
            Console.WriteLine("MyNumber(16): {0} -> {1}", aaMy.ToString(aaNumber), aaMy.ToLong(aaMy.ToString(aaNumber)))

            Dim aaChar As New Character
            For Each c As Char In aaText
                ' Each character goes to a code and that code back to a character, and all three
                ' are printed.
                Console.WriteLine("Character: {0} -> {1} -> {2}", c, aaChar.ToCode(c), aaChar.ToChar(aaChar.ToCode(c)))
            Next

            Dim aaImage As New Image
            Dim aaCode As String = aaImage.ToText(System.Drawing.Image.FromFile(args(2)))
            ' Left returns the whole string when it is shorter than 40 characters.
            Console.WriteLine("Image.ToText: {0} chars, {1}...", aaCode.Length, Left(aaCode, 40))
            Console.WriteLine("Image.ToImage: " & aaImage.ToImage(aaCode).Size.ToString)
            Console.WriteLine("Image.ToImage: {0} -> {1}", aaImage.ToImage(aaCode, aaJpeg).Size, aaJpeg)

            Dim ds As New DataSet("DS")
            Dim dt As DataTable = ds.Tables.Add("T")
            dt.Columns.Add("FText", GetType(String))
            dt.Columns.Add("FNumber", GetType(Long))
            dt.Rows.Add(aaText, aaNumber)
            ' IgnoreSchema writes only the row data, with no inline XSD schema.
            Dim aaXml As String = XmlDataset.ToXml(ds, XmlWriteMode.IgnoreSchema)
            Console.WriteLine("XmlDataset.ToXml: " & aaXml)
            Dim aaRow As DataRow = XmlDataset.ToDataSet(aaXml).Tables("T").Rows(0)
            Console.WriteLine("XmlDataset.ToDataSet: FText={0} FNumber={1}", aaRow("FText"), aaRow("FNumber"))

            Dim aaTn As New TextNumber(36, 4)
            Console.WriteLine("TextNumber(36, 4): {0} -> {1}", aaTn.ToString(aaNumber), aaTn.ToNumber(aaTn.ToString(aaNumber)))

            Dim aaNum As New Numeral
            Console.WriteLine("Numeral: {0} -> {1}", aaNum.ToString(aaNumber), aaNum.ToNumeral(aaNum.ToString(aaNumber)))
            Console.WriteLine("Numeral: bin {0} oct {1} hex {2} -> {3}", aaNum.DecToBin(aaNumber), aaNum.DecToOct(aaNumber),
                              aaNum.DecToHex(aaNumber), aaNum.HexToDec(aaNum.DecToHex(aaNumber)))

            Dim aaSi As New SystemIntegration
            ' All four members are set before Parameter and ReturnValue are turned into XML and
            ' printed.
            aaSi.Mode = "Example"
            aaSi.Command = aaText
            aaSi.ReturnStatus = 1
            aaSi.ReturnInfo = "OK"
            Console.WriteLine("SystemIntegration.Parameter: " & aaSi.Parameter.GetXml)
            Console.WriteLine("SystemIntegration.ReturnValue: " & aaSi.ReturnValue.GetXml)
        Catch ex As Exception
            ' Any failure, from a bad argument to an unreadable image, prints the full exception
            ' and ends Main.
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Module
