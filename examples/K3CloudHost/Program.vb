'宿主示例：做执行计划宿主的那部分——为命令行给出的 SQLite 账套文件创建 Context，
'以命令行给出的参数文本创建 Schedule，然后调用插件的 Run。
'用法：K3CloudHost.exe <账套 SQLite 文件> "S=127.0.0.1:8080;U=...;P=...;I=..."
Module Program
    Sub Main(args As String())
        Try
            Dim ctx As New Kingdee.BOS.Context With {.DatabaseFile = args(0)}
            Dim schedule As New Kingdee.BOS.Core.Schedule With {.ParameterFormId = args(1)}
            Call New Fenvitec.Cloud.DataBrige.K3Cloud.Executor().Run(ctx, schedule)
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
        End Try
    End Sub
End Module
