'替身（stand-in）：Kingdee BOS 的上下文，只带 DBUtils 连接账套数据库所需的信息。
Public Class Context
    ''' <summary>
    ''' 账套数据库：SQLite 数据库文件的路径，由创建上下文的宿主设置。
    ''' </summary>
    Public Property DatabaseFile As String
End Class
