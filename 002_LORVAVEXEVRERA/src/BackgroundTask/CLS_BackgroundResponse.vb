' Wraps one CLS_BackgroundResponseInfo as a read-only event argument that CLS_BackgroundCallBack
' creates for each FireEvent call.
Namespace BackgroundTask
Public Class CLS_BackgroundResponse
    Private ReadOnly ResponseInfo As CLS_BackgroundResponseInfo
    Public Sub New(_Response As CLS_BackgroundResponseInfo)
        Me.ResponseInfo = _Response
    End Sub
    ReadOnly Property Response As CLS_BackgroundResponseInfo
        Get
            Return Me.ResponseInfo
        End Get
    End Property
End Class
End Namespace
