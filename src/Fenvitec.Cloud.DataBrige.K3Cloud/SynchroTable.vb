' Copies one source table into a target database, either as a whole snapshot compared by MD5 or
' incrementally by a timestamp column. Row data always follows the same path: it is read with
' dialect SQL through Executor, serialized and compressed by SendByteData into blocks that share a
' session GUID, and then SynchroData asks Synchronizer to apply that session to the target table,
' keyed by the row-tag column. The incremental path works in stages. It first stages changed row
' tags in a temporary table, then pages through that table by row index, storing the page's
' highest timestamp after each page. It records synced tags in a per-type tag table, which
' DeleteData later uses to find deleted rows, and finally compares row counts and repairs any
' gaps. MaxTimeStamp is shared state that SynchroDataByAdd sets and that the count check and the
' repair then read, so those two must run after staging.
Imports Fenvitec.BOS35

Public Class SynchroTable
    ''' <summary>
    ''' Passed to Certificater for the field list and the timestamp update, while TableName is
    ''' spliced unquoted into every SQL statement and sent to the target as the table name.
    ''' </summary>
    Private ReadOnly TableID As String
    Private ReadOnly TableName As String
    ''' <summary>
    ''' Column that identifies a row; it joins the source to the staging and tag tables and is the
    ''' key the target uses when applying, checking or deleting rows.
    ''' </summary>
    Private ReadOnly RowTagFieldName As String
    ''' <summary>
    ''' SQL type name that picks which SynchroDatabase_TableRowTag_ table holds this table's tags
    ''' and sets the type of that table's FFieldName column.
    ''' </summary>
    Private ReadOnly RowTagFieldType As String
    Private ReadOnly TimeStampFieldName As String
    ''' <summary>
    ''' SynchroDataByAdd treats any value above 1 as a rebuild: it clears the target and restarts
    ''' from timestamp 0.
    ''' </summary>
    Private ReadOnly SynchroType As Integer '1增量同步，2全量同步，3全部重建
    ''' <summary>
    ''' Number of staged rows per page; it must be above zero for the page arithmetic in
    ''' SynchroDataByAdd and GetWhereSql.
    ''' </summary>
    Private ReadOnly PageSize As Integer
    ''' <summary>
    ''' Exclusive lower bound: only source rows whose timestamp converts to a bigint greater than
    ''' this value are staged.
    ''' </summary>
    Private LastTimeStamp As Long
    ''' <summary>
    ''' Assigned only in SynchroDataByAdd from the staged rows, and used as the inclusive upper
    ''' bound by Check2TableDataRows and SetRightToTableData.
    ''' </summary>
    Private MaxTimeStamp As Long
    Public Sub New(
                   tableID As String,
                   tableName As String,
                   rowTagFieldName As String,
                   rowTagFieldType As String,
                   timeStampFieldName As String,
                   lastTimeStamp As Long,
                   pageSize As Integer,
                   synchroType As Integer
                   )
        Me.TableID = tableID
        Me.TableName = tableName
        Me.RowTagFieldName = rowTagFieldName
        Me.RowTagFieldType = rowTagFieldType
        Me.TimeStampFieldName = timeStampFieldName
        Me.LastTimeStamp = lastTimeStamp
        Me.PageSize = pageSize
        Me.SynchroType = synchroType
    End Sub
    '获取源表的所有数据
    Private Function GetFromTableAllData() As DataSet
        Dim sb As New Text.StringBuilder
        Try
            '获取所有字段
            sb.Append("/*dialect*/ Select ")
            ' The field list is fetched again on each call, and FFieldType is compared
            ' case-insensitively against TIMESTAMP.
            Dim dsFields As DataSet = Me.GetSynchroTable_Fields()
            If dsFields.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To dsFields.Tables(0).Rows.Count - 1
                    Dim drField As DataRow = dsFields.Tables(0).Rows(i)
                    If i > 0 Then sb.Append(",")
                    If drField.Item("FFieldType").ToString.ToUpper <> "TimeStamp".ToUpper Then
                        sb.AppendFormat("t.{0}", QuoteName(drField.Item("FFieldName").ToString))
                    Else
                        ' A SQL Server timestamp column is binary, so it is converted to bigint
                        ' under its own name; the column name stays as the target expects and the
                        ' value becomes a number.
                        sb.AppendFormat("convert(bigint ,t.{0}) as {0}", QuoteName(drField.Item("FFieldName").ToString))
                    End If
                Next
                ' NOLOCK reads without shared locks, so the snapshot can include rows from
                ' uncommitted transactions.
                sb.AppendFormat(" From {0} as t WITH(NOLOCK)", Me.TableName)
            End If
            Return Executor.ExecuteDataSet(sb.ToString)
        Catch ex As Exception
            Throw
        End Try
    End Function
    '全量同步单据
    Public Sub SynchroDataByWhole()
        Try
            Dim sw As New Stopwatch
            sw.Start()
            ' The stored hash comes from the target side; any GetReturn result other than 1 throws
            ' inside GetToTableDatasMD5.
            Dim OldDataMD5 As String = Me.GetToTableDatasMD5() '获取目标表数据MD5
            Dim dsNewData As DataSet = Me.GetFromTableAllData() '获取源表的所有数据
            Dim sNewData As String = Translator.XmlDataset.ToXml(dsNewData, XmlWriteMode.IgnoreSchema) '获取源表数据XML
            Dim NewDataMD5 As String = Encryption.MD5.Encrypt(sNewData) '获取源表数据XML的MD5
            ' The XML is written without schema, and the hex digests are compared
            ' case-insensitively; when they match, nothing is cleared or sent and only the timing
            ' is logged.
            If OldDataMD5.ToUpper <> NewDataMD5.ToUpper Then '新旧数据不一样才同步
                ' The table is cleared before sending, so after SynchroData the target holds
                ' exactly the new snapshot.
                Me.TruncateTable() '清空目标表的所有数据
                WriteLog(String.Format("已清空目标表：[{0}]的数据", Me.TableName), 2)
                Dim DataSessionID As String = Guid.NewGuid.ToString
                Me.SendByteData(DataSessionID, dsNewData)
                Me.SynchroData(DataSessionID) '同步数据到目标表
                ' The hash is stored only after SynchroData has returned without throwing.
                Me.SetToTableDatasMD5(NewDataMD5) '设置目标表的DatasMD5
            End If
            Dim msg3 As String = String.Format("全量同步表：[{0}]的{1}行数据，用时{2}秒",
                                               Me.TableName,
                                               dsNewData.Tables(0).Rows.Count,
                                               Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '自动增量同步单据
    Public Sub SynchroDataByAdd()
        ' The name is "TMP_" plus 32 hex digits with the hyphens removed, which makes it a plain
        ' identifier; it is declared outside the Try so the Catch can drop it.
        Dim TMPTempTable As String = "TMP_" & Guid.NewGuid.ToString.Replace("-", "")
        Try
            Dim sw As New Stopwatch
            sw.Start()
            ' The tag table must exist before DeleteData reads it and WriteRowTagToRowTagTable
            ' inserts into it.
            Me.CheckRowTagFieldTypeTable(Me.RowTagFieldType) '检查标识字段类型
            If SynchroType > 1 Then
                ' On a rebuild, the reset to 0 stages every row up to the cap, and DeleteData is
                ' skipped because the target is empty anyway.
                Me.TruncateTable()
                Me.LastTimeStamp = 0
                WriteLog(String.Format("已清空目标表：[{0}]的数据", Me.TableName), 2)
            Else
                ' In incremental mode, deletions are applied before the new rows are staged.
                Me.DeleteData() '检查并删除数据
            End If
            Me.WriteRowTagToTempTable(TMPTempTable) '将来源表需要同步的关键数据写入临时表
            ' Count and Max are read from the staging table, so MaxTimeStamp reflects exactly what
            ' this run staged.
            Dim strSelectCount As String = "/*dialect*/ Select Count(*) as FCount,Convert(bigint,Max(FTimeStamp)) as FMaxTimeStamp From {0}" 'mssql,kingbase
            Dim dsCount As DataSet = Executor.ExecuteDataSet(String.Format(strSelectCount, TMPTempTable))
            Dim RowsCount As Long = Val(dsCount.Tables(0).Rows(0).Item("FCount").ToString)
            Me.MaxTimeStamp = Val(dsCount.Tables(0).Rows(0).Item("FMaxTimeStamp").ToString)
            Dim intPageCount As Integer = 0
            If RowsCount > 0 Then
                ' The division yields a Double that Ceiling rounds up; for example, 1201 rows with
                ' PageSize 500 give 3 pages, the last holding 201 rows.
                intPageCount = Math.Ceiling(RowsCount / Me.PageSize)
                WriteLog(String.Format("表[{0}]共[{1}]页数据需要同步", Me.TableName, intPageCount), 2)
                '查询应用表数据sql
                Dim strSelectSql As String = Me.GetSelectSql(TMPTempTable)
                For i As Integer = 1 To intPageCount
                    ' The status is checked before pages 1, 6, 11 and so on; when IsEnd is set,
                    ' the remaining pages are skipped, but Check2TableDataRows still runs.
                    If (i - 1) Mod 5 = 0 Then
                        CheckProjectStatus()
                        If IsEnd Then
                            Exit For
                        End If
                    End If
                    WriteLog(String.Format("正在同步表[{0}]的第{1}/{2}页数据...", Me.TableName, i, intPageCount), 2)
                    ' Each page is written and its timestamp stored before its tags are recorded,
                    ' so a failure in SynchroTablePageData leaves that page's tags unrecorded.
                    Dim strWhereSql As String = Me.GetWhereSql(i) '获取分页数据过滤条件sql
                    Me.SynchroTablePageData(i, strSelectSql, strWhereSql) '同步第i页数据
                    Me.WriteRowTagToRowTagTable(TMPTempTable, strWhereSql) '记录来源表已同步的行标识
                Next
                Me.Check2TableDataRows(strSelectSql, TMPTempTable) '对比2边数据行数
            End If
            ' The staging table is dropped here on success, and by the Catch on failure.
            Me.DropTempTable(TMPTempTable)
            Dim msg3 As String = String.Format("增量同步：[{0}]的{1}页共{2}数据，用时{3}秒",
                                               Me.TableName,
                                               intPageCount,
                                               RowsCount,
                                               Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            '出错时同样删除临时表
            Me.DropTempTable(TMPTempTable)
            Throw
        End Try
    End Sub
    '同步分页数据到目标表
    Private Sub SynchroTablePageData(Page As Integer, SelectSql As String, WhereSql As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            ' SelectSql ends with a line break and has no Where clause of its own, so the page
            ' filter from GetWhereSql can be appended directly.
            Dim strSql As String = SelectSql & WhereSql & " Order by v.FRowIndex "
            Dim PageData As DataSet = Me.ReadFromTablePageData(Page, strSql) '获取源表指定页的数据
            Dim DataSessionID As String = Guid.NewGuid.ToString
            Me.SendByteData(DataSessionID, PageData) '传送数据到目标表
            Me.SynchroData(DataSessionID) '同步数据到目标表
            ' DataTable.Compute reads the column named TimeStampFieldName, which in GetSelectSql
            ' is the staged bigint aliased with the TimeStamp-typed field's name; the two names
            ' must match.
            Dim MaxPageTimeStamp As Long = Val(PageData.Tables(0).Compute(String.Format("Max({0})", Me.TimeStampFieldName), "").ToString) '获取本页的最大时间戳
            ' The timestamp is stored only after SynchroData succeeds, and because pages follow
            ' timestamp order, each page's maximum is at least the previous page's.
            Me.UpdateToTableTimeStamp(Page, MaxPageTimeStamp) '设置目标表的最大时间戳
            Dim msg3 As String = String.Format("同步表：[{0}]的第{1}页共{2}行数据，用时{3}秒",
                                               Me.TableName,
                                               Page,
                                               PageData.Tables(0).Rows.Count,
                                               Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '读取来源表分页数据
    Private Function ReadFromTablePageData(Page As Integer, sql As String) As DataSet
        Try
            Dim sw As New Stopwatch
            sw.Start()
            ' The sql already carries the page filter and the ordering built in
            ' SynchroTablePageData.
            Dim dsData As DataSet = Executor.ExecuteDataSet(sql)
            Dim msg3 As String = String.Format("读取来源表：[{0}]的第{1}共{2}行数据，用时{3}秒",
                                               Me.TableName,
                                               Page,
                                               dsData.Tables(0).Rows.Count,
                                               Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
            Return dsData
        Catch ex As Exception
            Throw
        End Try
    End Function
    '获取来源表数据查询语句
    Private Function GetSelectSql(TempTable As String) As String
        Try
            '获取所有字段
            Dim sb As New Text.StringBuilder
            sb.Append("/*dialect*/ Select ")
            ' Unlike GetFromTableAllData, an empty field list here raises an exception instead of
            ' producing a statement.
            Dim dsFields As DataSet = Me.GetSynchroTable_Fields()
            If dsFields.Tables(0).Rows.Count > 0 Then
                For i As Integer = 0 To dsFields.Tables(0).Rows.Count - 1
                    Dim drField As DataRow = dsFields.Tables(0).Rows(i)
                    If i > 0 Then sb.Append(",")
                    If drField.Item("FFieldType").ToString.ToUpper <> "TimeStamp".ToUpper Then
                        sb.AppendFormat("t.{0}", QuoteName(drField.Item("FFieldName").ToString))
                    Else
                        ' This exact text, with no space after the comma, is searched for in
                        ' SetRightToTableData, so changing it breaks that replacement.
                        sb.AppendFormat("convert(bigint,v.FTimeStamp) as {0}", QuoteName(drField.Item("FFieldName").ToString))
                    End If
                Next
                ' The inner join to the staging table v restricts the rows to staged tags, and the
                ' timestamp is taken from v, not t.
                sb.AppendFormat(" From {0} as t WITH(NOLOCK) Inner Join {1} as v On t.{2}=v.FRowTag", Me.TableName, TempTable, Me.RowTagFieldName).AppendLine()
                Return sb.ToString
            Else
                Throw New Exception(String.Format("获取同步表[{0}]字段结构失败！", Me.TableName))
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    '获取来源表数据过滤条件
    Private Function GetWhereSql(Page As Integer) As String
        Try
            ' Row indexes start at 1; for example, Page 3 with PageSize 500 gives rows 1001 to
            ' 1500 inclusive.
            Dim FirstIndex As Integer = (Page - 1) * Me.PageSize + 1
            Dim LastIndex As Integer = Page * Me.PageSize
            ' The text starts with Where, and WriteRowTagToRowTagTable continues it with And, so
            ' it must stay a Where clause.
            Return String.Format("Where v.FRowIndex>={0} And v.FRowIndex<={1}", FirstIndex, LastIndex)
        Catch ex As Exception
            Throw
        End Try
    End Function
    '记录来源表已同步的行标识
    Private Sub WriteRowTagToRowTagTable(TempTable As String, WhereSql As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim strInsertSql As New Text.StringBuilder
            strInsertSql.Append("/*dialect*/")
            strInsertSql.AppendFormat("Insert Into SynchroDatabase_TableRowTag_{0}( FTableName ,FFieldName)", Me.RowTagFieldType).AppendLine()
            ' This is an anti-join: only staged tags on this page that the tag table does not
            ' already hold for this table are inserted, so no duplicates are added.
            strInsertSql.AppendFormat("Select '{0}',v.FRowTag", Me.TableName).AppendLine()
            strInsertSql.AppendFormat("From {0} as v", TempTable).AppendLine()
            strInsertSql.AppendFormat("Left Join SynchroDatabase_TableRowTag_{0} as t On t.FTableName ='{1}' and t.FFieldName=v.FRowTag", Me.RowTagFieldType, Me.TableName).AppendLine()
            strInsertSql.AppendLine(WhereSql)
            strInsertSql.AppendFormat("And t.FFieldName Is Null").AppendLine()
            Executor.Execute(strInsertSql.ToString)
            Dim msg3 As String = String.Format("记录来源表：[{0}]的已同步的行标识，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '对比源表和目标表的数据行数
    Private Sub Check2TableDataRows(SelectSql As String, TempTable As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim strSelectCount As String = "/*dialect*/ Select Count(*) as FCount From {0} WITH(NOLOCK) Where Convert(bigint,{1})<={2}" 'mssql,kingbase
            ' Only source rows with a timestamp up to MaxTimeStamp are counted; a row updated
            ' after staging gets a higher timestamp and drops out of the count.
            strSelectCount = String.Format(strSelectCount, Me.TableName, Me.TimeStampFieldName, Me.MaxTimeStamp)
            Dim dsCount As DataSet = Executor.ExecuteDataSet(strSelectCount)
            Dim RowsCount As Long = Val(dsCount.Tables(0).Rows(0).Item("FCount").ToString)
            ' The target compares its own row count; a GetReturn result of 0 is logged at level 1,
            ' and no repair is attempted.
            Dim ret As String = Synchronizer.CheckTableDataRows(ProjectID, ConnectionStringTo, Me.TableName, RowsCount)
            Dim Msg As String = ""
            If GetReturn(ret, Msg) = 0 Then
                WriteLog(Msg, 1)
            Else
                If Val(Msg) >= 0 Then '目标表行数大于等于时间戳前的源表的行数
                    Msg = String.Format("[{0}]同步后数据行数：一致({1})", Me.TableName, RowsCount)
                    WriteLog(Msg, 2)
                Else '目标表行数小于最大时间戳前的源表的行数
                    ' A negative number in Msg triggers the repair; the count is logged either
                    ' way.
                    Me.SetRightToTableData(SelectSql, TempTable)
                    Msg = String.Format("[{0}]同步后数据行数：({1})", Me.TableName, RowsCount)
                    WriteLog(Msg, 2)
                End If
            End If
            Dim msg3 As String = String.Format("对比表：[{0}]同步后2边的数据行，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '校正目标表数据
    Private Sub SetRightToTableData(SelectSql As String, TempTable As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim strSelect As String = "/*dialect*/ Select {0} From {1} WITH(NOLOCK) Where Convert(bigint,{2})<={3}"
            ' Every source row tag up to MaxTimeStamp is sent, and the target returns XML listing
            ' the rows that differ.
            Dim dsData As DataSet = Executor.ExecuteDataSet(String.Format(strSelect, Me.RowTagFieldName, Me.TableName, Me.TimeStampFieldName, Me.MaxTimeStamp)) '获取源表的所有数据
            If dsData.Tables(0).Rows.Count > 0 Then
                Dim DataSessionID As String = Guid.NewGuid.ToString
                Me.SendByteData(DataSessionID, dsData) '传送源表的所有行标识到目标表
                Dim ret As String = Synchronizer.CheckDataByByte(ProjectID, ConnectionStringTo, Me.TableName, Me.RowTagFieldName, DataSessionID) 'cloud3.0需要调用此方法
                Dim msgCheck As String = ""
                If GetReturn(ret, msgCheck) = 0 Then
                    WriteLog(msgCheck, 1)
                ElseIf msgCheck.Length > 0 Then
                    dsData = BOS35.Translator.XmlDataset.ToDataSet(msgCheck) '不一致的数据行
                    If dsData.Tables(0).Rows.Count > 0 Then
                        Dim strTempTable = "TMP_" & Guid.NewGuid.ToString.Replace("-", "")
                        Dim strSQL As New Text.StringBuilder
                        strSQL.AppendLine("/*dialect*/")
                        ' Select Into with Where 1=2 creates an empty table whose FRowTag has the
                        ' row-tag column's type, and copies no rows.
                        strSQL.AppendFormat("Select {1} as FRowTag Into {2} From {0} Where 1=2", Me.TableName, Me.RowTagFieldName, strTempTable).AppendLine()
                        Executor.Execute(strSQL.ToString)
                        strSQL = New Text.StringBuilder
                        With dsData.Tables(0)
                            For i1 As Integer = 0 To .Rows.Count - 1
                                ' Inserts are batched at 998 rows, staying under SQL Server's
                                ' 1000-row limit for a VALUES list; for example, 2000 tags run as
                                ' batches of 998, 998 and 4.
                                If i1 Mod 998 = 0 Then
                                    If i1 > 0 Then Executor.Execute(strSQL.ToString)
                                    strSQL = New Text.StringBuilder
                                    strSQL.AppendLine("/*dialect*/")
                                    strSQL.AppendFormat("Insert Into {1}({0}) Values", "FRowTag", strTempTable).AppendLine()
                                Else
                                    strSQL.Append(",")
                                End If
                                ' Every tag is written as a quoted literal with its single quotes
                                ' doubled.
                                strSQL.AppendFormat("('{0}')", .Rows(i1)(0).ToString.Replace("'", "''"))
                                If i1 = .Rows.Count - 1 Then Executor.Execute(strSQL.ToString)
                            Next
                        End With
                        ' The repair table has no FTimeStamp column, so the timestamp expression
                        ' is switched to the source table's own column.
                        strSelect = SelectSql.Replace("convert(bigint,v.FTimeStamp)", String.Format("convert(bigint,t.{0})", Me.TimeStampFieldName))
                        ' Swapping the staging table name limits the join to the mismatched tags
                        ' only.
                        strSelect = strSelect.Replace(TempTable, strTempTable)
                        dsData = Executor.ExecuteDataSet(strSelect)
                        Me.DropTempTable(strTempTable)
                        If dsData.Tables(0).Rows.Count > 0 Then
                            DataSessionID = Guid.NewGuid.ToString
                            Me.SendByteData(DataSessionID, dsData)
                            ' Resent rows are applied the same way as page data, but no timestamp
                            ' is stored for them.
                            Me.SynchroData(DataSessionID)
                        End If
                    End If
                End If
            End If
            Dim msg3 As String = String.Format("校正目标表：[{0}]同步后2边的数据行，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '更新目标表的最大时间戳
    Private Sub UpdateToTableTimeStamp(Page As Integer, PageMaxTimeStamp As Long)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            '在目标数据库：更新时间戳最大值
            Dim ret As String = Certificater.UpdateTimeStamp(Me.TableID, Me.TableName, PageMaxTimeStamp)
            Dim strMsg As String = ""
            ' A failure throws, which aborts SynchroDataByAdd before the page's tags are recorded.
            If GetReturn(ret, strMsg) = 0 Then
                sw.Stop()
                Throw New Exception(strMsg)
            End If
            Dim msg3 As String = String.Format("更新目标表：[{0}]的第{1}页最大时间戳，用时{2}秒", Me.TableName, Page, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '发送源表分页数据到目标表
    Private Sub SendByteData(SessionID As String, dsData As DataSet)
        Try
            ' An empty DataSet sends nothing and logs nothing.
            If dsData.Tables(0).Rows.Count > 0 Then
                Dim sw As New Stopwatch
                sw.Start()
                Dim msg3 As String
                ' With binary remoting, BinaryFormatter writes the DataSet in binary form rather
                ' than as XML inside the stream.
                dsData.RemotingFormat = SerializationFormat.Binary    '设置为二进制
                Dim buf As Byte()
                Dim stream As New IO.MemoryStream
                Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                bf.Serialize(stream, dsData) '序列化
                buf = stream.ToArray
                stream.Close()
                Dim ZipLength1 As Double = buf.Length
                buf = Compressor.MyZip.ByteCompress(buf)
                Dim ZipLength2 As Double = buf.Length
                ' The ratio is compressed size over original size; for example, 1,000,000 bytes
                ' compressed to 250,000 are logged as 25.00%.
                Dim ZipRate As Single = Math.Round(ZipLength2 / ZipLength1, 4)
                ' Sends the compressed bytes in blocks of SendDataSize, with the remainder in the
                ' last block. For example, 250 bytes with a block size of 100 go out as 100, 100
                ' and 50, and 200 bytes as 100 and 100.
                Dim intNum As Integer = Math.Ceiling(buf.Count / SendDataSize) - 1
                For i As Integer = 0 To intNum
                    Dim intBlockSize As Integer = SendDataSize
                    If i = intNum Then
                        If buf.Count Mod SendDataSize <> 0 Then
                            intBlockSize = buf.Count Mod SendDataSize
                        End If
                    End If
                    Dim BlockData(intBlockSize - 1) As Byte
                    ' Each block starts at i times SendDataSize in the compressed buffer.
                    Buffer.BlockCopy(buf, i * SendDataSize, BlockData, 0, intBlockSize)
                    ' All blocks share the same SessionID; a failed block throws, and the
                    ' remaining blocks are not sent.
                    Dim ret As String = Synchronizer.SendByteData(SessionID, BlockData)
                    Dim strMsg As String = ""
                    If GetReturn(ret, strMsg) = 0 Then Throw New Exception(strMsg)
                Next
                msg3 = String.Format("传送{0}/{1}Mb数据(压缩比：{2})，用时{3}秒",
                                                   Format(ZipLength2 / (1024 * 1024), "0.000"),
                                                   Format(ZipLength1 / (1024 * 1024), "0.000"),
                                                   Format(ZipRate, "0.00%"),
                                                   Math.Round(sw.ElapsedMilliseconds / 1000, 3))
                sw.Stop()
                WriteLog(msg3, 3)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '目标表：同步数据
    Private Sub SynchroData(SessionID As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            ' The target applies everything received under SessionID, matching rows on
            ' RowTagFieldName.
            Dim ret As String = Synchronizer.SynchroDataByByte(ProjectID, ConnectionStringTo, Me.TableName, RowTagFieldName, SessionID) 'cloud3.0需要调用此方法
            Dim strMsg As String = ""
            If GetReturn(ret, strMsg) = 0 Then
                sw.Stop()
                Throw New Exception(strMsg)
            End If
            Dim msg3 As String = String.Format("更新目标表：[{0}]的数据，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '目标表：删除目标表数据
    Private Sub DeleteData()
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim sb As New Text.StringBuilder
            sb.Append("/*dialect*/").AppendLine()
            ' Selects tags recorded for this table that no longer match any row in the source
            ' table.
            sb.AppendFormat("Select t.FFieldName From SynchroDatabase_TableRowTag_{0} as t ", Me.RowTagFieldType).AppendLine()
            sb.AppendFormat("Left Join {0} as v WITH(NOLOCK) On t.FFieldName=v.{1}", Me.TableName, Me.RowTagFieldName).AppendLine()
            sb.AppendFormat("Where t.FTableName='{0}' And v.{1} Is Null", Me.TableName, Me.RowTagFieldName)
            Dim dsData As DataSet = Executor.ExecuteDataSet(sb.ToString)
            If dsData.Tables(0).Rows.Count > 0 Then '目标表，删除源表不存在的数据
                Dim DataSessionID As String = Guid.NewGuid.ToString
                Me.SendByteData(DataSessionID, dsData)
                ' The target deletes the rows with those tags.
                Dim ret As String = Synchronizer.DeleteDataByByte(ProjectID, ConnectionStringTo, Me.TableName, Me.RowTagFieldName, DataSessionID) 'cloud3.0需要调用此方法
                Dim Msg As String = ""
                If GetReturn(ret, Msg) = 0 Then Throw New Exception(Msg)
                sb = New Text.StringBuilder
                sb.Append("/*dialect*/").AppendLine()
                ' Tags are removed only after the target confirms the deletion, and the same
                ' anti-join is re-evaluated rather than reusing the earlier list.
                sb.AppendFormat("Delete t From SynchroDatabase_TableRowTag_{0} as t", Me.RowTagFieldType).AppendLine()
                sb.AppendFormat("Left Join {0} as v WITH(NOLOCK) On t.FFieldName=v.{1}", Me.TableName, Me.RowTagFieldName).AppendLine()
                sb.AppendFormat("Where t.FTableName='{0}' And v.{1} Is Null", Me.TableName, Me.RowTagFieldName)
                Executor.Execute(sb.ToString)
                WriteLog(String.Format("目标表：表[{0}]删除了[{1}]条数据", Me.TableName, dsData.Tables(0).Rows.Count), 2)
            End If
            Dim msg3 As String = String.Format("删除目标表：[{0}]数据行，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '目标表：清空数据
    Private Sub TruncateTable()
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim ret As String = Synchronizer.TruncateTable(ProjectID, ConnectionStringTo, Me.TableName) 'cloud3.0需要调用此方法
            Dim strMsg As String = ""
            If GetReturn(ret, strMsg) = 0 Then
                sw.Stop()
                Throw New Exception(strMsg)
            End If
            Dim msg3 As String = String.Format("清空目标表：[{0}]，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '将来源表需要同步的关键数据写入临时表
    Private Sub WriteRowTagToTempTable(TempTable As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim strInsertSql As New Text.StringBuilder
            ' The Top cap of ReadDataCells*10 limits how many rows one call stages; because of the
            ' timestamp ordering, the oldest changes are kept and the rest are not picked up by
            ' this call.
            strInsertSql.AppendFormat("/*dialect*/ Select Top {0}", ReadDataCells * 10)
            ' ROW_NUMBER numbers the staged rows 1 to n in timestamp order, and these numbers are
            ' the FRowIndex values that GetWhereSql pages on.
            strInsertSql.AppendFormat(" ROW_NUMBER() OVER (ORDER BY {1}) as FRowIndex,{0} as FRowTag,{1} as FTimeStamp", Me.RowTagFieldName, Me.TimeStampFieldName).AppendLine()
            strInsertSql.AppendFormat("Into {0}", TempTable).AppendLine()
            strInsertSql.AppendFormat("From {0} WITH(NOLOCK)", Me.TableName).AppendLine()
            ' The comparison is strictly greater, so a row at exactly LastTimeStamp is not staged
            ' again.
            strInsertSql.AppendFormat("Where Convert(bigint ,{0})>{1}", Me.TimeStampFieldName, Me.LastTimeStamp).AppendLine()
            strInsertSql.AppendFormat("Order by {0}", Me.TimeStampFieldName).AppendLine()
            Executor.Execute(strInsertSql.ToString)
            Dim msg3 As String = String.Format("将来源表：[{0}]需要同步的关键数据写入临时表，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '获取目标表的DatasMD5
    Private Function GetToTableDatasMD5() As String
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim ret As String = Certificater.GetToTableDatasMD5(ProjectID, Me.TableName)
            Dim msg As String = ""
            ' Only 1 counts as success here; any other result throws.
            If GetReturn(ret, msg) = 1 Then
                Dim msg3 As String = String.Format("获取目标表：[{0}]的DatasMD5，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
                sw.Stop()
                WriteLog(msg3, 3)
                Return msg
            Else
                sw.Stop()
                Throw New Exception(msg)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    '设置目标表的DatasMD5
    Private Sub SetToTableDatasMD5(DatasMD5 As String)
        Try
            Dim sw As New Stopwatch
            sw.Start()
            Dim ret As String = Certificater.SetToTableDatasMD5(ProjectID, Me.TableName, DatasMD5)
            Dim strMsg As String = ""
            If GetReturn(ret, strMsg) = 0 Then
                sw.Stop()
                Throw New Exception(strMsg)
            End If
            Dim msg3 As String = String.Format("设置目标表：[{0}]的DatasMD5，用时{1}秒", Me.TableName, Math.Round(sw.ElapsedMilliseconds / 1000, 3))
            sw.Stop()
            WriteLog(msg3, 3)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Creates the tag table for this row-tag type once, using a sysObjects lookup by name inside a
    ''' single IF statement.
    ''' </summary>
    Private Sub CheckRowTagFieldTypeTable(FieldType As String)
        Try
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("/*dialect*/")
            sb.AppendFormat("IF Not Exists(Select id from sysObjects Where name='SynchroDatabase_TableRowTag_{0}') ", FieldType).AppendLine()
            sb.AppendFormat("Create Table SynchroDatabase_TableRowTag_{0}(", FieldType)
            sb.AppendLine("[FTableName] [nvarchar](300) NOT NULL,")
            ' String and binary types get a length of 900, and numeric and decimal get (28,9). Any
            ' other type is used without a size.
            Select Case FieldType.ToUpper
                Case "nchar".ToUpper, "varbinary".ToUpper, "nvarchar".ToUpper, "binary".ToUpper, "char".ToUpper, "varchar".ToUpper
                    sb.AppendFormat("[{0}] [{1}]({2}) {3}", "FFieldName", FieldType, 900, "Not Null").AppendLine()
                Case "numeric".ToUpper, "decimal".ToUpper
                    sb.AppendFormat("[{0}] [{1}]({2},{3}) {4}", "FFieldName", FieldType, 28, 9, "Not Null").AppendLine()
                Case Else
                    sb.AppendFormat("[{0}] [{1}] {2}", "FFieldName", FieldType, "Not Null").AppendLine()
            End Select
            sb.Append(")")
            Executor.Execute(sb.ToString)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '删除临时表
    Private Sub DropTempTable(TempTable As String)
        ' The table is dropped only if it exists as a user table, so the Catch in SynchroDataByAdd
        ' can call this even when it was never created or already dropped.
        Executor.Execute(String.Format("/*dialect*/ IF Exists(Select id from sysObjects Where name='{0}' and Type='U') Drop Table {0}", TempTable))
    End Sub
    '字段名作为SQL标识符引用
    Private Shared Function QuoteName(name As String) As String
        ' Closing brackets are doubled; for example, a]b becomes [a]]b].
        Return "[" & name.Replace("]", "]]") & "]"
    End Function
    '获取来源表的同步字段结构
    Private Function GetSynchroTable_Fields() As DataSet
        Try
            Dim ret As String = Certificater.GetSynchroTable_Fields(Me.TableID)
            Dim Msg As String = ""
            If GetReturn(ret, Msg) = 1 Then
                ' The returned XML becomes a DataSet whose FFieldName and FFieldType columns drive
                ' both select builders.
                Dim dsFields As DataSet = BOS35.Translator.XmlDataset.ToDataSet(Msg)
                Return dsFields
            Else
                Throw New Exception(Msg)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
