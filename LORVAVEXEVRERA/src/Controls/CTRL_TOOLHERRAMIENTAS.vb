' A toolbar user control that opens the application's utility dialogs by the position of the
' clicked button. The second constructor stores the given user in [GLOBAL].gUsuario, which the
' button actions read. Each dialog is shown modally and disposed afterwards, and any exception is
' reported in a message box. After the messages dialog closes, the control re-checks for new
' messages and raises MessageFormClosed. Another button runs an external program with the user's
' ID and login and waits for it to exit.
Imports System.IO

Namespace Controls
Public Class CTRL_TOOLHERRAMIENTAS
    Inherits System.Windows.Forms.UserControl

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    Public Sub New(ByVal Usuario As Classes.CLS_USUARIO, ByVal FormaPrincipal As System.Windows.Forms.Form)
        InitializeComponent()
        ' The parameterless constructor skips this, so button actions that read gUsuario need it
        ' assigned beforehand.
        [GLOBAL].gUsuario = Usuario


    End Sub

    Public Event MessageFormClosed()

    ''' <summary>
    ''' Seven empty entries by default; both arrays reach Teclas only for level-1 users.
    ''' </summary>
    Dim _KeyNames As String() = {"", "", "", "", "", "", ""}
    Dim _KeyDescriptions As String() = {"", "", "", "", "", "", ""}

    Property keyNames() As String()
        Get
            Return _KeyNames
        End Get
        Set(ByVal Value As String())
            _KeyNames = Value
        End Set
    End Property

    Property keyDescriptions() As String()
        Get
            Return _KeyDescriptions
        End Get
        Set(ByVal Value As String())
            _KeyDescriptions = Value
        End Set
    End Property

    Private Sub ToolBarHerramientas_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBarHerramientas.ButtonClick
        Dim f As System.Windows.Forms.Form = Nothing

        Try
            ' Each action depends on the button's position, so reordering the toolbar buttons
            ' changes which action runs; an index of -1 matches no case.
            Select Case ToolBarHerramientas.Buttons.IndexOf(e.Button)
                Case 0
                    If [GLOBAL].gUsuario.Nivel = 1 Then
                        f = New Forms.Teclas(_KeyNames, _KeyDescriptions)
                        f.ShowDialog()
                    Else
                        f = New Forms.Teclas
                        f.ShowDialog()
                    End If
                Case 1
                    f = New Forms.Calculadora
                    f.ShowDialog()
                Case 2
                    f = New Forms.Calendario
                    f.ShowDialog()
                Case 3
                    f = New Forms.Mensajes([GLOBAL].gUsuario)
                    f.ShowDialog()
                    ' Runs only after the modal dialog has closed, so the check and the event
                    ' reflect what was done in Mensajes.
                    check_for_new_messages()
                    RaiseEvent MessageFormClosed()
                Case 4
                    f = New Forms.Agenda()
                    f.ShowDialog()
                Case 5
                    Dim f2 As New Forms.Preguntas
                    ' Assigned to f so the Finally block disposes it.
                    f = f2
                    f2.userInitials = [GLOBAL].gUsuario.Iniciales
                    f2.userName = [GLOBAL].gUsuario.Nombre
                    f2.userLevel = CStr([GLOBAL].gUsuario.Nivel)

                    f2.ShowDialog()
                Case 6
                    ' No form is assigned here, so the Finally block has nothing to dispose.
                    ChPass_([GLOBAL].gUsuario)
                Case 7
                    Call startNewAgenda()
                Case 8
                    If Me.FindForm() IsNot Nothing Then
                        Me.FindForm.Close()
                    End If
            End Select


        Catch ex As Exception
            MessageBox.Show("Error en la acción seleccionda:" & ex.Message)
        Finally
            ' Runs on success and after a caught error alike.
            If f IsNot Nothing Then f.Dispose()
        End Try
    End Sub


    Private Sub check_for_new_messages()
        Call CheckNewMessage_(CStr([GLOBAL].gUsuario.ID))
    End Sub


    Sub startNewAgenda()

        Dim appPath As String = Application.StartupPath 'localización del .exe sin slash(last)

        If File.Exists(mod_path_(appPath) & MENSAJES_NOMBRE_PROG) = True Then
            Dim psi As ProcessStartInfo = New ProcessStartInfo
            Dim ps As Process = New Process

            ' The use is logged only when the program file exists, before the program starts.
            Call push_bitacora_([GLOBAL].gUsuario, MENSAJES_NOMBRE, 3)

            psi.FileName = mod_path_(appPath) & MENSAJES_NOMBRE_PROG
            psi.WorkingDirectory = appPath
            ' The user's ID and login, joined by arg_del.
            psi.Arguments = CStr([GLOBAL].gUsuario.ID) & arg_del & [GLOBAL].gUsuario.Login
            ps.StartInfo = psi
            ps.Start()
            ' Blocks the UI thread until the external program ends.
            ps.WaitForExit()
            ps.Dispose()
        Else
            MessageBox.Show("No se encontró el programa de : " & MENSAJES_NOMBRE, "Eventos")
        End If
    End Sub

End Class
End Namespace
