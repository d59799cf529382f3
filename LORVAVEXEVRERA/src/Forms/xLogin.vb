Imports LORVAVEX.EVRERA.Classes

Namespace Forms
''' <summary>
''' Esta forma es utilizada Cuando el usuario desea entrar a la aplicación
''' </summary>
''' <remarks></remarks>
Public Class xLogin

    '''Nota: si "bSalir" es true, entonces el usuario canceló la operación
    Public bSalir As Boolean = False

    ' Instancia de la clase USUARIO
    Private mUsuario As CLS_USUARIO

    ' Constructor para la forma
    Public Sub New()

        ' Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ' Inicializar objeto de la clase Usuario
        mUsuario = New CLS_USUARIO()

    End Sub

    ' Constructor para la forma
    Public Sub New(ByVal usr As CLS_USUARIO)

        ' Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        ' Inicializar objeto de la clase Usuario
        mUsuario = usr

    End Sub
    ' Propiedad de la claes Usuario
    Public ReadOnly Property Usuario() As CLS_USUARIO
        Get
            Return Me.mUsuario
        End Get
    End Property

    ' Propiedad que nos indica si se requiere validar el usuario para iniciar el sistema
    ' Si es software de ayuda, entonces no se requiere validar, pero debe mostrar este formulario
    Private mValidacionObligatoria As Boolean = True  ' Valor por omisión, siempre se debe validar
    ''' <summary>
    ''' When False, an unknown user closes the form without a warning instead of being asked to
    ''' retry.
    ''' </summary>
    Public Property Obligatorio() As Boolean
        Get
            Return mValidacionObligatoria
        End Get
        Set(ByVal Value As Boolean)
            mValidacionObligatoria = Value
        End Set
    End Property

    ' EVENTO  -  Botón de Aceptar
    Private Sub bbtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbtnOk.Click
        Dim mUser As CLS_USUARIO
        Dim ExisteUsuario As Boolean

        ' Verificar si existe el usuario
        ExisteUsuario = CLS_USUARIO.ExistUsuario_(txtLogin.Text, txtPasswd.Text)

        If ExisteUsuario = True Then

            ' The user is looked up by login only, after ExistUsuario_ has already matched the
            ' login and password together.
            mUser = CLS_USUARIO.GetUsuaurioByLogin_(txtLogin.Text)
            '   Objeto Usuario
            Me.mUsuario.ID = mUser.ID
            ' Fields are copied into the existing mUsuario instead of replacing it, so an object
            ' passed to New(usr) is filled in and the caller sees the result through its own
            ' reference.
            Me.mUsuario.Nombre = mUser.Nombre
            Me.mUsuario.Iniciales = mUser.Iniciales
            'Datos de Cuenta
            Me.mUsuario.Login = mUser.Login
            Me.mUsuario.Password = mUser.Password
            Me.mUsuario.Nivel = mUser.Nivel
            Me.mUsuario.Puesto = mUser.Puesto
            Me.mUsuario.Correo = mUser.Correo
            'Dias Semanales
            Me.mUsuario.DiaInicio = mUser.DiaInicio
            Me.mUsuario.DiaFin = mUser.DiaFin
            'Horas y Minutos
            Me.mUsuario.HoraInicial = mUser.HoraInicial
            Me.mUsuario.HoraFinal = mUser.HoraFinal
            Me.mUsuario.MinutoInicial = mUser.MinutoInicial
            Me.mUsuario.MinutoFinal = mUser.MinutoFinal
            'Dia a Dia
            Me.mUsuario.Domingo = mUser.Domingo
            Me.mUsuario.Lunes = mUser.Lunes
            Me.mUsuario.Martes = mUser.Martes
            Me.mUsuario.Miercoles = mUser.Miercoles
            Me.mUsuario.Jueves = mUser.Jueves
            Me.mUsuario.Viernes = mUser.Viernes
            Me.mUsuario.Sabado = mUser.Sabado
            'Existe
            Me.mUsuario.Existe = True
            ' Permisos
            Me.mUsuario.Permisos = mUser.Permisos

            ' Id Grupo
            Me.mUsuario.GroupId = mUser.GroupId
            ' Codigo Grupo
            Me.mUsuario.GroupCode = mUser.GroupCode
            ' Calve del Empleado
            Me.mUsuario.PositionCode = mUser.PositionCode

            ' Verificar el horario de acceso del usuario
            If ValidarHorarioAcceso_(mUsuario) = True Then

                '   Cerrar la forma
                Me.Close()
            Else
                Me.mUsuario.Nivel = 99
                Me.mUsuario.Existe = False
            End If

        Else

            ' Credentials that did not match are kept, with Nivel 99 and Existe False. When
            ' validation is not required, the caller receives this object unvalidated.
            Me.mUsuario.Login = txtLogin.Text
            Me.mUsuario.Password = txtPasswd.Text
            Me.mUsuario.Nivel = 99
            Me.mUsuario.Existe = False

            ' Consulta
            If mValidacionObligatoria = True Then
                ' The login is kept, so focus goes to the password for another attempt.
                MessageBox.Show("El usuario NO existe dentro del sistema" & vbCrLf & "Intente con otro", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtPasswd.Focus()
            Else
                '   Cerrar la forma
                Me.Close()
            End If
        End If

    End Sub

    ' EVENTO  -  Boton CANCELAR
    Private Sub bbtnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bbtnCancelar.Click
        ' Close leaves DialogResult untouched on the accept path, so callers tell a cancel apart
        ' from a login through bSalir. Escape also runs this handler, because the button is the
        ' form's CancelButton.
        bSalir = True
        Me.Close()

    End Sub

    ' EVENTO    - Obtiene el foco
    Private Sub GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtLogin.GotFocus, txtPasswd.GotFocus
        ' sender is typed Object, so this call is late-bound. Selecting all lets the user
        ' overwrite the field by typing.
        sender.SelectAll()

    End Sub

    ' EVENTO - Muestra el diccionario de datos
    Private Sub TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLogin.KeyDown
        ' A separate user with Nivel 1 is given to the help, not mUsuario, which is not validated
        ' yet.
        Dim oUsuario As New CLS_USUARIO
        oUsuario.Nivel = 1
        If e.KeyCode = Keys.F1 Then
            ayudaF1_(txtLogin, oUsuario)
        End If

    End Sub

    'evento Cuando pulsa el enter que le de taBKEY
    Private Sub txtLogin_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogin.KeyPress, txtPasswd.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            ' Enter moves through the tab order: login, then password, then Entrar. It never
            ' submits the form by itself.
            Me.ProcessTabKey(True)
        End If
    End Sub

    ' EVENTO    - Muestra el diccionario de datos
    Private Sub txtPasswd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPasswd.KeyDown
        If e.KeyCode = Keys.F1 Then
            ayudaF1_(txtPasswd, "Password")
        End If

    End Sub

    ' FUNCIÓN   -   Validar el rango de horario de acceso en el que el Usuario PUEDE entrar al sistema
    Private Function ValidarHorarioAcceso_(ByVal _User As CLS_USUARIO) As Boolean
        Try
            Dim _Fecha As Date
            Dim DiaNumero As Boolean
            Dim HoraRango As Boolean
            Dim Dia As System.DayOfWeek
            Dim Hora_Actual As String
            Dim Inicial As String
            Dim Final As String

            ValidarHorarioAcceso_ = True

            'Inicilizar Valores
            DiaNumero = False
            HoraRango = False

            'Validar Rango de Dias
            _Fecha = Date.Now
            ' Both ends are inclusive. With DiaInicio 1 and DiaFin 15, days 1 to 15 pass and day
            ' 16 is rejected. The range does not wrap past the end of the month.
            DiaNumero = (_Fecha.Day < _User.DiaInicio) Or (_Fecha.Day > _User.DiaFin)

            ' Every rejection shows the same message, so the user cannot tell which rule failed.
            If (DiaNumero = True) Then
                MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return (False)
            End If

            'Validar Rango de Dia a Dia
            Select Case Date.Now.DayOfWeek
                ' The day is read from the clock again here, separately from _Fecha.
                Case System.DayOfWeek.Sunday
                    If _User.Domingo = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Monday
                    If _User.Lunes = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Tuesday
                    If _User.Martes = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Wednesday
                    If _User.Miercoles = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Thursday
                    If _User.Jueves = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Friday
                    If _User.Viernes = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

                Case System.DayOfWeek.Saturday
                    If _User.Sabado = False Then
                        MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return (False)
                    End If

            End Select

            'Validar Rango de Horas
            '       Obtiener hora actual
            Hora_Actual = Format(Now, "HH:mm")
            '       Limites Iniciales y Finales
            Inicial = Format(_User.HoraInicial, "00") & ":" & Format(_User.MinutoInicial, "00")
            ' The times are compared as "HH:mm" strings. This only orders correctly because hours
            ' and minutes are zero-padded and on a 24-hour clock, so keep the formats matched.
            ' With 08:00 to 17:30, "17:30" is admitted and "17:31" is rejected.
            Final = Format(_User.HoraFinal, "00") & ":" & Format(_User.MinutoFinal, "00")
            '       Validar Rango de Horario
            HoraRango = (Hora_Actual < Inicial) Or (Hora_Actual > Final)

            If HoraRango = True Then
                MessageBox.Show("No tiene autorización para entrar al sistema, debido a las restricciónes del horario", "Advertencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return (False)
            Else
                Return (True)
            End If

        Catch ex As Exception
            MessageBox.Show("No fué posible determinar el horario del usuario" & ex.Message)
        End Try

    End Function

    ' EVENTO    - Carga la forma
    Private Sub xLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Asignar data bindings a los controles de la forma
        ' Ambiente
        LabelControl1.DataBindings.Add("Text", [GLOBAL].CONFIG, "Ambiente")

    End Sub

End Class
End Namespace
