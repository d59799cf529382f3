Imports System.Threading

Namespace BackgroundTask
Public Class CLS_BackgroundCallBack
    'Para poder usar uno de estos objetos se debe crear un 'metodo' parametrizado en el cual &
    'setémos el obj Y ThreadTorun a correr

    Public ReadOnly SyncContext As SynchronizationContext = ComponentModel.AsyncOperationManager.SynchronizationContext 'It brings us the Main Thread Context.

    Public Sub New()
    End Sub

    Public Sub New(ByVal _obj As Object)
        obj = _obj
    End Sub

    Public Event GralCallBack As EventHandler(Of CLS_BackgroundResponse)
    Public Property obj As Object 'Se usa para poner en sender, que identifica al callback
    Public Property ThreadToRun As Thread  ' the method to call that goes off to the background

    ''' <summary>
    ''' when true this flag is used to let the application we want to quit
    ''' </summary>
    ''' <remarks>we cannot simply quit a backgroundworker, Control + Alt + Del does the trick</remarks>
    Public ReadOnly Property CancellationPending As Boolean
        Get
            Return _CancellationPending
        End Get
    End Property
    Private _CancellationPending As Boolean

    ''' <summary>
    ''' raises the callback
    ''' </summary>
    ''' <param name="e">the response</param>
    ''' <remarks></remarks>
    Private Sub RaiseCallback(e As CLS_BackgroundResponse)
        RaiseEvent GralCallBack(If(obj IsNot Nothing, obj, Me), e)
    End Sub


    ''' <summary>
    '''      Executes the Call to the method with the code for the thread
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RunMethod()
        ' Reset per run so an earlier cancel does not stop the new one.
        _CancellationPending = False
        If ThreadToRun IsNot Nothing Then
            ' Background threads do not keep the process alive at exit.
            ThreadToRun.IsBackground = True
            ' A Thread starts only once; a second start throws, so pass a new Thread each run.
            ThreadToRun.Start()
        End If
    End Sub

    ''' <summary>
    '''     Sets [ThreadToRun] and Calls the code of the thread
    ''' </summary>
    ''' <param name="_ThreadToRun">the background thread to call</param>
    ''' <remarks></remarks>
    Public Sub RunMethod(_ThreadToRun As Thread)
        ThreadToRun = _ThreadToRun
        RunMethod()
    End Sub

    ''' <summary>
    '''     Calls the event vía [RaiseCallback]
    ''' </summary>
    ''' <param name="ResponseInfo">What to inform back</param>
    ''' <remarks>
    '''     Updates the ui thread from background thread
    '''     Its here where we use the example of the background source code growing
    ''' </remarks>
    Public Sub FireEvent(ByVal ResponseInfo As CLS_BackgroundResponseInfo)
        ' Post does not wait; the handler later gets this same ResponseInfo instance, so changes
        ' made after posting can show.
        SyncContext.Post(Sub() RaiseCallback(New CLS_BackgroundResponse(ResponseInfo)), Nothing)
    End Sub

    ''' <summary>
    '''    Sets [_CancellationPending] to true,
    '''    Letting the application see if the user wanted to cancel the loop  
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CancelTask()
        ' Only sets the flag; the worker must poll CancellationPending and return itself.
        _CancellationPending = True
    End Sub

    ''' <summary>
    '''    DANGEROUS it should never be called Kill proc
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Abort()
        ThreadToRun.Abort()
    End Sub

End Class
End Namespace
