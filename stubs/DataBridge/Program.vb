'替身（stand-in）：DataBridgeCertificater 与 DataBridgeSynchronizer 两个 SOAP 服务的替身。
'用法：mono DataBridge.exe 127.0.0.1 8080 [数据文件]，数据文件缺省为程序旁的 DataBridge.xml。
'SOAP 1.1 document/literal wrapped 的信封用 System.Xml 自行解析与书写，请求逐个在锁内处理。
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports System.Xml
Imports Fenvitec.BOS35.Translator

Module Program
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Public Store As New DataSet '数据文件（带架构的 DataSet XML）
    Public DataFile As String
    Public VisitorIP As String
    Private ReadOnly Lock As New Object

    Sub Main(args As String())
        Console.OutputEncoding = New Text.UTF8Encoding(False)
        DataFile = Path.GetFullPath(If(args.Length > 2, args(2), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBridge.xml")))
        Store.ReadXml(DataFile, XmlReadMode.ReadSchema)
        Dim listener As New HttpListener
        listener.Prefixes.Add(String.Format("http://{0}:{1}/", args(0), args(1)))
        listener.Start()
        Console.WriteLine("DataBridge 替身：http://{0}:{1}/DCS/WebAPI/DataBridge/，数据文件：{2}", args(0), args(1), DataFile)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub() Handle(ctx))
        Loop
    End Sub

    '处理一个 SOAP 请求：按操作名调用同名、同参数名的方法
    Private Sub Handle(ctx As HttpListenerContext)
        Try
            Dim doc As New XmlDocument
            doc.Load(ctx.Request.InputStream)
            Dim op As XmlElement = CType(doc.GetElementsByTagName("Body", SoapNs)(0).FirstChild, XmlElement)
            Dim svc As Type = If(ctx.Request.Url.AbsolutePath.EndsWith("DataBridgeSynchronizer.asmx", StringComparison.OrdinalIgnoreCase), GetType(Synchronizer), GetType(Certificater))
            Dim m As MethodInfo = svc.GetMethod(op.LocalName)
            Dim args As New List(Of Object)
            For Each p As ParameterInfo In m.GetParameters
                args.Add(ToArg(op(p.Name, op.NamespaceURI), p.ParameterType))
            Next
            Dim result As String
            SyncLock Lock
                VisitorIP = ctx.Request.RemoteEndPoint.Address.ToString
                Try
                    result = CStr(m.Invoke(Nothing, args.ToArray))
                Catch ex As TargetInvocationException
                    result = Ret(0, ex.InnerException.Message)
                End Try
            End SyncLock
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            Using w As XmlWriter = XmlWriter.Create(ctx.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
                w.WriteStartElement("soap", "Envelope", SoapNs)
                w.WriteStartElement("soap", "Body", SoapNs)
                w.WriteStartElement(op.LocalName & "Response", op.NamespaceURI)
                w.WriteElementString(op.LocalName & "Result", op.NamespaceURI, result)
                w.WriteEndDocument()
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            ' Failures outside the invoked method reach this branch, such as an unreadable
            ' envelope, an operation with no matching method (GetMethod gives Nothing), or an
            ' argument that will not convert, and the reply is HTTP 500 with an empty body,
            ' whereas a SOAP 1.1 service such as an ASP.NET web service puts a soap:Fault envelope
            ' in its 500 reply.
            ctx.Response.StatusCode = 500
        Finally
            ctx.Response.Close()
        End Try
    End Sub

    '参数元素转为方法参数：DataSet（内联架构 + diffgram）、base64 字节、简单类型
    Private Function ToArg(e As XmlElement, t As Type) As Object
        If e Is Nothing Then Return Nothing
        If t Is GetType(DataSet) Then
            Dim ds As New DataSet
            ds.ReadXmlSchema(New XmlNodeReader(e("schema", "http://www.w3.org/2001/XMLSchema")))
            ds.ReadXml(New XmlNodeReader(e("diffgram", "urn:schemas-microsoft-com:xml-diffgram-v1")), XmlReadMode.DiffGram)
            Return ds
        ElseIf t Is GetType(Byte()) Then
            Return Convert.FromBase64String(e.InnerText)
        End If
        ' Booleans go through Boolean.Parse here, so only true/false text converts; the 1 and 0
        ' forms that XML Schema allows for booleans, and that ASP.NET web services accept, throw
        ' FormatException and end in the 500 branch.
        Return Convert.ChangeType(e.InnerText, t, Globalization.CultureInfo.InvariantCulture)
    End Function

    '返回值：SystemIntegration 的返回 DataSet（FStatus、FInfo）的 XML
    Public Function Ret(status As Integer, info As String) As String
        Dim si As New SystemIntegration
        si.ReturnStatus = status
        si.ReturnInfo = info
        Return XmlDataset.ToXml(si.ReturnValue)
    End Function

    '成功，FInfo 为这些表组成的 DataSet 的 XML
    Public Function Ret(ParamArray tables() As DataTable) As String
        Dim ds As New DataSet
        ds.Tables.AddRange(tables)
        Return Ret(1, XmlDataset.ToXml(ds))
    End Function

    '数据文件中列值相符（不分大小写）的行
    Public Function Find(table As String, ParamArray kv() As String) As List(Of DataRow)
        Dim rows As New List(Of DataRow)
        For Each r As DataRow In Store.Tables(table).Rows
            Dim ok As Boolean = True
            For i As Integer = 0 To kv.Length - 1 Step 2
                If Not String.Equals(r(kv(i)).ToString, kv(i + 1), StringComparison.OrdinalIgnoreCase) Then ok = False
            Next
            If ok Then rows.Add(r)
        Next
        Return rows
    End Function

    '取数据文件表 source 中若干行的若干列，成为名为 name 的新表
    Public Function Pick(name As String, source As String, rows As IEnumerable(Of DataRow), ParamArray cols() As String) As DataTable
        Dim t As New DataTable(name)
        For Each c As String In cols
            t.Columns.Add(c, Store.Tables(source).Columns(c).DataType)
        Next
        For Each r As DataRow In rows
            t.Rows.Add(cols.Select(Function(c) r(c)).ToArray)
        Next
        Return t
    End Function

    Public Sub Save()
        Store.AcceptChanges()
        Store.WriteXml(DataFile, XmlWriteMode.WriteSchema)
    End Sub

    '标志值：1 或 True
    Public Function Flag(o As Object) As Boolean
        Return o.ToString = "1" OrElse o.ToString.Equals("True", StringComparison.OrdinalIgnoreCase)
    End Function
End Module
