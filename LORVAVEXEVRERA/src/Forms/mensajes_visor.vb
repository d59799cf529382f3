' Shows a CTRL_BANDERAS control, created on Load from the user and id given to the constructor,
' and reports how the viewer was left. The control's return, next and previous events and the
' Escape key each dispose the form after setting ReturnRequested and action, which the caller
' reads afterward. firstRecord and lastRecord are passed to the control only at Load, so set them
' before showing the form.
Namespace Forms
Public Class mensajes_visor
    ''' <summary>
    ''' True when the viewer is left by return or Escape; next and previous set it False.
    ''' </summary>
    Public ReturnRequested As Boolean = False

    ''' <summary>
    ''' 1 means next and 2 means previous; it is set only when ReturnRequested is False.
    ''' </summary>
    Public action As Integer = 1

    Public firstRecord As Boolean = False
    Public lastRecord As Boolean = False

    Private mUsuario As Classes.CLS_USUARIO
    Private mIdBandera As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal Usuario As Classes.CLS_USUARIO, ByVal IdBandera As Integer)
        MyBase.New()
        InitializeComponent()
        mUsuario = Usuario
        mIdBandera = IdBandera
    End Sub

    Private Sub BuildFormControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CtrlBandera As Controls.CTRL_BANDERAS
        Dim startPos As New Point(8, 8)

        Try
            '.... Get and configure the required controls from the app's control library.
            CtrlBandera = New Controls.CTRL_BANDERAS(mUsuario, mIdBandera, True)
            CtrlBandera.Location = startPos

            CtrlBandera.lastRecord = lastRecord
            CtrlBandera.firstRecord = firstRecord

            AddHandler CtrlBandera.RegresarClick, AddressOf Me.RegresarClick
            AddHandler CtrlBandera.NextClick, AddressOf Me.NextClickClick
            AddHandler CtrlBandera.PrevClick, AddressOf Me.PrevClick
            Me.Controls.Add(CtrlBandera)

            CtrlBandera.BringToFront()


        Catch ex As Exception
            MessageBox.Show("Error al crear el control de visualizacion" & ex.Message)
        End Try
    End Sub

    Private Sub mensaje(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            ReturnRequested = True
            ' Escape leaves action unchanged, so it keeps its last value.
            Me.Dispose()
        End If
    End Sub

    Private Sub Invitado_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

    End Sub

    Private Sub RegresarClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = True
        Me.Dispose(True)
    End Sub

    Private Sub NextClickClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = False
        action = 1
        Me.Dispose(True)
    End Sub

    Private Sub PrevClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ReturnRequested = False
        action = 2
        Me.Dispose(True)
    End Sub

End Class
End Namespace
