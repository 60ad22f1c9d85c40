Imports System.Data
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Fenvitec.BOS35.Translator
Imports Xunit

Public Class TranslatorTests

    <Fact>
    Public Sub MyNumberInBaseOrCharacterSet()
        ' In base 16, 255 = 15*16+15, written with lowercase digits as "ff".
        Assert.Equal("ff", New MyNumber(16).ToString(255))
        Assert.Equal(255L, New MyNumber(16).ToLong("ff"))
        ' A character set sets the digits by position: x=0, y=1, z=2 in base 3. So 5 = 1*3+2 gives
        ' "yz".
        Assert.Equal("yz", New MyNumber("xyz").ToString(5))
        ' Bases 1 and 37 are both rejected by the constructor.
        Assert.ThrowsAny(Of Exception)(Function() New MyNumber(1))
        Assert.ThrowsAny(Of Exception)(Function() New MyNumber(37))
    End Sub

    <Fact>
    Public Sub CharacterToAreaPositionCode()
        Dim aaCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The test runs under zh-CN, and the Finally block restores the old culture so other tests
        ' are not affected.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        Try
            Dim c As New Character
            ' 啊 sits at area 16, position 01, which gives 1601.
            Assert.Equal(1601, c.ToCode("啊"c))
            Assert.Equal("啊"c, c.ToChar(1601))
            '1 到 9 区的区位码只有三位
            Assert.Equal(312, c.ToCode("，"c))
            Assert.Equal("，"c, c.ToChar(312))
            ' A single-byte character such as "A" maps to its own code, 65.
            Assert.Equal(65, c.ToCode("A"c))
            Assert.Equal("A"c, c.ToChar(65))
        Finally
            Thread.CurrentThread.CurrentCulture = aaCulture
        End Try
    End Sub

    <Fact>
    Public Sub ImageToTextAndBack()
        ' Pixels that are not set stay at their default, so the comparison also covers untouched
        ' pixels.
        Dim aaBmp As New System.Drawing.Bitmap(3, 2)
        aaBmp.SetPixel(0, 0, System.Drawing.Color.Red)
        aaBmp.SetPixel(2, 1, System.Drawing.Color.FromArgb(255, 0, 128, 255))
        Dim aaTran As New Image
        Dim aaText As String = aaTran.ToText(aaBmp, ImageFormat.Png)

        Dim aaBack As New System.Drawing.Bitmap(aaTran.ToImage(aaText))
        Assert.Equal(aaBmp.Size, aaBack.Size)
        For x As Integer = 0 To 2
            For y As Integer = 0 To 1
                Assert.Equal(aaBmp.GetPixel(x, y).ToArgb, aaBack.GetPixel(x, y).ToArgb)
            Next
        Next

        Dim aaFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".jpg")
        Try
            ' Given a file path, ToImage also writes the file. Only the header is checked, because
            ' JPEG is lossy; FF D8 is the JPEG start-of-image marker.
            Assert.Equal(aaBmp.Size, aaTran.ToImage(aaText, aaFile).Size)
            Dim aaHead() As Byte = File.ReadAllBytes(aaFile).Take(2).ToArray()
            Assert.Equal(New Byte() {&HFF, &HD8}, aaHead)
        Finally
            File.Delete(aaFile)
        End Try
    End Sub

    <Fact>
    Public Sub XmlDatasetRoundTrip()
        Dim ds As New DataSet("D")
        Dim dt As DataTable = ds.Tables.Add("T")
        dt.Columns.Add("FID", GetType(Integer))
        dt.Columns.Add("FName", GetType(String))
        dt.Rows.Add(7, "汉字")

        ' The shared ToXml keeps the schema by default, so FID comes back as the Integer 7.
        Dim aaShared As DataSet = XmlDataset.ToDataSet(XmlDataset.ToXml(ds))
        Assert.Equal(7, aaShared.Tables("T").Rows(0)("FID"))
        Assert.Equal("汉字", aaShared.Tables("T").Rows(0)("FName"))

        Dim x As New XmlDataset
        Dim aaNoSchema As DataSet = x.XmlToDataset(x.DatasetToXml(ds, XmlWriteMode.IgnoreSchema))
        ' Without a schema every value is read back as a string, so FID is "7".
        Assert.Equal("7", aaNoSchema.Tables("T").Rows(0)("FID"))
        Assert.Equal("汉字", aaNoSchema.Tables("T").Rows(0)("FName"))
        ' The instance DatasetToXml with no mode gives the same text as ToXml with WriteSchema.
        Assert.Equal(XmlDataset.ToXml(ds, XmlWriteMode.WriteSchema), x.DatasetToXml(ds))

        ' XML that is only whitespace throws instead of returning an empty DataSet.
        Assert.ThrowsAny(Of Exception)(Function() XmlDataset.ToDataSet("   "))
    End Sub

    <Fact>
    Public Sub TextNumberPadsAndLimitsBase()
        Dim t As New TextNumber(36, 4)
        ' In base 36, 46 = 1*36+10 gives "1a", which is left-padded with zeros to width 4 as
        ' "001a".
        Assert.Equal("001a", t.ToString(46))
        Assert.Equal(46L, t.ToNumber("001a"))
        ' 区分大小写："A" 是 62，"a" 是 10
        Assert.Equal(62L, New TextNumber(88).ToNumber("A"))
        ' The allowed bases exclude 1 and 89.
        Assert.ThrowsAny(Of Exception)(Function() New TextNumber(1))
        Assert.ThrowsAny(Of Exception)(Function() New TextNumber(89))
    End Sub

    <Fact>
    Public Sub NumeralLettersAndBases()
        Dim n As New Numeral
        ' Letters count from A=1 with no zero digit, in either case: "AB" = 1*26+2 = 28.
        Assert.Equal(28L, n.ToNumeral("AB"))
        Assert.Equal(28L, n.ToNumeral("ab"))
        ' 52 = 1*26+26, and since Z is 26 the result is "AZ".
        Assert.Equal("AZ", n.ToString(52))
        ' 300 needs 9 bits (100101100). With width 8 only the low 8 bits are kept, so 300-256 = 44
        ' gives "00101100".
        Assert.Equal("00101100", n.DecToBin(300, 8))
        Assert.Equal(5L, n.BinToDec("101"))
        Assert.Equal("11111", n.HexToBin("1f"))
        Assert.Equal("5", n.BinToHex("101"))
        Assert.Equal(31L, n.HexToDec("1f"))
        Assert.Equal("FF", n.DecToHex(255))
        Assert.Equal("10", n.DecToOct(8))
        ' The return types differ: BinToDec and HexToDec give Long, while OctToDec gives a string.
        Assert.Equal("15", n.OctToDec("17"))
        Assert.Equal("15", n.BinToOct("1101"))
        Assert.Equal("1111", n.OctToBin("17"))
        Assert.Equal("F", n.OctToHex("17"))
        ' Hex input may be lowercase, but hex output is uppercase, as in "F" and "FF".
        Assert.Equal("377", n.HexToOct("ff"))
    End Sub

    <Fact>
    Public Sub SystemIntegrationReadsBackThroughDataSets()
        Dim s As New SystemIntegration
        Dim aaNames() As String = {"Mode", "APP", "TransactionType", "Command", "Provider", "DataSource",
            "DataUser", "DataPassword", "DataBase", "AppUser", "AppPassword", "OtherInfo"}
        For Each aaName As String In aaNames
            ' CallByName with Let sets each property by name to its own name plus "值".
            CallByName(s, aaName, CallType.Let, aaName & "值")
        Next
        s.ReturnStatus = 3
        s.ReturnInfo = "完成"

        For Each aaName As String In aaNames
            Assert.Equal(aaName & "值", CallByName(s, aaName, CallType.Get))
            ' The first four properties live in T_Description and the rest in T_ConnectString,
            ' each in row 0, in a column named "F" plus the property name.
            Dim aaTable As String = If(Array.IndexOf(aaNames, aaName) < 4, "T_Description", "T_ConnectString")
            Assert.Equal(aaName & "值", s.Parameter.Tables(aaTable).Rows(0)("F" & aaName))
        Next
        Assert.Equal(3, s.ReturnStatus)
        ' ReturnStatus and ReturnInfo are stored in row 0 of T_Return, as FStatus and FInfo.
        Assert.Equal(3, s.ReturnValue.Tables("T_Return").Rows(0)("FStatus"))
        Assert.Equal("完成", s.ReturnValue.Tables("T_Return").Rows(0)("FInfo"))
    End Sub

End Class
