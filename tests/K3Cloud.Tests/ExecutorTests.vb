Imports System.Diagnostics
Imports System.IO
Imports Fenvitec.Cloud.DataBrige.K3Cloud
Imports Mono.Data.Sqlite
Imports Xunit

'执行计划插件的测试：经 Executor.Run，连同 Kingdee 宿主替身（SQLite 账套）与 DataBridge 服务替身（测试在 127.0.0.1 上启动）。
Public Class ExecutorTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance of this class for every test, so each test gets its own temporary
    ''' folder and fresh source and target files.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly Source As String = Path.Combine(Dir, "source.db")
    Private ReadOnly Target As String = Path.Combine(Dir, "target.db")
    ''' <summary>
    ''' Server output lines arrive here from the process's output event on another thread, so the
    ''' handler and Logged both lock on this list.
    ''' </summary>
    Private ReadOnly Log As New List(Of String)
    Private Server As Process
    Private Port As Integer
    Private Const Login As String = ";U=demo;P=E10ADC3949BA59ABBE56E057F20F883E;I=P001"

    ''' <summary>
    ''' The source account database has tables with an INTEGER PRIMARY KEY and tables with neither a
    ''' row id nor a timestamp (T_BD_STOCK, T_SAL_UNIT). It also has empty tables and FMODIFYTS
    ''' timestamp columns that start null. The stubs' StampRowVersions adds triggers to those
    ''' columns and stamps them once the plugin's SQL reaches the system catalog or alters a table.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Dir)
        Sql(Source, "CREATE TABLE T_BD_MATERIAL (FMATERIALID INTEGER PRIMARY KEY, FNUMBER nvarchar(50), FPRICE decimal(18,4), FMODIFYTS timestamp);
INSERT INTO T_BD_MATERIAL (FNUMBER, FPRICE) VALUES ('M1',1.5),('M2',0.8),('M3',0.2);
CREATE TABLE T_BD_STOCK (FNUMBER nvarchar(20), FNAME nvarchar(50));
INSERT INTO T_BD_STOCK VALUES ('S1','原料仓'),('S2','成品仓');
CREATE TABLE T_BD_MATERIAL_L (FID int);
CREATE TABLE T_BD_DEPT (FID int);
CREATE TABLE T_SAL_ORDER (FID int NOT NULL PRIMARY KEY, FAMOUNT numeric(18,2), FMODIFYTS timestamp);
INSERT INTO T_SAL_ORDER (FID, FAMOUNT) VALUES (1,100),(2,250.5);
CREATE TABLE T_SAL_UNIT (FNAME nvarchar(20));
INSERT INTO T_SAL_UNIT VALUES ('个');
CREATE TABLE T_STK_INVENTORY (FID INTEGER PRIMARY KEY, FQTY int, FMODIFYTS timestamp);
INSERT INTO T_STK_INVENTORY (FQTY) VALUES (10),(20);")
    End Sub

    '以发布的数据文件的副本启动服务替身，目标库指向本测试的文件
    Private Sub StartServer(configure As Action(Of DataSet))
        ' The published DataBridge.xml next to the test binaries is only read; each test edits a
        ' DataSet copy, and only the copy in Dir is written.
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBridge.xml"))
        ' Only the first project row is pointed at this test's target file; configure may then
        ' change schemes and other settings before the copy is saved.
        ds.Tables("T_Project").Rows(0)("FConnectionStringTo") = Target
        configure(ds)
        ' WriteSchema stores the column types with the data, so the typed columns survive the
        ' round trip through data.xml.
        ds.WriteXml(Path.Combine(Dir, "data.xml"), XmlWriteMode.WriteSchema)
        ' Listening on port 0 lets the operating system pick a free loopback port; the listener is
        ' stopped at once so the server can bind that port.
        Dim aaListener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        aaListener.Start()
        Port = CType(aaListener.LocalEndpoint, Net.IPEndPoint).Port
        aaListener.Stop()
        Dim aaInfo As New ProcessStartInfo("mono", String.Format("""{0}"" 127.0.0.1 {1} ""{2}""", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataBridge.exe"), Port, Path.Combine(Dir, "data.xml"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Server = Process.Start(aaInfo)
        ' A null Data marks the end of the output stream and is not logged.
        AddHandler Server.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock Log : Log.Add(e.Data) : End SyncLock
        Server.BeginOutputReadLine()
        ' The first output line is taken as the sign that the server is ready; the loop also ends
        ' if the process has already exited.
        Do Until Log.Count > 0 OrElse Server.HasExited
            Threading.Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Keeps only the schemes whose FSchemeID is listed, so with no ids every scheme is deleted.
    ''' Select() returns an array, so deleting rows inside the loop is allowed.
    ''' </summary>
    Private Sub Schemes(ds As DataSet, ParamArray ids() As String)
        For Each aaRow As DataRow In ds.Tables("T_Scheme").Select()
            If Not ids.Contains(aaRow("FSchemeID").ToString) Then aaRow.Delete()
        Next
    End Sub

    Private Sub Run(Optional parameters As String = Nothing)
        Dim ctx As New Kingdee.BOS.Context With {.DatabaseFile = Source}
        Call New Executor().Run(ctx, New Kingdee.BOS.Core.Schedule With {.ParameterFormId = If(parameters, "S=127.0.0.1:" & Port & Login)})
    End Sub

    ''' <summary>
    ''' Counts matching lines rather than testing for presence, so a test can check how many runs
    ''' logged a message, e.g. 2 for two completed runs.
    ''' </summary>
    Private Function Logged(text As String) As Integer
        SyncLock Log
            Return Log.Where(Function(x) x.Contains(text)).Count
        End SyncLock
    End Function

    ''' <summary>
    ''' The whole script goes to one ExecuteNonQuery, straight on the file, without the stubs' busy
    ''' timeout or transaction.
    ''' </summary>
    Private Shared Sub Sql(file As String, text As String)
        Using aaConn As New SqliteConnection("Data Source=" & file), aaCommand As New SqliteCommand(text, aaConn)
            aaConn.Open()
            aaCommand.ExecuteNonQuery()
        End Using
    End Sub

    '数据压缩后恰为一个发送块（1 MB）的表：同 SendByteData 序列化、压缩整表数据，二分查找二进制列的长度
    Private Sub TableOfOneBlock(table As String)
        ' The table gets one row with an empty blob; aaSize below rewrites only FDATA.
        Sql(Source, String.Format("CREATE TABLE {0} (FID int NOT NULL PRIMARY KEY, FDATA image); INSERT INTO {0} VALUES (1, x'')", table))
        ' The 1 MB of random bytes hardly compresses, so the compressed size grows with the number
        ' of bytes kept. The fixed seed makes every run find the same length.
        Dim aaBytes(1048575) As Byte
        Call New Random(7).NextBytes(aaBytes)
        Dim aaSize As Func(Of Integer, Integer) =
            Function(n)
                Using aaConn As New SqliteConnection("Data Source=" & Source), aaCommand As New SqliteCommand("UPDATE " & table & " SET FDATA=@p", aaConn)
                    aaConn.Open()
                    aaCommand.Parameters.AddWithValue("@p", aaBytes.Take(n).ToArray())
                    aaCommand.ExecuteNonQuery()
                End Using
                Dim ds As DataSet = Kingdee.BOS.App.Data.DBUtils.ExecuteDataSet(New Kingdee.BOS.Context With {.DatabaseFile = Source}, "/*dialect*/ Select t.[FID],t.[FDATA] From " & table & " as t WITH(NOLOCK)")
                ds.RemotingFormat = SerializationFormat.Binary
                Using ms As New MemoryStream
                    Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(ms, ds)
                    Return Fenvitec.BOS35.Compressor.MyZip.ByteCompress(ms.ToArray).Length
                End Using
            End Function
        ' Binary search for the smallest n in [1040000, 1048576] whose compressed size reaches
        ' 1048576. Below that size, low moves past middle; otherwise high drops to middle. This
        ' relies on the size growing with n.
        Dim aaLow As Integer = 1040000, aaHigh As Integer = aaBytes.Length
        Do While aaLow < aaHigh
            Dim aaMiddle As Integer = (aaLow + aaHigh) \ 2
            If aaSize(aaMiddle) < 1048576 Then aaLow = aaMiddle + 1 Else aaHigh = aaMiddle
        Loop
        ' The search only finds the first length at or above 1 MB, so this checks that the
        ' compressed size lands exactly on 1048576 bytes.
        Assert.Equal(1048576, aaSize(aaLow))
    End Sub

    ''' <summary>
    ''' Values are joined with '|' and rows with ';', so rows S1,1 and S2,2 give "S1|1;S2|2". No
    ''' rows give an empty string, and a null value gives an empty field.
    ''' </summary>
    Private Shared Function Rows(file As String, query As String) As String
        Dim aaRows As New List(Of String)
        Using aaConn As New SqliteConnection("Data Source=" & file), aaCommand As New SqliteCommand(query, aaConn)
            aaConn.Open()
            Using aaReader As SqliteDataReader = aaCommand.ExecuteReader()
                While aaReader.Read()
                    Dim aaValues(aaReader.FieldCount - 1) As Object
                    aaReader.GetValues(aaValues)
                    aaRows.Add(String.Join("|", aaValues))
                End While
            End Using
        End Using
        Return String.Join(";", aaRows)
    End Function

    <Fact>
    Public Sub IncrementalSchemeCopiesChangesAndDeletes()
        ' Only scheme 1 runs. Its first table rule is switched to T_BD_DEPT with sync type 0, so
        ' that table must not be copied.
        StartServer(Sub(ds)
                        Schemes(ds, "1")
                        ds.Tables("T_TableSynchroType").Rows(0)("FTableName") = "T_BD_DEPT"
                        ds.Tables("T_TableSynchroType").Rows(0)("FSynchroType") = 0
                    End Sub)
        Run()
        Assert.Equal("1|M1|1.5;2|M2|0.8;3|M3|0.2", Rows(Target, "Select FMATERIALID,FNUMBER,FPRICE From T_BD_MATERIAL"))
        '无行标识、无时间戳的表：源表加上 FSynchroID 与 FTimeStamp
        Assert.Equal("S1|1;S2|2", Rows(Target, "Select FNUMBER,FSynchroID From T_BD_STOCK"))
        Assert.Equal("S1|1;S2|2", Rows(Source, "Select FNUMBER,FSynchroID From T_BD_STOCK Where FTimeStamp>0"))
        '排除的表与同步类型为 0 的表不同步
        Assert.Equal("T_BD_MATERIAL;T_BD_STOCK", Rows(Target, "Select name From sqlite_master Where type='table' Order By name"))

        ' In the second round the timestamped material table gets an update, an insert and a
        ' delete. T_BD_STOCK gets a new row; the first run added FSynchroID and FTimeStamp to it.
        Sql(Source, "UPDATE T_BD_MATERIAL SET FPRICE=0.9 WHERE FNUMBER='M2'; INSERT INTO T_BD_MATERIAL (FNUMBER, FPRICE) VALUES ('M4',2); DELETE FROM T_BD_MATERIAL WHERE FNUMBER='M1'; INSERT INTO T_BD_STOCK (FNUMBER, FNAME) VALUES ('S3','退货仓');")
        ' S1 is removed only from the target, so it can come back only through the row-count
        ' correction.
        Sql(Target, "DELETE FROM T_BD_STOCK WHERE FNUMBER='S1'")
        Run()
        Assert.Equal("2|M2|0.9;3|M3|0.2;4|M4|2", Rows(Target, "Select FMATERIALID,FNUMBER,FPRICE From T_BD_MATERIAL Order By 1"))
        '目标表丢失的行由行数校正补回
        Assert.Equal("S1|1;S2|2;S3|3", Rows(Target, "Select FNUMBER,FSynchroID From T_BD_STOCK Order By 2"))
        Assert.Equal(1, Logged("表[T_BD_MATERIAL]删除了[1]条数据"))
        ' Two runs give two normal-exit lines.
        Assert.Equal(2, Logged("正常退出同步项目"))
        '临时表（含行数校正的）用后删除
        Assert.Equal("", Rows(Source, "Select name From sqlite_master Where name Like 'TMP%'"))
    End Sub

    <Fact>
    Public Sub WholeSchemeCopiesOnlyChangedDataAndRebuildSchemeRunsOnce()
        StartServer(Sub(ds)
                        ' Schemes 2 and 3 run; scheme 2 is widened to the T_SAL_% pattern, which
                        ' also takes the T_SAL_BLOB table made below.
                        Schemes(ds, "2", "3")
                        ds.Tables("T_Scheme").Select("FSchemeID='2'")(0)("FTableNames") = "T_SAL_%"
                    End Sub)
        ' The blob table's data compresses to exactly one 1 MB block, which tests the block
        ' boundary; its blob length is compared between source and target below.
        TableOfOneBlock("T_SAL_BLOB")
        Run()
        ' FMODIFYTS>0 gives 1 when the copied stamp is a positive value.
        Assert.Equal("1|100|1;2|250.5|1", Rows(Target, "Select FID,FAMOUNT,FMODIFYTS>0 From T_SAL_ORDER"))
        'numeric 的长度取精度
        Assert.Equal("NUMERIC(18,2)", Rows(Target, "Select type From pragma_table_info('T_SAL_ORDER') Where name='FAMOUNT'"))
        Assert.Equal(Rows(Source, "Select FID,length(FDATA) From T_SAL_BLOB"), Rows(Target, "Select FID,length(FDATA) From T_SAL_BLOB"))
        Assert.Equal("个", Rows(Target, "Select * From T_SAL_UNIT"))
        Assert.Equal("1|10;2|20", Rows(Target, "Select FID,FQTY From T_STK_INVENTORY"))

        ' Only T_SAL_ORDER changes and T_STK_INVENTORY gets one more row; the log counts below
        ' show which tables were cleared and reloaded across both runs.
        Sql(Source, "UPDATE T_SAL_ORDER SET FAMOUNT=99 WHERE FID=1; INSERT INTO T_STK_INVENTORY (FQTY) VALUES (30);")
        Run()
        Assert.Equal("1|99;2|250.5", Rows(Target, "Select FID,FAMOUNT From T_SAL_ORDER"))
        ' T_SAL_ORDER is cleared in both runs because its data changed, while T_SAL_UNIT and
        ' T_STK_INVENTORY are cleared only in the first run.
        Assert.Equal(2, Logged("已清空目标表：[T_SAL_ORDER]"))
        '未变的数据不再发送；重建方案之后按增量同步
        Assert.Equal(1, Logged("已清空目标表：[T_SAL_UNIT]"))
        Assert.Equal(1, Logged("已清空目标表：[T_STK_INVENTORY]"))
        Assert.Equal("1|10;2|20;3|30", Rows(Target, "Select FID,FQTY From T_STK_INVENTORY"))
    End Sub

    <Fact>
    Public Sub RunStopsOnMissingParameterOrWrongLogin()
        For Each aaCase As String() In {({"U=a;P=b;I=c", "[S]"}), ({"S=x，P=b；I=c", "[U]"}), ({"S=x,U=a,I=c", "[P]"}), ({"S=x;U=a;P=b", "[I]"})}
            Assert.Contains(aaCase(1), Assert.ThrowsAny(Of Exception)(Sub() Run(aaCase(0))).Message)
        Next
        ' With every scheme removed, only the login is exercised, and a wrong P must give an error
        ' that mentions 密码.
        StartServer(Sub(ds) Schemes(ds))
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Run("S=127.0.0.1:" & Port & ";U=demo;P=wrong;I=P001"))
        Assert.Contains("密码", ex.Message)
    End Sub

    <Fact>
    Public Sub InactiveProjectStopsTheRunAndMailsTheMessage()
        ' The project is disabled with error mail switched on. The run must log the stop message
        ' and a mail line, still end normally, and copy no rows.
        StartServer(Sub(ds)
                        Schemes(ds, "1")
                        ds.Tables("T_Project").Rows(0)("FIsActive") = 0
                        ds.Tables("T_Project").Rows(0)("FErrorSendMail") = 1
                    End Sub)
        Run()
        Assert.Equal(1, Logged("[1] 同步项目[1]已停用！"))
        Assert.Equal(1, Logged("[邮件] 收件人：admin@example.com"))
        Assert.Equal(1, Logged("正常退出同步项目"))
        Assert.Equal("", Rows(Target, "Select * From T_BD_MATERIAL"))
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test; Server stays Nothing in tests that never start one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Server IsNot Nothing Then Server.Kill()
    End Sub
End Class
