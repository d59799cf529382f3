' Implements a login dialog that checks a typed user name and password, loads the matching user's
' data and then checks whether that user may sign in on the current day of month, weekday and
' time. The result is written into one user object that callers read through Usuario, and that
' object may be one the caller passed in. Obligatorio decides whether a failed lookup keeps the
' dialog open, and bSalir tells a caller that the dialog was cancelled rather than closed after a
' login attempt.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.Modules

Namespace Forms
Public Class Login : Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The user object this dialog fills in; the caller reads it back through Usuario after the
    ''' form closes.
    ''' </summary>
    Private lUsr As Classes.CLS_USUARIO
    ''' <summary>
    ''' Set to True only by the cancel button, so a caller can tell a cancel apart from a close
    ''' after a login attempt.
    ''' </summary>
    Public bSalir As Boolean = False

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lUsr = New Classes.CLS_USUARIO()
        ' Both constructors start in mandatory mode, so an unknown user or wrong password keeps
        ' the dialog open until Obligatorio is set to False.
        _obligatorio = True
    End Sub

    Public Sub New(ByVal usr As CLS_USUARIO)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lUsr = usr
        _obligatorio = True
    End Sub

    Public ReadOnly Property Usuario() As CLS_USUARIO
        Get
            Return (lUsr)
        End Get
    End Property

    Dim _obligatorio As Boolean
    Public Property Obligatorio() As Boolean
        Get
            Return (_obligatorio)
        End Get
        Set(ByVal Value As Boolean)
            _obligatorio = Value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the user, loads the stored data into lUsr and checks the access schedule. The
    ''' dialog closes only when that check passes, or when the lookup fails and Obligatorio is
    ''' False.
    ''' </summary>
    Private Sub btn_Acceder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Acceder.Click
        If CLS_USUARIO.ExistUsuario_(txtUsuario.Text, txtPassword.Text) Then
            'Cargar Usuario
            Dim aux As CLS_USUARIO
            ' The stored record is copied field by field into lUsr instead of replacing the
            ' reference, so an object given to the second constructor receives the loaded values.
            aux = CLS_USUARIO.GetUsuaurioByLogin_(txtUsuario.Text)
            lUsr.ID = aux.ID
            lUsr.Nombre = aux.Nombre
            lUsr.Iniciales = aux.Iniciales
            lUsr.Login = aux.Login
            lUsr.Password = aux.Password
            lUsr.Nivel = aux.Nivel
            lUsr.Puesto = aux.Puesto
            lUsr.Correo = aux.Correo
            lUsr.DiaInicio = aux.DiaInicio
            lUsr.DiaFin = aux.DiaFin
            lUsr.HoraInicial = aux.HoraInicial
            lUsr.HoraFinal = aux.HoraFinal
            lUsr.MinutoInicial = aux.MinutoInicial
            lUsr.MinutoFinal = aux.MinutoFinal
            lUsr.Domingo = aux.Domingo
            lUsr.Lunes = aux.Lunes
            lUsr.Martes = aux.Martes
            lUsr.Miercoles = aux.Miercoles
            lUsr.Jueves = aux.Jueves
            lUsr.Viernes = aux.Viernes
            lUsr.Sabado = aux.Sabado
            lUsr.Existe = True
            lUsr.Permisos = aux.Permisos
            lUsr.GroupId = aux.GroupId
            lUsr.GroupCode = aux.GroupCode
            lUsr.PositionCode = aux.PositionCode

            If validaHoraYFecha(lUsr) Then
                Me.Close()
            Else
                ' A user found but outside the allowed schedule is marked with level 99 and Existe
                ' False. The dialog stays open for another try.
                lUsr.Nivel = 99
                lUsr.Existe = False
            End If
        Else
            ' Keeps the typed credentials on the failed user so a caller can still see what was
            ' entered when Obligatorio is False.
            lUsr.Login = txtUsuario.Text
            lUsr.Password = txtPassword.Text
            lUsr.Nivel = 99
            lUsr.Existe = False

            If _obligatorio Then
                MessageBox.Show("No se encontró ningún Usuario con esa Contraseña", "Validar Usuario", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtPassword.Focus()
            Else
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btn_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancelar.Click
        bSalir = True
        Me.Close()
    End Sub

    Private Sub txtUsuario_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsuario.KeyPress
        ' Enter moves focus to the next control in tab order instead of submitting the form.
        If e.KeyChar = ControlChars.Cr Then
            'Tecla enter
            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtPassword_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPassword.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            'Tecla enter

            Me.ProcessTabKey(True)
        End If
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        ' F1 opens help for the password box using the login_password help entry.
        If e.KeyCode = Keys.F1 Then
            'tecla F1

            ayudaF1_(txtPassword, ayudasNombre.login_password)
        End If
    End Sub

    Private Sub txtUsuario_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUsuario.KeyDown
        ' This local object shadows the lUsr field and only serves as a level 1 user passed to the
        ' help routine, leaving the dialog's own user untouched.
        Dim lUsr As New CLS_USUARIO()
        lUsr.Nivel = 1
        If e.KeyCode = Keys.F1 Then
            'tecla F1

            ayudaF1_(txtUsuario, lUsr)
        End If
    End Sub

    Private Sub txtUsuario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUsuario.GotFocus
        ' Selects the existing text on focus, so typing replaces it.
        txtUsuario.SelectAll()
    End Sub

    Private Sub txtPassword_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.GotFocus
        txtPassword.SelectAll()
    End Sub

    ''' <summary>
    ''' Applies three checks in order and stops at the first failure after showing a message: day of
    ''' month, weekday flag, then time window.
    ''' </summary>
    Private Function validaHoraYFecha(ByVal lUsr As CLS_USUARIO) As Boolean
        Try
            validaHoraYFecha = True

            Dim dDia As Date = Date.Now()
            ' Today's day of month must lie between DiaInicio and DiaFin inclusive. With 5 and 20,
            ' the 3rd or the 21st is rejected.
            Dim bFalso As Boolean = (dDia.Day < lUsr.DiaInicio Or Date.Now.Day > lUsr.DiaFin)
            If bFalso Then
                MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (False)
            End If

            Dim wd As System.DayOfWeek = Date.Now.DayOfWeek

            ' Each DayOfWeek value from 0 for Sunday to 6 for Saturday selects the matching
            ' weekday flag on the user.
            Select Case wd
                Case 0 'System.DayOfWeek.Sunday
                    If Not lUsr.Domingo Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 1 'System.DayOfWeek.Monday
                    If Not lUsr.Lunes Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 2 'System.DayOfWeek.Tuesday
                    If Not lUsr.Martes Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 3 'System.DayOfWeek.Wednesday
                    If Not lUsr.Miercoles Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 4 'System.DayOfWeek.Thursday
                    If Not lUsr.Jueves Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 5 'System.DayOfWeek.Friday
                    If Not lUsr.Viernes Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case 6 'System.DayOfWeek.Saturday
                    If Not lUsr.Sabado Then
                        MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (False)
                    End If
                Case Else
            End Select

            ' The time window is compared as text. Because every part is zero padded to two
            ' digits, ordinal order matches time order.
            Dim sHoraActual As String = Format(Now, "HH:mm:ss")
            Dim shorai As String = Format(lUsr.HoraInicial, "00") & ":" & Format(lUsr.MinutoInicial, "00")
            Dim shoraf As String = Format(lUsr.HoraFinal, "00") & ":" & Format(lUsr.MinutoFinal, "00")

            ' The current "HH:mm:ss" is compared with a start of "HH:mm". With a start of 08:30,
            ' "08:29:59" is rejected, and "08:30:00" passes because it is longer with an equal
            ' prefix. Only the first five characters are compared with the end, so an end of 18:00
            ' still allows 18:00:59.
            Dim bFalso2 As Boolean = (sHoraActual < shorai) Or (Strings.Left(sHoraActual, 5) > shoraf)
            If bFalso2 Then
                MessageBox.Show("El Usuario no puede acceder al sistema el día de hoy.", "Seguridad del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return (False)
            End If
            Return (True)
        Catch ex As Exception
            ' Any exception during the checks is reported to the user with its message.
            MessageBox.Show("Error al validar usuario: " & ex.Message)
        End Try
    End Function

    Private Sub txtUsuario_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUsuario.TextChanged

    End Sub
End Class
End Namespace
