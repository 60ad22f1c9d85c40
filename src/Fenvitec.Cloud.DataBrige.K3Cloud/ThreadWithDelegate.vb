' Base class for background jobs. A subclass supplies OnStart, and Start runs it on a thread of
' its own; the outcome is reported through ThreadComplete with ReturnData or through
' ThreadRunError with the exception. Both events are raised on the worker thread, so handlers that
' touch UI or shared state must marshal the call themselves.
Imports System.Threading

'****************************************************************************
'*    类    名：ThreadWithDelegate
'*    功能说明：Thread Abstactclass
'*    创建目的：多线程管理
'*    生成版本：1.0.0
'  **************************************************************************
Public MustInherit Class ThreadWithDelegate
    Public ReadOnly Thread As Thread
    Public ReturnData As Object '为线程返回数据定义的全局变量
    ''' <summary>
    ''' Shared by all instances and incremented in each constructor, so every thread gets a
    ''' different name suffix.
    ''' </summary>
    Private Shared mThreadID As Integer
    Private m_Status As EnumThreadStatus
    Public Event ThreadComplete(ByVal sender As Object, ByVal e As ThreadEventArgs)
    Public Event ThreadRunError(ByVal sender As Object, ByVal e As ThreadEventArgs)
    Private Delegate Sub ThreadCompletedDelegate(ByVal ReturnData As Object)
    Private Delegate Sub ThreadRunErrorDelegate(ByVal ReturnData As Exception)
    Private DelegateThread_Completed As New ThreadCompletedDelegate(AddressOf Thread_Complete)
    Private DelegateThread_RunError As New ThreadRunErrorDelegate(AddressOf Thread_RunError)


    Protected MustOverride Sub OnStart()


    Public Sub New()
        mThreadID += 1
        Thread = New Thread(New ThreadStart(AddressOf Me.RunThread))
        Thread.Name = "Fenvitec.Cloud.DataBrige.K3Cloud.Threads." & mThreadID
        m_Status = EnumThreadStatus.None
    End Sub
    Public Overridable Sub Start()
        Thread.Start()
    End Sub
    '线程运行函数
    Private Sub RunThread()
        Try
            m_Status = EnumThreadStatus.Running
            OnStart()
            m_Status = EnumThreadStatus.Stoped
            ' Delegate Invoke runs synchronously, so the completion handlers finish on the worker
            ' before Finally runs; Thread_Complete ignores the value passed to it and reads
            ' ReturnData again.
            DelegateThread_Completed.Invoke(Me.ReturnData)
        Catch ex As Exception
            m_Status = EnumThreadStatus.Stoped
            DelegateThread_RunError.Invoke(ex)
        Finally
            ' The worker aborts itself after its event has been raised, which throws
            ' ThreadAbortException as RunThread ends.
            Thread.Abort()
        End Try
    End Sub
    Public Overridable Sub Abort()
        Thread.Abort()
    End Sub
    Public ReadOnly Property ThreadStatus() As EnumThreadStatus
        Get
            Return m_Status
        End Get
    End Property
    Public ReadOnly Property ThreadIndex() As Integer
        Get
            ' Returns the shared counter, that is, how many instances have been created so far,
            ' not a number fixed for this instance.
            Return mThreadID
        End Get
    End Property
    Private Sub Thread_Complete()
        Dim e As New ThreadEventArgs(Me.ReturnData)
        RaiseEvent ThreadComplete(Me, e)
    End Sub
    Private Sub Thread_RunError(ByVal ex As Exception)
        Dim e As New ThreadEventArgs(ex)
        RaiseEvent ThreadRunError(Me, e)
    End Sub
End Class
Public Class ThreadEventArgs
    Inherits EventArgs
    Public [Exception] As System.Exception
    Public ReturnData As Object
    Public Sub New()
    End Sub
    Public Sub New(ByVal ex As Exception)
        [Exception] = ex
    End Sub
    Public Sub New(ByVal data As Object)
        ReturnData = data
    End Sub

End Class
