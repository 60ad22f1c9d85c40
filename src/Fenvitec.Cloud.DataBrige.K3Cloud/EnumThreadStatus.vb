'线程状态：ThreadWithDelegate 设置并返回
Public Enum EnumThreadStatus
    None
    Running
    Stoped
End Enum
