'替身（stand-in）：Kingdee BOS 的执行计划插件接口，宿主创建插件并调用 Run。
Namespace Contracts
    Public Interface IScheduleService
        Sub Run(ctx As Context, schedule As Core.Schedule)
    End Interface
End Namespace
