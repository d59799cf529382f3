Namespace Forms
''' <summary>
''' The internal messages of a user (Controls.CTRL_MENSAJES) in a window of their own, which
''' closes when the control asks to go back. Also the captions of the message boxes of the forms.
''' </summary>
Partial Public Class Mensajes

    Public Const MensajeInformativo As String = "Información"
    Public Const MensajeTitulo As String = "Error en el método: "
    Public Const MensajeSeparador As String = ": "

    Public Sub New(ByVal Usuario As Classes.CLS_USUARIO)
        InitializeComponent()
        Dim CtrlMensajes As New Controls.CTRL_MENSAJES(Usuario)
        CtrlMensajes.Location = New Point(8, 8)
        AddHandler CtrlMensajes.RegresarClick, AddressOf Me.RegresarClick
        Me.Controls.Add(CtrlMensajes)
    End Sub

    Private Sub RegresarClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

End Class
End Namespace
