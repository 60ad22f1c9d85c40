'替身（stand-in）：Kingdee BOS 的执行计划，只带插件读取的参数。
Namespace Core
    Public Class Schedule
        ''' <summary>
        ''' 执行计划的参数文本，如 S=...;U=...;P=...;I=...
        ''' </summary>
        Public Property ParameterFormId As String
    End Class
End Namespace
