' Runs work on a background thread and reports progress back on the thread that created the
' object. The constructor captures the current synchronization context, and the worker calls
' FireEvent, which posts each CLS_BackgroundResponseInfo to that context so GralCallBack handlers
' run there. Cancellation is cooperative: CancelTask only sets a flag, and the worker has to poll
' CancellationPending itself.
Namespace BackgroundTask
Public Class CLS_BackgroundCallBack
    Private m_CancellationPending As Boolean
    Public ReadOnly SyncContext As Threading.SynchronizationContext
    Public Event GralCallBack As EventHandler(Of CLS_BackgroundResponse)
    Public Property obj As Object
    Public Property ThreadToRun As Threading.Thread
    Public ReadOnly Property CancellationPending As Boolean
        Get
            Return Me.m_CancellationPending
        End Get
    End Property

    Public Sub New()
        SyncContext = System.ComponentModel.AsyncOperationManager.SynchronizationContext
    End Sub
    Public Sub New(_obj As Object)
        Me.obj = _obj
        SyncContext = ComponentModel.AsyncOperationManager.SynchronizationContext
    End Sub
    Private Sub TriggerGralCallBack(ByVal response As CLS_BackgroundResponse)
        ' The event sender is obj when one was supplied; otherwise it is this instance.
        RaiseEvent GralCallBack(If(obj IsNot Nothing, obj, Me), response)
    End Sub
    Public Sub RunMethod()
        Me.m_CancellationPending = False
        If Me.ThreadToRun IsNot Nothing Then
            ' As a background thread it does not keep the process alive. A Thread can only be
            ' started once, so calling RunMethod again with the same thread throws.
            Me.ThreadToRun.IsBackground = True
            Me.ThreadToRun.Start()
        End If
    End Sub
    Public Sub RunMethod(_ThreadToRun As Threading.Thread)
        Me.ThreadToRun = _ThreadToRun
        RunMethod()
    End Sub

    Public Sub FireEvent(ByVal ResponseInfo As CLS_BackgroundResponseInfo)
        SyncContext.Post(Function() As Object
                             TriggerGralCallBack(New CLS_BackgroundResponse(ResponseInfo))
                             Return Nothing
                         End Function, Nothing)

    End Sub
    Public Sub CancelTask()
        Me.m_CancellationPending = True
    End Sub
    Public Sub Abort()
        Me.ThreadToRun.Abort()
    End Sub

End Class
End Namespace
