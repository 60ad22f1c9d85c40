'替身（stand-in）：Kingdee BOS 的数据库访问，在 Context.DatabaseFile 所指的 SQLite 文件上执行插件的 SQL。
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace App.Data
    Public Class DBUtils
        Public Shared Function ExecuteDataSet(ctx As Context, sql As String) As DataSet
            Try
                Return ExecuteDataSet(ctx, New List(Of String) From {sql}, {"Table"})
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Shared Function ExecuteDataSet(ctx As Context, sqls As List(Of String), tableNames As String()) As DataSet
            Try
                Dim aaDataSet As New DataSet
                Using aaConn As SqliteConnection = Open(ctx, String.Join(vbLf, sqls))
                    For aaIndex As Integer = 0 To sqls.Count - 1
                        Dim aaTable As DataTable = SqlDialect.Run(aaConn, sqls(aaIndex), True)
                        aaTable.TableName = tableNames(aaIndex)
                        aaDataSet.Tables.Add(aaTable)
                    Next
                    SqlDialect.NonQuery(aaConn, "Commit")
                End Using
                Return aaDataSet
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Shared Sub Execute(ctx As Context, sql As String)
            Try
                Using aaConn As SqliteConnection = Open(ctx, sql)
                    SqlDialect.Run(aaConn, sql, False)
                    SqlDialect.NonQuery(aaConn, "Commit")
                End Using
            Catch ex As Exception
                Throw
            End Try
        End Sub

        ' 每次调用一个连接、一个立即事务（多线程调用时依次进行），文件忙时最多等待 60 秒；
        ' 语句用到系统目录时，先在本连接里建好目录表
        Private Shared Function Open(ctx As Context, sql As String) As SqliteConnection
            Dim aaConn As New SqliteConnection("Data Source=" & ctx.DatabaseFile & ";Version=3;Default Timeout=60")
            aaConn.Open()
            Dim aaCatalog As Boolean = Regex.IsMatch(sql, "\bsys(Objects|Columns|Comments|Indexes)\b|\bsys\s*\.", RegexOptions.IgnoreCase)
            If aaCatalog Then SqlDialect.NonQuery(aaConn, "Attach ':memory:' As sys")
            SqlDialect.NonQuery(aaConn, "PRAGMA busy_timeout = 60000; Begin Immediate")
            If aaCatalog Then SysCatalog.Build(aaConn)
            Return aaConn
        End Function
    End Class
End Namespace
