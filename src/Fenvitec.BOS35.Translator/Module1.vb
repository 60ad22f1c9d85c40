Imports System.Data
Imports System.Xml
Imports System.IO

''' <summary>
''' 任意进制数字类
''' </summary>
Public Class MyNumber
    ''' <summary>
    ''' 获取或设置任意进制的字符集
    ''' </summary>
    Public Property Characters() As String
        Get
            Return m_Characters
        End Get
        Set(ByVal Value As String)
            m_Characters = Value
        End Set
    End Property
    Private m_Characters As String

    ''' <summary>
    ''' 获取任意进制的长度
    ''' </summary>
    Public ReadOnly Property Length() As Integer
        Get
            If Me.Characters Is Nothing Then Return 0
            Return Me.Characters.Length
        End Get
    End Property

    ''' <summary>
    ''' 创建任意数制实例
    ''' </summary>
    Public Sub New()
        m_Characters = "0123456789abcdefghjiklmnopqrstuvwxyz"
    End Sub

    ''' <summary>
    ''' 创建任意进制实例
    ''' </summary>
    Public Sub New(ByVal characters As String)
        m_Characters = characters
    End Sub

    ''' <summary>
    ''' 创建任意数制实例
    ''' </summary>
    ''' <param name="ArbitraryHexadecimal">进制长度</param>
    Public Sub New(ByVal ArbitraryHexadecimal As Integer)
        ' Sizes 2 to 36 are accepted; Left takes that many leading characters.
        If ArbitraryHexadecimal < 2 Or ArbitraryHexadecimal > 36 Then
            Throw New Exception("只支持2－36进制")
        End If
        m_Characters = Left("0123456789abcdefghjiklmnopqrstuvwxyz", ArbitraryHexadecimal)
    End Sub

    ''' <summary>
    ''' 一个非负整数转换一个自定义顺序的字符串。
    ''' </summary>
    ''' <param name="number">一个非负整数</param>
    ''' <returns>一个自定义顺序的字符串</returns>
    Public Function ToString(ByVal number As Int64) As String
        Dim str As New List(Of String)
        Dim _num As Int64 = number
        Do While _num > 0
            ' The character set must be non-empty, or Mod divides by zero. Zero or negative
            ' numbers skip the loop and return an empty string. Example, base 16: 255 gives 15
            ' ("f"), then 15 gives "f", so the result is "ff".
            Dim index = _num Mod Me.Length '获取字符索引
            Dim c = Me.Characters(index).ToString() '获取自定义字符
            str.Insert(0, c)
            _num = Math.Abs(_num \ Me.Length) '获取当前进制的数
        Loop
        Return String.Join("", str.ToArray)
    End Function

    ''' <summary>
    ''' 获取非负整数数字
    ''' </summary>
    '''<param name="str">一个自定义顺序的字符串</param>
    ''' <returns>一个非负整数</returns>
    Public Function ToLong(ByVal str As String) As Int64

        Dim num As Int64 = 0
        Dim index As Integer = 0
        ' Reversal puts the least significant digit at index 0.
        Dim _str As String = New String(str.ToCharArray.Reverse.ToArray)
        For i As Integer = 0 To _str.Length - 1 '遍历字符串所有字符
            Dim c As Char = _str(i)

            If Me.Characters.Contains(c) Then

                ' Characters not in the set are skipped and do not advance the position. With
                ' repeated characters, IndexOf takes the first. Example: "ff" gives 15 * 1 + 15 *
                ' 16 = 255.
                num += Me.Characters.IndexOf(c) * CLng(Math.Truncate(Math.Pow(Me.Length, index)))
                index += 1
            End If
        Next
        Return num
    End Function

End Class

''' <summary>
''' 汉子转编码类
''' </summary>
Public Class Character

    ''' <summary>
    ''' 从一个汉字转换为一个十进制数
    ''' </summary>
    ''' <param name="c">1个汉字或字符</param>
    ''' <returns>一个非负整数</returns>
    Public Function ToCode(ByVal c As Char) As Integer
        Dim n As Integer
        Dim strTmp As String
        Dim g, e As Integer
        ' Asc uses the system ANSI code page; Right keeps the low four hex digits, lead byte then
        ' trail byte. Example: &HB0A1 gives g = 176 - 160 = 16, e = 161 - 160 = 1, "1601", so
        ' 1601.
        n = CInt("&H" & Right(Hex(Asc(c)), 4))
        g = (n \ 256) - 160
        ' Only a lead byte above 160 is split into two-digit halves; anything else returns its
        ' plain Asc value.
        If g > 0 Then
            e = (n Mod 256) - 160
            strTmp = Format(g, "00") & Format(e, "00")
            n = CInt(Left(strTmp, 4))
        Else
            n = Asc(c)
        End If
        Return n
    End Function

    ''' <summary>
    ''' 将代码转换为汉子符
    ''' </summary>
    ''' <param name="n">一个非负整数</param>
    ''' <returns>1个汉字或字符</returns>
    Public Function ToChar(ByVal n As Integer) As Char
        Dim c As Char
        Dim a As Integer
        Dim i As Integer
        ' Single-byte Asc values are at most 255, so four-digit codes and codes above 255 are split
        ' codes (areas 1 to 9 give three digits, e.g. 312 is area 3, position 12). Codes 101 to 255
        ' of areas 1 and 2 can't be told from single-byte values and stay single-byte. Example:
        ' 1601 gives Chr((16 + 160) * 256 + (1 + 160)) = Chr(&HB0A1).
        If n.ToString().Length = 4 Or n > 255 Then '2字节
            a = n \ 100
            i = n Mod 100
            c = Chr((a + 160) * 256 + (i + 160))
        Else
            c = Chr(n)
        End If
        Return c
    End Function
