'替身（stand-in）：DataBridgeSynchronizer 服务的替身。目标库为 SQLite 文件：ConnectionStringTo 即其路径（相对路径按服务的当前目录）。
'方法名与参数名同生成的代理（DataBridgeSynchronizer/Reference.vb）。数据按会话分块传来，压缩的 BinaryFormatter DataSet。
Imports System.Runtime.Serialization.Formatters.Binary
Imports Fenvitec.BOS35.Compressor
Imports Fenvitec.BOS35.Translator
Imports Mono.Data.Sqlite

Public Class Synchronizer
    Private Shared ReadOnly Sessions As New Dictionary(Of String, List(Of Byte()))

    '删除数据文件中过期的日志：错误（级别 1）保留 ErrLogDays 天，其余 LogDays 天
    Public Shared Function DeleteLog(ProjectID As String, ConnectionStringTo As String, LogDays As Integer, ErrLogDays As Integer) As String
        For Each r As DataRow In Find("T_Log")
            If CDate(r("FTime")) < Now.AddDays(-If(Val(r("FLevel").ToString) <= 1, ErrLogDays, LogDays)) Then Store.Tables("T_Log").Rows.Remove(r)
        Next
        Save()
        Return Ret(1, "")
    End Function

    Public Shared Function CheckTableExists(ProjectID As String, ConnectionStringTo As String, TableName As String) As String
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            If CLng(Exec(cn, "SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name=@p0", TableName)) > 0 Then Return Ret(1, "")
        End Using
        Return Ret(0, String.Format("目标表[{0}]不存在！", TableName))
    End Function

    '按 ConvertFielType 给出的字段重建目标表，行标识字段为主键
    Public Shared Function CreateTable(ProjectID As String, ConnectionStringTo As String, TableName As String, dsFrom As DataSet, IsSynchroIndexes As Boolean, TableSynchroType As Integer, RowTagFieldName As String, TimeStampFileName As String) As String
        Dim cols As New List(Of String)
        For Each f As DataRow In dsFrom.Tables(0).Rows
            Dim name As String = f("FFieldName").ToString
            cols.Add(Q(name) & " " & f("FFieldType").ToString & If(name.Equals(RowTagFieldName, StringComparison.OrdinalIgnoreCase), " PRIMARY KEY", ""))
        Next
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            Exec(cn, "DROP TABLE IF EXISTS " & Q(TableName))
            Exec(cn, String.Format("CREATE TABLE {0} ({1})", Q(TableName), String.Join(",", cols)))
        End Using
        Return Ret(1, "")
    End Function

    '重建目标表的索引（来源的主键已是目标表主键时跳过）
    Public Shared Function CheckIndexes(ProjectID As String, ConnectionStringTo As String, TableName As String, dsFrom As DataSet) As String
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            Dim pk As List(Of String) = Query(cn, "PRAGMA table_info(" & Q(TableName) & ")").Select("pk>0", "pk").Select(Function(r) r("name").ToString.ToUpper).ToList
            For Each r As DataRow In Query(cn, "PRAGMA index_list(" & Q(TableName) & ")").Select("origin='c'")
                Exec(cn, "DROP INDEX " & Q(r("name").ToString))
            Next
            For Each i As DataRow In dsFrom.Tables("Table_Indexes").Rows
                Dim fields() As DataRow = dsFrom.Tables("Index_Fields").Select("FIndexID=" & i("FIndexID").ToString, "FIndex_Column_ID")
                If Flag(i("FIsPrimaryKey")) AndAlso fields.Select(Function(f) f("FFieldName").ToString.ToUpper).SequenceEqual(pk) Then Continue For
                Exec(cn, String.Format("CREATE {0}INDEX {1} ON {2} ({3})",
                                       If(Flag(i("FIsUnique")), "UNIQUE ", ""),
                                       Q(TableName & "_" & i("FIndexName").ToString),
                                       Q(TableName),
                                       String.Join(",", fields.Select(Function(f) Q(f("FFieldName").ToString) & If(Flag(f("FIsDesc")), " DESC", "")))))
            Next
        End Using
        Return Ret(1, "")
    End Function

    '按序收下一个会话的数据块
    Public Shared Function SendByteData(SessionID As String, Data As Byte()) As String
        If Not Sessions.ContainsKey(SessionID) Then Sessions(SessionID) = New List(Of Byte())
        Sessions(SessionID).Add(Data)
        Return Ret(1, "")
    End Function

    '写入会话的数据：有行标识时按行标识替换，否则直接插入
    Public Shared Function SynchroDataByByte(ProjectID As String, ConnectionStringTo As String, TableName As String, RowTagField As String, SessionID As String) As String
        Dim t As DataTable = TakeSession(SessionID)
        If t Is Nothing Then Return Ret(1, "0")
        Dim insert As String = String.Format("INSERT INTO {0} ({1}) VALUES ({2})", Q(TableName),
                                             String.Join(",", t.Columns.Cast(Of DataColumn).Select(Function(c) Q(c.ColumnName))),
                                             String.Join(",", Enumerable.Range(0, t.Columns.Count).Select(Function(i) "@p" & i)))
        Using cn As SqliteConnection = Open(ConnectionStringTo), tr As SqliteTransaction = cn.BeginTransaction
            For Each r As DataRow In t.Rows
                If RowTagField <> "" Then Exec(cn, String.Format("DELETE FROM {0} WHERE {1}=@p0", Q(TableName), Q(RowTagField)), r(RowTagField))
                Exec(cn, insert, r.ItemArray)
            Next
            tr.Commit()
        End Using
        Return Ret(1, t.Rows.Count.ToString)
    End Function

    '删除会话所列行标识（第一列）的行
    Public Shared Function DeleteDataByByte(ProjectID As String, ConnectionStringTo As String, TableName As String, RowTagField As String, SessionID As String) As String
        Dim t As DataTable = TakeSession(SessionID)
        If t Is Nothing Then Return Ret(1, "0")
        Using cn As SqliteConnection = Open(ConnectionStringTo), tr As SqliteTransaction = cn.BeginTransaction
            For Each r As DataRow In t.Rows
                Exec(cn, String.Format("DELETE FROM {0} WHERE {1}=@p0", Q(TableName), Q(RowTagField)), r(0))
            Next
            tr.Commit()
        End Using
        Return Ret(1, t.Rows.Count.ToString)
    End Function

    Public Shared Function TruncateTable(ProjectID As String, ConnectionStringTo As String, TableName As String) As String
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            Exec(cn, "DELETE FROM " & Q(TableName))
        End Using
        Return Ret(1, "")
    End Function

    '目标表行数减去来源行数
    Public Shared Function CheckTableDataRows(ProjectID As String, ConnectionStringTo As String, TableName As String, SourceDataRows As Long) As String
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            Return Ret(1, (CLng(Exec(cn, "SELECT COUNT(*) FROM " & Q(TableName))) - SourceDataRows).ToString)
        End Using
    End Function

    '会话所列的来源行标识中，目标表缺少的那些（DataSet XML，没有则为空）
    Public Shared Function CheckDataByByte(ProjectID As String, ConnectionStringTo As String, TableName As String, RowTagField As String, SessionID As String) As String
        Dim t As DataTable = TakeSession(SessionID)
        If t Is Nothing Then Return Ret(1, "")
        Dim lack As New DataSet
        lack.Tables.Add(t.Clone)
        Using cn As SqliteConnection = Open(ConnectionStringTo)
            For Each r As DataRow In t.Rows
                If CLng(Exec(cn, String.Format("SELECT COUNT(*) FROM {0} WHERE {1}=@p0", Q(TableName), Q(RowTagField)), r(0))) = 0 Then lack.Tables(0).ImportRow(r)
            Next
        End Using
        Return Ret(1, If(lack.Tables(0).Rows.Count = 0, "", XmlDataset.ToXml(lack)))
    End Function

    '取出会话：合并数据块、解压，BinaryFormatter 还原 DataSet 的第一个表
    Private Shared Function TakeSession(sessionID As String) As DataTable
        Dim blocks As List(Of Byte()) = Nothing
        If Not Sessions.TryGetValue(sessionID, blocks) Then Return Nothing
        Sessions.Remove(sessionID)
        Using ms As New IO.MemoryStream(MyZip.ByteDepress(blocks.SelectMany(Function(b) b).ToArray))
            Return CType(New BinaryFormatter().Deserialize(ms), DataSet).Tables(0)
        End Using
    End Function

    Private Shared Function Open(connectionStringTo As String) As SqliteConnection
        Dim cn As New SqliteConnection("Data Source=" & IO.Path.GetFullPath(connectionStringTo))
        cn.Open()
        Return cn
    End Function

    '执行 SQL，值作参数 @p0、@p1…
    Private Shared Function Exec(cn As SqliteConnection, sql As String, ParamArray values() As Object) As Object
        Using cmd As New SqliteCommand(sql, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(TypeOf values(i) Is Guid, values(i).ToString, values(i)))
            Next
            Return cmd.ExecuteScalar
        End Using
    End Function

    Private Shared Function Query(cn As SqliteConnection, sql As String) As DataTable
        Dim t As New DataTable
        Using da As New SqliteDataAdapter(sql, cn)
            da.Fill(t)
        End Using
        Return t
    End Function

    Private Shared Function Q(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function
End Class
