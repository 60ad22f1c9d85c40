''' <summary>
''' Runs one synchronisation scheme on a worker thread. OnStart lists the source tables that match
''' the scheme's name or pattern and works out each table's sync type. It then checks that the
''' source and target structures agree and hands the table to SynchroTable for whole or incremental
''' copying. The structure check runs through Check2TableInfo, which calls GetFromTableInfo for
''' three catalog queries, may add columns on the source, and then calls CheckToTableInfo; that
''' method compares MD5 hashes of the field and index lists with the ones Certificater stores, and
''' rebuilds the target table or its indexes when needed. Remote calls return XML that GetReturn
''' turns into a status and a message; a failing status becomes an exception, and each method
''' rethrows it so it reaches ThreadWithDelegate's error event.
''' </summary>
Public Class SynchroScheme
    Inherits ThreadWithDelegate

    Public ReadOnly SchemeID As String
    Public ReadOnly SchemeName As String
    ''' <summary>
    ''' Either a single table name or a LIKE pattern containing %; GetTablesSql strips spaces,
    ''' brackets and single quotes from it before use.
    ''' </summary>
    Public ReadOnly TableNames As String
    ''' <summary>
    ''' The scheme-level sync type, used for any table whose own type is -1; a value of 3 also
    ''' triggers SetSchemeSynchroType at the start of OnStart.
    ''' </summary>
    Public ReadOnly SchemeSynchroType As Integer
    Sub New(ByVal schemeID As String, ByVal schemeName As String, ByVal tableNames As String, ByVal schemeSynchroType As Integer)
        Me.SchemeID = schemeID
        Me.SchemeName = schemeName
        Me.TableNames = tableNames
        Me.SchemeSynchroType = schemeSynchroType
    End Sub
    ''' <summary>
    ''' Called by RunThread on the worker thread. Tables are handled one at a time in the order the
    ''' catalog returns them, and an exception on any table ends the whole scheme, so later tables
    ''' are skipped.
    ''' </summary>
    Protected Overrides Sub OnStart()
        Try
            '设置方案的增量(Schemes Table SynchroType =3)
            If Me.SchemeSynchroType = 3 Then Me.SetSchemeSynchroType()

            Dim Sql As String = Me.GetTablesSql(Me.TableNames)
            Dim DsTables As DataSet
            ' Returns one table of FTableName rows from the source database; when no table
            ' matches, only the count 0 is logged and the loop does nothing.
            DsTables = Executor.ExecuteDataSet(Sql)
            Dim TableCounts As Integer = DsTables.Tables(0).Rows.Count
            WriteLog(String.Format("同步方案[{0}]下共有[{1}]个表", Me.SchemeName, TableCounts), 2)
            For ni As Integer = 0 To DsTables.Tables(0).Rows.Count - 1
                ' The shared stop flag is read before each table, so a stop request takes effect
                ' between tables and never in the middle of one.
                If mdlPublic.IsEnd Then Exit For
                Dim dr As DataRow = DsTables.Tables(0).Rows(ni)
                Dim TableName As String = dr("FTableName").ToString
                '逐个表进行数据获取
                WriteLog(String.Format("{1}/{2} 正在执行[{0}]的数据同步", TableName, ni + 1, TableCounts), 2)
                '1.获取表同步的类型[获取业务上设置优先，如果未设置，则使用主方案的设置（不能是方案设置的为全部更新）]
                Dim TableSynchroType As Integer = Me.GetTableSynchroType(TableName)
                ' -1 means the table has no setting of its own, so the scheme's type applies; for
                ' example, with scheme type 1 an unset table is copied incrementally.
                If TableSynchroType = -1 Then TableSynchroType = Me.SchemeSynchroType
                ' Types 0 and below skip the table completely; only positive types go on to the
                ' structure check and copying.
                If TableSynchroType > 0 Then
                    '2.获取主数据库中表的结构信息，并且校验目标数据库的表结构是否存在，和源数据库中一致（校验是否有主键、时间戳、索引是否一直）
                    Dim ds As DataSet = Me.Check2TableInfo(TableName, TableSynchroType)
                    ' The DataSet is the target registration returned by CheckToTableInfo; an
                    ' empty first table means the table is not registered, and this aborts the
                    ' scheme.
                    If ds.Tables(0).Rows.Count > 0 Then
                        Dim toTable As DataRow = ds.Tables(0).Rows(0)
                        Dim TableID As String = toTable("FTableID").ToString
                        Dim RowTagField As String = toTable("FRowTagField_Name").ToString
                        Dim RowTagFieldType As String = toTable("FRowTagFieldType_Name").ToString
                        Dim TimestampField As String = toTable("FTimeStampField_Name").ToString
                        ' Val reads the leading number and gives 0 for empty text, so a blank
                        ' stored timestamp becomes 0 instead of raising a conversion error.
                        Dim LastTimeStamp As Long = CLng(Val(toTable("FLastTimeStamp").ToString))
                        Dim PageSize As Integer = CInt(Val(toTable("FPageSize").ToString))
                        ' A blank or zero page size gives 0 through Val and becomes 1 here, for
                        ' example "" → 0 → 1; negative values are also raised to 1.
                        If PageSize < 1 Then PageSize = 1
                        '3.依照设置方式，获取数据
                        Dim SynchroTable As New SynchroTable(TableID, TableName, RowTagField, RowTagFieldType, TimestampField, LastTimeStamp, PageSize, TableSynchroType)
                        ' Only type 2 copies the whole table; types 1 and 3 both take the
                        ' incremental path.
                        If TableSynchroType = 2 Then
                            SynchroTable.SynchroDataByWhole()
                        Else
                            SynchroTable.SynchroDataByAdd()
                        End If
                    Else
                        Throw New Exception("获取表的注册信息失败!")
                    End If
                End If
            Next
        Catch ex As Exception
            ' Rethrown so that RunThread catches it and raises ThreadRunError with the original
            ' exception.
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' 获取来源表的结构，到来源库进行结构的校验，是否存在，结构是否一致！
    ''' 1.如果有行标识，不判断是否有主键，如果有主键，而没有行标识，则创建一个行标识（为自增列）！
    ''' 2.如果有修改时间戳，不判断是否有计算列计数器，如果有计算列，而没有修改时间戳，则创建一个修改时间戳
    ''' 3.如果同步方式是增量更新，是否同步索引；如果是全部更新，则必须同步！
    ''' </summary>
    ''' <param name="TableName">需要同步的表名</param>
    ''' <param name="TableSynchroType">同步方式</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Check2TableInfo(ByVal TableName As String, ByVal TableSynchroType As Integer) As DataSet
        Try
            Dim stpw As New Stopwatch
            stpw.Start()
            '获取需要同步的表的结构
            Dim fromSqls As List(Of String) = Me.GetFromTableInfo(TableName)
            Dim ReNames(2) As String
            ReNames(0) = "Table_Fields"
            ReNames(1) = "Table_Indexes"
            ReNames(2) = "Index_Fields"
            '执行后返回表结构的DatraSet
            Dim dsFrom As DataSet = Executor.ExecuteDataSet(fromSqls, ReNames)

            '如果同步类型为全部更新，保证主键和修改时间戳一定存在!
            '为更新，则可以检查表是否有主键和修改时间戳的存在，如果有索引，就不建主键，没有索引则建立主键，不可能建立非唯一索引
            '如果只是增量更新，最好保证必须有索引
            '如果有修改时间戳，则不判断计算列计数器字段
            '索引处理：如果完全更新，则必须更新索引，增量更新可以不更新
            If TableSynchroType <> 2 Then
                ' For every type except whole copying, the source table must have a row tag and a
                ' timestamp column, and any that is missing is added to the source table itself.
                ' Both branches clear HasRowTagField, so the flag really records whether any
                ' column was added.
                Dim HasRowTagField As Boolean = True
                If Not TableExists_RowTagField(TableName, dsFrom) Then
                    HasRowTagField = False
                    ' The search starts from FSynchroID, and SetFieldNameNotExistsTable switches
                    ' to FSynchroID_1, FSynchroID_2 and so on when the name is already used.
                    Dim FieldName As String = "FSynchroID"
                    SetFieldNameNotExistsTable(dsFrom.Tables("Table_Fields"), FieldName)
                    '创建行标识列，设为自动增长列（IDENTITY)
                    Dim SqlAddRowTag As String = "/*dialect*/ IF Not Exists(Select colid From sysColumns as c Right Join sysObjects as t on t.id=c.id Where t.name='{0}' and t.type='U' and c.name='{1}') Alter Table {0} Add {1} bigint IDENTITY(1,1) NOT NULL"
                    SqlAddRowTag = String.Format(SqlAddRowTag, TableName.Replace("'", "''"), FieldName)
                    Executor.Execute(SqlAddRowTag)
                End If
                If Not TableExists_TimeStampField(TableName, dsFrom) Then
                    HasRowTagField = False
                    ' SQL Server sets a timestamp column automatically on every insert and update,
                    ' so the new column starts recording row changes from then on.
                    Dim FieldName As String = "FTimeStamp"
                    SetFieldNameNotExistsTable(dsFrom.Tables("Table_Fields"), FieldName)
                    '创建更新时间戳列
                    Dim SqlAddTimeStampField As String = "/*dialect*/ IF Not Exists(Select colid From sysColumns as c Right Join sysObjects as t on t.id=c.id Where t.name='{0}' and t.type='U' and c.name='{1}') Alter Table {0} Add {1} [TimeStamp] NULL"
                    SqlAddTimeStampField = String.Format(SqlAddTimeStampField, TableName.Replace("'", "''"), FieldName)
                    Executor.Execute(SqlAddTimeStampField)
                End If
                ' After an ALTER the structure read earlier is out of date, so the same three
                ' queries run again; otherwise the hashes and the target table would lack the new
                ' columns.
                If Not HasRowTagField Then
                    dsFrom = Executor.ExecuteDataSet(fromSqls, ReNames)
                End If
            End If

            ' Receives the structure that already includes any added columns and returns the
            ' target registration that OnStart reads.
            Dim ds As DataSet = Me.CheckToTableInfo(TableName, dsFrom, TableSynchroType)
            ' Elapsed time is read before Stop; for example, 1234 ms is logged as 1.234 seconds at
            ' level 3, which is written only when LogLevel is 3 or higher.
            Dim strMsg As String = String.Format("校验表：[{0}]结构，用时{1}秒", TableName, Math.Round((stpw.ElapsedMilliseconds / 1000), 3))
            stpw.Stop()
            WriteLog(strMsg, 3)
            Return ds
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' 获取路径下表的表结构信息
    ''' 1、表中字段集合
    ''' 2、表中索引集合
    ''' 3、表中索引字段集合
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFromTableInfo(ByVal tableName As String) As List(Of String)
        Try
            ' Quotes are doubled once here, and all three queries embed the same escaped name; for
            ' example, A'B becomes A''B.
            tableName = tableName.Replace("'", "''")
            Dim SqlToGetFromTableInfo As New List(Of String)

            '返回表中的字段集合
            Dim sql As New System.Text.StringBuilder
            sql = New System.Text.StringBuilder
            sql.AppendLine("/*dialect*/")
            sql.AppendLine("--表的字段集合")
            sql.AppendLine("Select t.name as FTableName--表名")
            sql.AppendLine(",c.name as FFieldName--字段名")
            sql.AppendLine(",Convert(nvarchar(50),c.xUserType) as FFieldType")
            ' For the three double-byte type codes the byte length is halved, so 100 becomes 50.
            ' Numeric (108) reports its precision. Other types report their precision when it is
            ' nonzero, otherwise their length.
            sql.AppendLine(",Case c.xusertype When 239 Then c.[length]/2")
            sql.AppendLine("                  When 99  Then c.[length]/2")
            sql.AppendLine("                  When 231 Then c.[length]/2")
            sql.AppendLine("                  When 108 Then c.xprec")
            sql.AppendLine("                  Else Case c.xprec When 0 Then c.[length] Else c.xprec End")
            sql.AppendLine("End as FLength--长度")
            sql.AppendLine(",Isnull(c.[Scale],0) as FScale--精度")
            sql.AppendLine(",c.colstat as FColStat--状态：1:自增长 4:计算列")
            sql.AppendLine(",c.isnullable as FIsNullable--允许Null")
            sql.AppendLine(",Isnull(d.[text],'') as FDefaultValue--默认值")
            sql.AppendLine(",c.colorder as FColOrder--顺序")
            sql.AppendLine("From sysColumns as c Inner Join sysObjects as t On c.id =t.id Left Join syscomments as d On d.id=c.cdefault")
            ' This query inserts the name with AppendFormat, while the other two keep a literal
            ' {0} and format the whole text at the end, so those two texts must contain no other
            ' braces.
            sql.AppendFormat("Where t.xtype='u' And t.name ='{0}'", tableName).AppendLine()
            ' Ordering by column position keeps the field list, and therefore its MD5, tied to
            ' declaration order.
            sql.AppendLine("Order By c.colorder")
            SqlToGetFromTableInfo.Add(sql.ToString)

            '返回表索引集合
            sql = New System.Text.StringBuilder
            sql.AppendLine("/*dialect*/")
            sql.AppendLine("--表的索引集合")
            sql.AppendLine("Select t.name as FTableName--表名")
            sql.AppendLine(",i1.name as  FIndexName--索引名")
            sql.AppendLine(",i1.index_id as FIndexID--索引ID")
            sql.AppendLine(",i2.status as FIndexStatus--索引状态")
            ' Index status 2066 or 2050 is read as a primary key and bit 2 of the status as
            ' uniqueness; TableExists_RowTagField filters on FIsUnique and FColumns.
            sql.AppendLine(",case i2.status when 2066 then 1 when 2050 then 1 else 0 end as FIsPrimaryKey--主键")
            sql.AppendLine(",case (i2.status & 2) when 0 then 0 else 1 end as FIsUnique--唯一")
            sql.AppendLine(",v.FColumns as FColumns--字段数")
            sql.AppendLine("From sys.Indexes as i1")
            sql.AppendLine("Inner Join sysIndexes as i2 On i2.id=i1.object_id and i1.name =i2.name")
            sql.AppendLine("Inner Join sys.objects as t On i1.object_id =t.object_id")
            ' The derived table counts the key columns of each index, so FColumns=1 marks
            ' single-column indexes.
            sql.AppendLine("Inner Join(")
            sql.AppendLine(vbTab & "Select t.object_id ,i.index_id ,Count(*) as FColumns")
            sql.AppendLine(vbTab & "From sys.Indexes as i")
            sql.AppendLine(vbTab & "Inner Join sys.Objects as t On i.object_id=t.object_id")
            sql.AppendLine(vbTab & "inner Join sys.index_columns as ic On t.object_id=ic.object_id and ic.index_id =i.index_id")
            sql.AppendLine(vbTab & "inner Join sys.Columns as c On ic.column_id  =c.column_id  and c.object_id =t.object_id")
            sql.AppendLine(vbTab & "Where  t.type ='U'--用户表")
            sql.AppendLine(vbTab & "And t.name ='{0}'")
            sql.AppendLine(vbTab & "Group by t.object_id ,i.index_id ")
            sql.AppendLine(") as v On v.object_id =t.object_id and v.index_id =i1.index_id ")
            sql.AppendLine("Where  t.type ='U'--用户表")
            sql.AppendLine("And t.name ='{0}'")
            sql.AppendLine("Order by t.name,i1.index_id")
            SqlToGetFromTableInfo.Add(String.Format(sql.ToString, tableName))

            '返回索引字段集合
            sql = New System.Text.StringBuilder
            sql.AppendLine("/*dialect*/")
            sql.AppendLine("--索引的字段集合")
            sql.AppendLine("Select i.name as FIndexName--索引名")
            sql.AppendLine(",ic.index_id as FIndexID--索引ID")
            sql.AppendLine(",ic.index_column_id as FIndex_Column_ID--索引列序号")
            sql.AppendLine(",c.name as FFieldName--字段名")
            sql.AppendLine(",ic.is_descending_key as FIsDesc--降序")
            sql.AppendLine("From sys.Indexes as i")
            sql.AppendLine("Inner Join sys.Objects as t On i.object_id=t.object_id")
            sql.AppendLine("Inner Join sys.index_columns as ic On t.object_id=ic.object_id and ic.index_id =i.index_id")
            sql.AppendLine("Inner Join sys.Columns as c On ic.column_id  =c.column_id  and c.object_id =t.object_id")
            sql.AppendLine("Where  t.type ='U'--用户表")
            sql.AppendLine("And t.name ='{0}'")
            ' Ordering by index and column position keeps the text that Md5Table_Indexes hashes
            ' the same from run to run when nothing has changed.
            sql.AppendLine("Order By i.index_id ,ic.index_column_id")
            SqlToGetFromTableInfo.Add(String.Format(sql.ToString, tableName))

            Return SqlToGetFromTableInfo
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Joins every cell of Table_Fields, row by row and column by column, with no separators, and
    ''' hashes the text; a change in name, type, length, scale, nullability, default or order
    ''' changes the hash.
    ''' </summary>
    Private Function Md5Table_Fields(ByVal dsFrom As DataSet) As String
        Try
            Dim strMd5 As New System.Text.StringBuilder
            For ni As Integer = 0 To dsFrom.Tables("Table_Fields").Rows.Count - 1
                For nc As Integer = 0 To dsFrom.Tables("Table_Fields").Columns.Count - 1
                    strMd5.Append(dsFrom.Tables("Table_Fields").Rows(ni)(nc).ToString)
                Next
            Next
            Return BOS35.Encryption.MD5.Encrypt(strMd5.ToString)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Uses the same approach over Table_Indexes and then Index_Fields, so adding, removing or
    ''' reordering index columns changes the hash.
    ''' </summary>
    Private Function Md5Table_Indexes(ByVal dsFrom As DataSet) As String
        Try
            Dim strMd5 As New System.Text.StringBuilder
            For ni As Integer = 0 To dsFrom.Tables("Table_Indexes").Rows.Count - 1
                For nc As Integer = 0 To dsFrom.Tables("Table_Indexes").Columns.Count - 1
                    strMd5.Append(dsFrom.Tables("Table_Indexes").Rows(ni)(nc).ToString)
                Next
            Next
            For ni As Integer = 0 To dsFrom.Tables("Index_Fields").Rows.Count - 1
                For nc As Integer = 0 To dsFrom.Tables("Index_Fields").Columns.Count - 1
                    strMd5.Append(dsFrom.Tables("Index_Fields").Rows(ni)(nc).ToString)
                Next
            Next
            Return BOS35.Encryption.MD5.Encrypt(strMd5.ToString)
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' 检查是否存在RowTagField，如果有唯一索引，并且只有一个字段则是可以该字段作为行标识，如果没有，则检查自增长列
    ''' </summary>
    ''' <param name="tableName">表名</param>
    ''' <param name="dsFrom">表的结构信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TableExists_RowTagField(ByVal tableName As String, ByVal dsFrom As DataSet) As Boolean
        Try
            TableExists_RowTagField = False
            Dim dr() As DataRow
            '检查是否有唯一索引。判断是否具有键
            dr = dsFrom.Tables("Table_Indexes").Select("FIsUnique=1 And FColumns=1")
            If dr.Count > 0 Then
                TableExists_RowTagField = True
                Exit Function
            End If
            '检查是否有自增长列，可以作为键的替代
            dr = dsFrom.Tables("Table_Fields").Select("FColStat=1")
            If dr.Count > 0 Then
                TableExists_RowTagField = True
                Exit Function
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' 检查是否存在更新时间戳，如果存在计算字段，并且类型为timestamp，则使用，如果没有，则使用whole最为更新处理，只有全量重建
    ''' </summary>
    ''' <param name="tableName">表名</param>
    ''' <param name="dsFrom">表的结构信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TableExists_TimeStampField(ByVal tableName As String, ByVal dsFrom As DataSet) As Boolean
        Try
            Dim dr() As DataRow
            ' The type code is matched as text because the field query converts xUserType to
            ' nvarchar; one matching column is enough.
            dr = dsFrom.Tables("Table_Fields").Select("FFieldType='189'")
            If dr.Count = 0 Then Return False
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    '处理在Table_Fields字段集合中已经存在的字段名
    Private Sub SetFieldNameNotExistsTable(ByVal dtFields As DataTable, ByRef FieldName As String)
        ' Renames recursively until no row in dtFields has the name: FSynchroID → FSynchroID_1 →
        ' FSynchroID_2, with each pass splitting on "_" and adding 1 to the number. Because the
        ' parameter is ByRef, the final name goes back into the caller's ALTER statement.
        Try
            Dim dr() As DataRow = dtFields.Select("FFieldName='" & FieldName & "'")
            If dr.Count > 0 Then
                Dim sa() As String = FieldName.Split("_"c)
                If sa.Length = 1 Then
                    FieldName = FieldName & "_1"
                Else
                    ' + binds tighter than &, so Val("1") + 1 gives 2 before it is joined,
                    ' producing FSynchroID_2.
                    FieldName = sa(0) & "_" & Val(sa(1)) + 1
                End If
                SetFieldNameNotExistsTable(dtFields, FieldName)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' 校验目标表结构，如果表不存在，则创建。
    ''' 其中表中保存：字段集合的MD5码（表示，如果字段集合MD5发生变化，需要重建表字段，即重建全部表）
    ''' 索引集合的MD5码(表示，如果索引集合MD5发生变化，需要重建表索引，索引可以重建其中一个，可以放在更新之后）
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <param name="dsFrom">源表的结构信息</param>
    ''' <param name="TableSynchroType">表的同步类型</param>
    ''' <returns>目标表的结构信息</returns>
    ''' <remarks></remarks>
    Private Function CheckToTableInfo(ByVal TableName As String, ByVal dsFrom As DataSet, ByVal TableSynchroType As Integer) As DataSet
        Try
            ' Certificater holds the target table's registration, including the stored FFieldsMD5
            ' and FIndexesMD5; a failing reply raises its message at the outer Else.
            Dim ret As String = Certificater.GetToTableInfo(mdlPublic.ProjectID, TableName)
            Dim info As String = ""
            If GetReturn(ret, info) = 1 Then

                Dim IsTableWillBeCreated As Boolean = False
                Dim dsToTable As DataSet = BOS35.Translator.XmlDataset.ToDataSet(info)
                Dim FieldsMD5 As String = Md5Table_Fields(dsFrom).ToUpper
                ' The existing table is reused only when a registration row exists, its stored
                ' field MD5 matches the current one (ignoring case), and the target table exists;
                ' in that case the registration is returned at once.
                If dsToTable.Tables(0).Rows.Count > 0 Then
                    '核对字段结构，表是否已创建
                    If FieldsMD5.ToUpper = dsToTable.Tables(0).Rows(0)("FFieldsMD5").ToString.ToUpper Then
                        '字段未发生变化，检查目标表是否已经创建，如果未创建，则重建
                        ret = Synchronizer.CheckTableExists(mdlPublic.ProjectID, mdlPublic.ConnectionStringTo, TableName)
                        If GetReturn(ret, info) = 1 Then
                            '表已创建，并且MD5未发生变化，则不需要创建
                            IsTableWillBeCreated = True
                        End If
                    End If
                End If
                If IsTableWillBeCreated Then
                    Return dsToTable
                End If

                ' In every other case, including a first run with no registration row, the table
                ' is rebuilt: register the fields and MD5, reread the registration, convert the
                ' types, then create the target table.
                WriteLog(String.Format("重建[{0}]表的字段", TableName), 2)
                '开始重建表（创建表，如果已有表，则删除重建）
                ret = Certificater.SetTableAndFields(mdlPublic.ProjectID, TableName, dsFrom, FieldsMD5, TableSynchroType)
                If GetReturn(ret, info) = 1 Then
                    '重建属于创建，则需要重新获取表的结构信息，并且将xml结构转换成字段集合存放在dsToFrom
                    ret = Certificater.GetToTableInfo(mdlPublic.ProjectID, TableName)
                    If GetReturn(ret, info) = 1 Then
                        dsToTable = BOS35.Translator.XmlDataset.ToDataSet(info)

                        ' The reread registration must contain a row; its row tag and timestamp
                        ' column names are passed on to CreateTable.
                        Dim dr As DataRow = dsToTable.Tables(0).Rows(0)
                        Dim RowTagField As String = dr("FRowTagField_Name").ToString
                        Dim TimeStampField As String = dr("FTimeStampField_Name").ToString

                        '将数据类型转换为目标的数据库类型
                        ret = Certificater.ConvertFielType(dsFrom)
                        If GetReturn(ret, info) = 1 Then
                            Dim dsFields As DataSet = BOS35.Translator.XmlDataset.ToDataSet(info)
                            '根据表的结构，创建目标表(创建，如果有行标识或更新时间戳，修改，如果索引集合的MD5发生变化，则创建索引，该行不处理，在更新数据后删掉重建)
                            ret = Synchronizer.CreateTable(mdlPublic.ProjectID, mdlPublic.ConnectionStringTo, TableName, dsFields, mdlPublic.IsSynchroIndexes, TableSynchroType, RowTagField, TimeStampField)
                            ' Only status 0 counts as failure here, whereas the other checks
                            ' require exactly 1.
                            If GetReturn(ret, info) = 0 Then
                                Throw New Exception(info)
                            End If
                        Else
                            Throw New Exception(info)
                        End If
                    Else
                        Throw New Exception(info)
                    End If
                Else
                    Throw New Exception(info)
                End If

                '表已创建，则需要校验索引集合MD5，如果发生变化，重建索引
                If mdlPublic.IsSynchroIndexes Or TableSynchroType = 2 Then
                    Dim IndexesMD5 As String = Md5Table_Indexes(dsFrom).ToUpper
                    If IndexesMD5.ToUpper <> dsToTable.Tables(0).Rows(0)("FIndexesMD5").ToString.ToUpper Or Not IsTableWillBeCreated Then
                        WriteLog(String.Format("重建[{0}]表的索引", TableName), 2)
                        '该表需要创建索引或者更新索引。需要及逆行更新
                        ret = Synchronizer.CheckIndexes(mdlPublic.ProjectID, mdlPublic.ConnectionStringTo, TableName, dsFrom)
                        If GetReturn(ret, info) = 1 Then
                            '写入索引集合MD5
                            ret = Certificater.SetTableIndexesMD5(mdlPublic.ProjectID, TableName, IndexesMD5)
                            If GetReturn(ret, info) = 0 Then
                                Throw New Exception(info)
                            End If
                        Else
                            Throw New Exception(info)
                        End If
                    End If
                End If
                Return dsToTable
            Else
                Throw New Exception(info)
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' 获取表的同步类型
    ''' </summary>
    ''' <param name="TableName">表名</param>
    ''' <returns>大于0 为对应的值 1 增量更新 2 全部更新 0 不同步 3全部重建-1：未设置</returns>
    ''' <remarks></remarks>
    Private Function GetTableSynchroType(ByVal TableName As String) As Integer
        Try
            ' The reply's info text is the type number; Val turns non-numeric text into 0, which
            ' OnStart treats as do-not-sync.
            Dim ret As String = Certificater.GetTableSynchroType(mdlPublic.ProjectID, TableName)
            Dim info As String = ""
            If GetReturn(ret, info) = 1 Then
                Return CInt(Val(info))
            Else
                Throw New Exception(info)
            End If
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function

    '1.获取表的名称，然后循环
    '2.每循环一个表，则需要获取表的字段集合（全部）、主键信息（字段集合、名称，如果没有则为空）、修改时间戳信息（字段、名称，如果没有则为空）、计算列集合(此处忽略计算列信息，因为他不能用于同步)，索引字段集合（包括主键在内）
    '3.连接ToDB数据库，查看是否有该表，如果没有，则创建，并完全重建，都不存在，则从startTime开始同步
    '4.根据表的类型，及最新时间，获取sql语句，查找来源表的数据，然后写入目标表。返回符合记录的数量，以及最后的时间戳
    '5.直到来源表无记录符合为止。
    '6.同步表的结构变更信息
    '返回表名集合
    Private Function GetTablesSql(ByVal TableNames As String) As String
        Try
            Dim sql As New System.Text.StringBuilder
            sql.AppendLine("/*dialect*/")
            sql.AppendLine("Select t.name as FTableName --用户表集合")
            sql.AppendLine("From sysObjects as t")
            sql.Append("Where t.xtype='u' And ")
            ' Removes spaces, brackets and quotes, so names cannot contain them; for example, "
            ' [T_Sale%] " becomes T_Sale%.
            TableNames = TableNames.ToString.Replace(" ", "").Replace("[", "").Replace("]", "").Replace("'", "")
            ' InStr returns a position, and any nonzero position counts as True, so a % anywhere
            ' in the text switches to LIKE.
            If InStr(TableNames, "%") Then
                ' Underscore is a LIKE wildcard, so it is wrapped as [_] to match itself
                ' literally: T_Sale% becomes T[_]Sale%.
                TableNames = TableNames.Replace("_", "[_]")
                sql.AppendFormat(" t.name Like '{0}'", TableNames).AppendLine()
            Else
                sql.AppendFormat(" t.name = '{0}'", TableNames).AppendLine()
            End If
            ' The exclusion text is appended right after the name condition and its line break, so
            ' whatever it contains continues the Where clause.
            sql.Append(mdlPublic.ExcludedTablesSql)
            Return sql.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function
    '将方案的增量更新设置为1
    Private Sub SetSchemeSynchroType()
        Try
            ' Changes the stored scheme setting remotely, but SchemeSynchroType is ReadOnly and
            ' stays 3 for the rest of this run.
            Dim ret As String = Certificater.SetSchemeSynchroType(Me.SchemeID)
            Dim info As String = ""
            If GetReturn(ret, info) = 0 Then Throw New Exception(info)
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
