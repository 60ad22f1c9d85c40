'替身（stand-in）：Kingdee BOS 的数据库访问，在 Context.DatabaseFile 所指的 SQLite 文件上执行插件的 SQL。
Namespace App.Data
    Public Class DBUtils
        Public Shared Function ExecuteDataSet(ctx As Context, sql As String) As DataSet
            Throw New NotImplementedException()
        End Function

        Public Shared Function ExecuteDataSet(ctx As Context, sqls As List(Of String), tableNames As String()) As DataSet
            Throw New NotImplementedException()
        End Function

        Public Shared Sub Execute(ctx As Context, sql As String)
            Throw New NotImplementedException()
        End Sub
    End Class
End Namespace
