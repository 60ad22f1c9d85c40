'替身（stand-in）：Kingdee BOS 数据库访问的一部分，把插件用到的 SQL Server 写法改为 SQLite 的并执行（只改插件用到的这些写法）。
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Module SqlDialect
    Private Const aaOptions As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    ' 执行一条插件语句；不是查询时返回空表
    Function Run(aaConn As SqliteConnection, sql As String, isQuery As Boolean) As DataTable
        '去掉字符串外的注释（/*dialect*/、--）
        sql = Regex.Replace(sql, "('(?:[^']|'')*')|--[^\n]*|/\*.*?\*/", Function(x) If(x.Groups(1).Success, x.Value, " "), aaOptions).Trim()
        'IF [Not] Exists(查询) 语句：先查询，再决定是否执行语句
        Dim m As Match = Regex.Match(sql, "^IF\s+(Not\s+)?Exists\s*\(", aaOptions)
        If m.Success Then
            Dim aaEnd As Integer = CloseParen(sql, m.Length - 1)
            Dim aaFound As Boolean = Query(aaConn, Translate(sql.Substring(m.Length, aaEnd - m.Length))).Rows.Count > 0
            If aaFound Xor m.Groups(1).Success Then Return Run(aaConn, sql.Substring(aaEnd + 1), isQuery)
            Return New DataTable
        End If
        sql = Translate(sql)
        'Alter Table T Add C 类型 IDENTITY(1,1) ...
        m = Regex.Match(sql, "^Alter\s+Table\s+(\S+)\s+Add\s+(\S+)\s+(\S+)\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)", aaOptions)
        If m.Success Then
            SysCatalog.AddIdentity(aaConn, Unquote(m.Groups(1).Value), Unquote(m.Groups(2).Value), m.Groups(3).Value)
            Return New DataTable
        End If
        'Select ... Into T From ...：按查询各列的声明类型建表，再写入
        m = Regex.Match(sql, "^Select\s+(.*?)\s+Into\s+(\S+)\s+(From\s.*)$", aaOptions)
        If m.Success Then
            Dim aaSelect As String = "Select " & m.Groups(1).Value & " " & m.Groups(3).Value
            Dim aaColumns As New List(Of String)
            Using aaCommand As New SqliteCommand(aaSelect, aaConn), aaReader As SqliteDataReader = aaCommand.ExecuteReader(CommandBehavior.SchemaOnly)
                For i As Integer = 0 To aaReader.FieldCount - 1
                    aaColumns.Add(Quote(aaReader.GetName(i)) & " " & aaReader.GetDataTypeName(i))
                Next
            End Using
            NonQuery(aaConn, String.Format("Create Table {0}({1}); Insert Into {0} {2}", m.Groups(2).Value, String.Join(",", aaColumns), aaSelect))
            Return New DataTable
        End If
        If isQuery Then Return Query(aaConn, sql)
        NonQuery(aaConn, sql)
        '新加的 timestamp 列：建触发器并盖戳
        If Regex.IsMatch(sql, "^Alter\s+Table\s", aaOptions) Then SysCatalog.StampRowVersions(aaConn)
        Return New DataTable
    End Function

    ' 语句内的改写：WITH(NOLOCK)、Isnull、Convert、Like 的 [_]、Top N、Delete t From ... Join
    Function Translate(sql As String) As String
        ' NOLOCK hints are simply dropped. SQL Server reads without shared locks under them, while
        ' here every statement runs inside the connection's immediate transaction.
        sql = Regex.Replace(sql, "\bWITH\s*\(\s*NOLOCK\s*\)", "", aaOptions)
        sql = Regex.Replace(sql, "\bIsnull\s*\(", "ifnull(", aaOptions)
        Const aaConvert As String = "\bConvert\s*\(\s*(\w+)\s*(\(\s*\d+\s*\))?\s*,"
        Dim m As Match = Regex.Match(sql, aaConvert, aaOptions)
        Do While m.Success
            Dim aaEnd As Integer = CloseParen(sql, sql.IndexOf("("c, m.Index))
            ' Only types ending in int become INTEGER, and every other target type becomes TEXT,
            ' unlike SQL Server's Convert, which yields the named type such as decimal or
            ' datetime.
            Dim aaType As String = If(m.Groups(1).Value.ToLower.EndsWith("int"), "INTEGER", "TEXT")
            sql = sql.Substring(0, m.Index) & "CAST(" & sql.Substring(m.Index + m.Length, aaEnd - m.Index - m.Length) & " AS " & aaType & ")" & sql.Substring(aaEnd + 1)
            m = Regex.Match(sql, aaConvert, aaOptions)
        Loop
        sql = Regex.Replace(sql, "\bLike\s*'((?:[^']|'')*)'", Function(x) "Like '" & x.Groups(1).Value.Replace("\", "\\").Replace("[_]", "\_").Replace("[%]", "\%") & "' ESCAPE '\'", aaOptions)
        ' Only a Top at the very start of the statement becomes LIMIT, while SQL Server also
        ' accepts Top in subqueries and Top with a parenthesised count.
        m = Regex.Match(sql, "^Select\s+Top\s+(\d+)\s", aaOptions)
        If m.Success Then sql = "Select " & sql.Substring(m.Length) & " LIMIT " & m.Groups(1).Value
        Return Regex.Replace(sql, "^Delete\s+(\w+)\s+From\s+(\S+)\s+as\s+\1\s(.*)$", "Delete From $2 Where rowid In (Select $1.rowid From $2 as $1 $3)", aaOptions)
    End Function

    ' 与 aaOpen 处左括号配对的右括号位置（跳过字符串）
    Private Function CloseParen(sql As String, aaOpen As Integer) As Integer
        Dim aaDepth As Integer = 0
        Dim aaInString As Boolean = False
        For i As Integer = aaOpen To sql.Length - 1
            If sql(i) = "'"c Then aaInString = Not aaInString
            If Not aaInString AndAlso sql(i) = "("c Then aaDepth += 1
            If Not aaInString AndAlso sql(i) = ")"c Then
                aaDepth -= 1
                If aaDepth = 0 Then Return i
            End If
        Next
        Return sql.Length
    End Function

    Function Quote(aaName As Object) As String
        Return """" & aaName.ToString.Replace("""", """""") & """"
    End Function

    Private Function Unquote(aaName As String) As String
        Return aaName.Trim("["c, "]"c, """"c)
    End Function

    Sub NonQuery(aaConn As SqliteConnection, sql As String, ParamArray values() As Object)
        Using aaCommand As SqliteCommand = NewCommand(aaConn, sql, values)
            aaCommand.ExecuteNonQuery()
        End Using
    End Sub

    ' 结果表：有声明类型的列取其类型，表达式列取值的类型（无值时 String，类型不一时 Object）
    Function Query(aaConn As SqliteConnection, sql As String, ParamArray values() As Object) As DataTable
        Dim aaTable As New DataTable
        Dim aaRows As New List(Of Object())
        Using aaCommand As SqliteCommand = NewCommand(aaConn, sql, values), aaReader As SqliteDataReader = aaCommand.ExecuteReader()
            Dim aaTypes(aaReader.FieldCount - 1) As Type
            For i As Integer = 0 To aaReader.FieldCount - 1
                aaTable.Columns.Add(aaReader.GetName(i))
                If aaReader.GetDataTypeName(i) <> "" Then aaTypes(i) = aaReader.GetFieldType(i)
            Next
            While aaReader.Read()
                Dim aaValues(aaReader.FieldCount - 1) As Object
                aaReader.GetValues(aaValues)
                aaRows.Add(aaValues)
            End While
            For i As Integer = 0 To aaTypes.Length - 1
                If aaTypes(i) Is Nothing Then
                    For Each aaValues As Object() In aaRows
                        If aaValues(i) IsNot DBNull.Value Then aaTypes(i) = If(aaTypes(i) Is Nothing OrElse aaTypes(i) Is aaValues(i).GetType, aaValues(i).GetType, GetType(Object))
                    Next
                End If
                aaTable.Columns(i).DataType = If(aaTypes(i), GetType(String))
            Next
        End Using
        For Each aaValues As Object() In aaRows
            aaTable.Rows.Add(aaValues)
        Next
        aaTable.AcceptChanges()
        Return aaTable
    End Function

    Private Function NewCommand(aaConn As SqliteConnection, sql As String, values() As Object) As SqliteCommand
        Dim aaCommand As New SqliteCommand(sql, aaConn)
        For i As Integer = 0 To values.Length - 1
            aaCommand.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return aaCommand
    End Function
End Module
