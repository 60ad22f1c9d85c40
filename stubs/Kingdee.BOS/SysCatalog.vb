'替身（stand-in）：Kingdee BOS 数据库访问的一部分，为插件的查询提供 SQL Server 系统目录，并在 SQLite 文件里实现自增列与 timestamp 列。
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports Kingdee.BOS.SqlDialect

Friend Module SysCatalog
    ' 本连接的目录：sysXxx 为 TEMP 表，sys.xxx 在附加的内存库 sys 中，名称列不区分大小写；
    ' 只含用户表（不含 sqlite_% 与本替身的 dbutils_% 表），对象 id 为 sqlite_master 的 rowid
    Sub Build(aaConn As SqliteConnection)
        StampRowVersions(aaConn)
        ' Unlike SQL Server, whose sysobjects also lists views, procedures, constraints and system
        ' objects, these tables hold user tables only. sysIndexes has just id, name and status,
        ' without SQL Server's indid and other columns.
        NonQuery(aaConn, "Create Temp Table sysObjects(id Integer, name Text Collate NoCase, xtype Text Collate NoCase, type Text Collate NoCase);" &
            "Create Temp Table sysColumns(id Integer, name Text Collate NoCase, colid Integer, colorder Integer, xusertype Integer, length Integer, xprec Integer, scale Integer, colstat Integer, isnullable Integer, cdefault Integer);" &
            "Create Temp Table syscomments(id Integer, text Text);" &
            "Create Temp Table sysIndexes(id Integer, name Text Collate NoCase, status Integer);" &
            "Create Table sys.objects(object_id Integer, name Text Collate NoCase, type Text Collate NoCase);" &
            "Create Table sys.indexes(object_id Integer, name Text Collate NoCase, index_id Integer);" &
            "Create Table sys.index_columns(object_id Integer, index_id Integer, index_column_id Integer, column_id Integer, is_descending_key Integer);" &
            "Create Table sys.columns(object_id Integer, column_id Integer, name Text Collate NoCase);" &
            "Insert Into sysObjects Select rowid, name, 'U', 'U' From main.sqlite_master Where type = 'table' And name Not Like 'sqlite\_%' Escape '\' And name Not Like 'dbutils\_%' Escape '\';" &
            "Insert Into sys.objects Select id, name, type From sysObjects;" &
            "Insert Into sys.columns Select o.id, p.cid + 1, p.name From sysObjects o, pragma_table_info(o.name, 'main') p")
        '字段：自增列为 INTEGER PRIMARY KEY 或有 dbutils_identity_表_列 触发器的列
        Dim aaTriggers As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each aaRow As DataRow In Query(aaConn, "Select name From main.sqlite_master Where type = 'trigger'").Rows
            aaTriggers.Add(aaRow(0).ToString)
        Next
        Dim aaDefaultId As Integer = 0
        For Each aaRow As DataRow In Query(aaConn, "Select o.id as tid, o.name as tname, p.cid + 1 as colid, p.name as cname, p.type as ctype, p.""notnull"" as nn, p.dflt_value as dflt, p.pk as pk," &
                                                   " (Select Count(*) From pragma_table_info(o.name, 'main') Where pk > 0) as pks From sysObjects o, pragma_table_info(o.name, 'main') p").Rows
            Dim aaInfo() As Integer = TypeInfo(aaRow("ctype").ToString)
            Dim aaIdentity As Boolean = (CLng(aaRow("pk")) = 1 AndAlso CLng(aaRow("pks")) = 1 AndAlso aaRow("ctype").ToString.ToUpper = "INTEGER") OrElse
                aaTriggers.Contains("dbutils_identity_" & aaRow("tname").ToString & "_" & aaRow("cname").ToString)
            Dim aaDefault As Integer = 0
            If Not aaIdentity AndAlso aaRow("dflt") IsNot DBNull.Value Then
                aaDefaultId += 1
                aaDefault = aaDefaultId
                NonQuery(aaConn, "Insert Into syscomments Values(@p0, @p1)", aaDefault, If(IsNumeric(aaRow("dflt")), "((" & aaRow("dflt").ToString & "))", "(" & aaRow("dflt").ToString & ")"))
            End If
            NonQuery(aaConn, "Insert Into sysColumns Values(@p0, @p1, @p2, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)", aaRow("tid"), aaRow("cname"), aaRow("colid"), aaInfo(0), aaInfo(1), aaInfo(2), aaInfo(3),
                     If(aaIdentity, 1, 0), If(CLng(aaRow("nn")) = 1 OrElse CLng(aaRow("pk")) > 0, 0, 1), aaDefault)
        Next
        '索引：主键为 index_id 1、名 PK_表名、status 2066（INTEGER PRIMARY KEY 也算）；其余按建立顺序从 2 起，
        '唯一约束 status 4098，唯一索引 2，其他 0
        Dim aaTableId As Long = -1
        Dim aaIndexId As Integer = 1
        For Each aaRow As DataRow In Query(aaConn, "Select o.id as tid, o.name as tname, l.name as iname, l.""unique"" as isunique, l.origin as origin, l.origin <> 'pk' as np, m.rowid as seq" &
                                                   " From sysObjects o, pragma_index_list(o.name, 'main') l, main.sqlite_master m Where m.name = l.name" &
                                                   " Union All Select o.id, o.name, Null, 1, 'pk', 0, 0 From sysObjects o, pragma_table_info(o.name, 'main') p" &
                                                   " Where p.pk = 1 And Upper(p.type) = 'INTEGER' And (Select Count(*) From pragma_table_info(o.name, 'main') Where pk > 0) = 1 Order By tid, np, seq").Rows
            If CLng(aaRow("tid")) <> aaTableId Then
                aaTableId = CLng(aaRow("tid"))
                aaIndexId = 1
            End If
            Dim aaPrimary As Boolean = aaRow("origin").ToString = "pk"
            If Not aaPrimary Then aaIndexId += 1
            Dim aaStatus As Integer = If(aaPrimary, 2066, If(aaRow("origin").ToString = "u", 4098, If(CLng(aaRow("isunique")) = 1, 2, 0)))
            NonQuery(aaConn, "Insert Into sysIndexes Values(@p0, @p1, @p2)", aaTableId, If(aaPrimary, "PK_" & aaRow("tname").ToString, aaRow("iname")), aaStatus)
            NonQuery(aaConn, "Insert Into sys.indexes Values(@p0, @p1, @p2)", aaTableId, If(aaPrimary, "PK_" & aaRow("tname").ToString, aaRow("iname")), If(aaPrimary, 1, aaIndexId))
            If aaRow("iname") Is DBNull.Value Then
                NonQuery(aaConn, "Insert Into sys.index_columns Select @p0, 1, 1, cid + 1, 0 From pragma_table_info(@p1, 'main') Where pk = 1", aaTableId, aaRow("tname"))
            Else
                NonQuery(aaConn, "Insert Into sys.index_columns Select @p0, @p1, seqno + 1, cid + 1, ""desc"" From pragma_index_xinfo(@p2, 'main') Where key = 1", aaTableId, If(aaPrimary, 1, aaIndexId), aaRow("iname"))
            End If
        Next
    End Sub

    ' 声明类型 → SQL Server 的 {xusertype, length（字节）, xprec, scale}；未知类型按 nvarchar
    Private Function TypeInfo(aaDeclared As String) As Integer()
        Dim m As Match = Regex.Match(aaDeclared.Replace("[", "").Replace("]", ""), "^\s*(\w*)[^(]*(?:\(\s*(\w+)\s*(?:,\s*(\d+))?)?")
        Dim aaName As String = m.Groups(1).Value.ToLower
        Dim aaSize As Integer = If(m.Groups(2).Value = "", 0, If(IsNumeric(m.Groups(2).Value), CInt(Val(m.Groups(2).Value)), -1)) '(max) 为 -1
        Select Case aaName
            Case "timestamp", "rowversion" : Return {189, 8, 0, 0}
            Case "bigint" : Return {127, 8, 19, 0}
            Case "int", "integer" : Return {56, 4, 10, 0}
            Case "smallint" : Return {52, 2, 5, 0}
            Case "tinyint" : Return {48, 1, 3, 0}
            Case "bit" : Return {104, 1, 1, 0}
            Case "varchar" : Return {167, If(aaSize = 0, 1, aaSize), 0, 0}
            Case "char" : Return {175, If(aaSize = 0, 1, aaSize), 0, 0}
            Case "nchar" : Return {239, If(aaSize = 0, 2, 2 * aaSize), 0, 0}
            Case "varbinary" : Return {165, If(aaSize = 0, 1, aaSize), 0, 0}
            Case "binary" : Return {173, If(aaSize = 0, 1, aaSize), 0, 0}
            Case "ntext" : Return {99, 16, 0, 0}
            Case "text" : Return {35, 16, 0, 0}
            Case "image" : Return {34, 16, 0, 0}
            Case "uniqueidentifier" : Return {36, 16, 0, 0}
            Case "datetime" : Return {61, 8, 23, 3}
            Case "date" : Return {40, 3, 10, 0}
            Case "float" : Return {62, 8, 53, 0}
            Case "real" : Return {59, 4, 24, 0}
            Case "money" : Return {60, 8, 19, 4}
            Case "decimal", "numeric"
                If aaSize = 0 Then aaSize = 18
                Return {If(aaName = "decimal", 106, 108), If(aaSize < 10, 5, If(aaSize < 20, 9, If(aaSize < 29, 13, 17))), aaSize, CInt(Val(m.Groups(3).Value))}
            Case Else '不写长度时：nvarchar 为 1 个字符，未知类型为 4000 个字符
                Return {231, If(aaSize < 0, -1, 2 * If(aaSize = 0, If(aaName = "nvarchar", 1, 4000), aaSize)), 0, 0}
        End Select
    End Function

    ' timestamp 列：全库一个计数器 dbutils_rowversion，行插入、更新后由触发器盖上计数器的下一个值
    '（其他程序写的行也盖）；首次见到没有触发器的 timestamp 列时建触发器，并给没有戳的行盖戳
    Sub StampRowVersions(aaConn As SqliteConnection)
        ' Stamps here are integers from the shared counter, starting at 1, unlike SQL Server's
        ' rowversion, which is an 8-byte binary value.
        For Each aaRow As DataRow In Query(aaConn, "Select m.name as tname, p.name as cname From main.sqlite_master m, pragma_table_info(m.name, 'main') p" &
                                                   " Where m.type = 'table' And Lower(Trim(p.type, '[] ')) In ('timestamp', 'rowversion')" &
                                                   " And Not Exists(Select 1 From main.sqlite_master Where type = 'trigger' And name = 'dbutils_ts_update_' || m.name)").Rows
            '更新触发器只在戳未变时盖戳，所以自身的更新不会再触发它
            NonQuery(aaConn, String.Format("Create Table If Not Exists dbutils_rowversion(v Integer Not Null);" &
                "Insert Into dbutils_rowversion Select 0 Where Not Exists(Select 1 From dbutils_rowversion);" &
                "Create Trigger {2} After Insert On {0} Begin {4} End;" &
                "Create Trigger {3} After Update On {0} When NEW.{1} Is OLD.{1} Begin {4} End;" &
                "Update {0} Set {1} = Null Where {1} Is Null",
                Quote(aaRow("tname")), Quote(aaRow("cname")), Quote("dbutils_ts_insert_" & aaRow("tname").ToString), Quote("dbutils_ts_update_" & aaRow("tname").ToString),
                String.Format("Update dbutils_rowversion Set v = v + 1; Update {0} Set {1} = (Select v From dbutils_rowversion) Where rowid = NEW.rowid;", Quote(aaRow("tname")), Quote(aaRow("cname")))))
        Next
    End Sub

    ' 自增列 IDENTITY(1,1)：加列，现有行按 rowid 顺序编号，新行由触发器取最大值 + 1
    Sub AddIdentity(aaConn As SqliteConnection, aaTable As String, aaColumn As String, aaType As String)
        ' New rows get the current maximum plus one, so after the highest row is deleted its value
        ' is given out again, unlike SQL Server's identity, which does not reuse values.
        NonQuery(aaConn, String.Format("Alter Table {0} Add {1} {2} Not Null Default 0;" &
            "Update {0} Set {1} = r.n From (Select rowid as id, Row_Number() Over (Order By rowid) as n From {0}) as r Where {0}.rowid = r.id;" &
            "Create Trigger {3} After Insert On {0} Begin Update {0} Set {1} = (Select IfNull(Max({1}), 0) + 1 From {0}) Where rowid = NEW.rowid; End",
            Quote(aaTable), Quote(aaColumn), aaType, Quote("dbutils_identity_" & aaTable & "_" & aaColumn)))
    End Sub
End Module