End Class

''' <summary>
''' 图片转编码类
''' </summary>
Public Class Image

    Private Tran As New Numeral

    ''' <summary>
    ''' 将一个 .NET Image 转换为 Jpeg 格式的自定义编码文本
    ''' </summary>
    ''' <param name="Image">一个 .NET Image</param>
    ''' <returns>一个 Jpeg 格式的自定义编码文本</returns>
    Public Function ToText(ByVal Image As System.Drawing.Image) As String
        Return ToText(Image, System.Drawing.Imaging.ImageFormat.Jpeg)
    End Function

    ''' <summary>
    ''' 将一个 .NET Image 转换为指定格式的自定义编码文本
    ''' </summary>
    ''' <param name="Image">一个 .NET Image</param>
    ''' <returns>一个指定格式的自定义编码文本</returns>
    Public Function ToText(ByVal Image As System.Drawing.Image, ByVal ImageFormat As System.Drawing.Imaging.ImageFormat) As String
        Try
            Dim ms As New MemoryStream
            Image.Save(ms, ImageFormat)   '输出图片流
            Dim ImageByte(ms.Length - 1) As Byte
            ms.Position = 0
            ms.Read(ImageByte, 0, ms.Length)
            ms.Close()

            Dim strText As String
            Dim sb As New System.Text.StringBuilder
            Dim i As Integer
            For i = 0 To ImageByte.Length - 1
                ' Zero bytes use the code for 256; ToImage skips values of 256 and above, leaving
                ' those slots at the zero that ReDim put there.
                If ImageByte(i) = 0 Then
                    strText = Tran.ToString(256)
                Else
                    strText = Tran.ToString(ImageByte(i))
                    ' The pad makes every byte two characters wide, which is what ToImage's fixed
                    ' two-character slots rely on.
                    If strText.Length = 1 Then strText += " "
                End If
                sb.Append(strText)
            Next

            Return sb.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 自定义编码文本转换为 .NET Image
    ''' </summary>
    ''' <param name="ImageInfo">自定义编码文本。</param>
    ''' <returns>一个 .NET Image</returns>
    Public Function ToImage(ByVal ImageInfo As String) As System.Drawing.Image
        Try
            If ImageInfo.Length > 1 Then
                Dim b As Byte()
                ' ReDim gives Length \ 2 + 1 elements. Example: 10 characters fill indexes 0 to 4,
                ' and index 5 stays a trailing zero byte.
                ReDim b(ImageInfo.Length \ 2) '有2种以上的格式，所以存在2个字符为一个字节 所以用一半字节。

                For i As Integer = 1 To ImageInfo.Length Step 2
                    ' Trim drops the pad space added by ToText.
                    Dim str As String = Trim(Mid(ImageInfo, i, 2)) '获取相应位置的2个字符
                    Dim char_number As Integer = CInt(Tran.ToNumeral(str)) '将2个字符转换0-255的图片流十进制数字
                    If char_number < 256 Then '如果不大于255 那么安装实际顺序填入字节数组
                        b((i - 1) \ 2) = char_number
                    End If
                Next


                Dim ms As New System.IO.MemoryStream(b, True)
                ms.Write(b, 0, b.Length)
                '转化为图片流
                Dim bm As New System.Drawing.Bitmap(ms)
                ' ms 不关闭：Bitmap 在其整个生存期内都要读取该流

                Return bm
            End If
            Return Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 自定义编码文本转换为 .NET Image并保存到指定的 filename 处
    ''' </summary>
    ''' <param name="ImageInfo">自定义编码文本。</param>
    ''' <returns>一个 .NET Image</returns>
    Public Function ToImage(ByVal ImageInfo As String, ByVal FileName As String) As System.Drawing.Image
        Try
            If ImageInfo.Length > 1 Then
                Dim b As Byte()
                ReDim b(ImageInfo.Length \ 2) '有2种以上的格式，所以存在2个字符为一个字节 所以用一半字节。

                For i As Integer = 1 To ImageInfo.Length Step 2
                    Dim str As String = Trim(Mid(ImageInfo, i, 2)) '获取相应位置的2个字符
                    Dim char_number As Integer = CInt(Tran.ToNumeral(str)) '将2个字符转换0-255的图片流十进制数字
                    If char_number < 256 Then '如果不大于255 那么安装实际顺序填入字节数组
                        b((i - 1) \ 2) = char_number
                    End If
                Next

                Dim ms As New System.IO.MemoryStream(b, True)
                ms.Write(b, 0, b.Length)
                '转化为图片流
                Dim bm As New System.Drawing.Bitmap(ms)
                Dim file As New FileInfo(FileName)
                ' Any existing file is deleted first. The file is always saved as Jpeg, whatever
                ' the source format.
                If file.Exists Then file.Delete()
                bm.Save(FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                ' ms 不关闭：返回的 Bitmap 在其整个生存期内都要读取该流

                Return bm
            End If
            Return Nothing
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class

''' <summary>
''' 通用函数类
''' </summary>
Friend Module mdlFun
    ''' <summary>
    ''' 将XML数据转换为XMLDATASET内存集
    ''' </summary>
    ''' <param name="xmlData">符合XML格式标准的数据集</param>
    ''' <returns>返回XmlDataSet</returns>
    Public Function Xml_DataSet(ByVal xmlData As String) As DataSet
        Dim objStr As System.IO.StringReader = Nothing
        Dim xmlRead As System.Xml.XmlTextReader = Nothing
        Try
            ' Only spaces count as blank. A null string throws here and is rethrown.
            If xmlData.Replace(" ", "").Length = 0 Then Throw New Exception("参数不能为空！")
            If InStr(xmlData, "<?xml ") = 0 Then xmlData = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & xmlData
            ' The prepended declaration is 39 characters, so a "?" (63) at position 40 is dropped
            ' and the text resumes at 41. Asc also gives 63 for a character outside the ANSI code
            ' page, such as the byte-order mark that Dataset_Xml writes there. Input shorter than
            ' 40 characters is left as it is.
            If xmlData.Length >= 40 AndAlso Asc(Mid(xmlData, 40, 1)) = 63 Then
                xmlData = "<?xml version=""1.0"" encoding=""utf-8"" ?>" & Mid(xmlData, 41)
            End If
            ' A line break goes between every "><" pair, including inside text values.
            xmlData = Replace(xmlData, "><", ">" & vbCrLf & "<")

            Dim xmlDS As DataSet = New DataSet
            objStr = New System.IO.StringReader(xmlData)
            xmlRead = New System.Xml.XmlTextReader(objStr)
            ' With no resolver, external DTDs and entities are not fetched.
            xmlRead.XmlResolver = Nothing
            xmlDS.ReadXml(xmlRead, XmlReadMode.Auto)
            Return xmlDS
        Catch ex As Exception
            Throw
        Finally

            If Not xmlRead Is Nothing Then xmlRead.Close()

        End Try
    End Function

    ''' <summary>
    ''' 将XmlDataSet集合转换为 XML文本
    ''' </summary>
    Public Function Dataset_Xml(ByVal xmlDS As DataSet, ByVal mode As XmlWriteMode) As String
        Dim SW As MemoryStream = Nothing
        Dim XTW As XmlTextWriter = Nothing
        Try
            SW = New MemoryStream
            XTW = New XmlTextWriter(SW, System.Text.Encoding.Unicode)
            xmlDS.WriteXml(XTW, mode)
            Dim length As Integer = CInt(SW.Length)
            Dim bytArr() As Byte
            ReDim bytArr(length - 1)
            SW.Seek(0, SeekOrigin.Begin)
            SW.Read(bytArr, 0, length)

            Dim enc As New System.Text.UnicodeEncoding()
            ' Decoded with the same UTF-16 encoding the writer used.
            Return "<?xml version=""1.0"" encoding=""utf-8"" ?>" & enc.GetString(bytArr).Trim

        Catch ex As Exception
            Throw ex
        Finally
            If Not XTW Is Nothing Then XTW.Close()
        End Try
    End Function
End Module
