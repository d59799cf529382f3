' Wraps one response info as the argument that GralCallBack handlers receive, after FireEvent
' posts it to the captured context.
Namespace BackgroundTask
Public Class CLS_BackgroundResponse
    Public Sub New(ByVal _Response As CLS_BackgroundResponseInfo)
        Response = _Response
    End Sub

    ''' <summary>
    ''' Set only in the constructor and never checked, so a Nothing argument stays Nothing.
    ''' </summary>
    Public ReadOnly Property Response As CLS_BackgroundResponseInfo

End Class

End Namespace
