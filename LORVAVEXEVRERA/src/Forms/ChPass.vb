' Form that lets a user change their password. The user object passed to a constructor supplies
' the stored password to check against, and it receives the new one through SetPassword. B_Change
' runs DataValidation first, which stops at the first empty or mismatched field, warns, and
' focuses that field. Only then is the user looked up and updated, and the form disposed. The
' parameterless constructor leaves _mUSUARIO unset, so validation needs one of the other
' constructors.
Namespace Forms
Public Class ChPass

#Region "Declaraciones Globales "
    ''' <summary>
    ''' User whose stored Password is checked and whose SetPassword receives the new value; set by
    ''' the one- and two-argument constructors.
    ''' </summary>
    Dim _mUSUARIO As Classes.CLS_USUARIO
    ''' <summary>
    ''' Declared without a type, so SalirSistema is resolved late-bound at run time; assigned only
    ''' by the two-argument constructor.
    ''' </summary>
    Dim _formPermisivos
#End Region

#Region "Constructores"
    Public Sub New()
        MyBase.New()
        'llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub
    Public Sub New(ByVal mUSUARIO As Classes.CLS_USUARIO)
        MyBase.New()
        'llamada necesaria para el diseñador.
        InitializeComponent()
        _mUSUARIO = mUSUARIO
    End Sub
    Public Sub New(ByVal mUSUARIO As Classes.CLS_USUARIO, ByVal formPermisivos As Object)
        MyBase.New()
        'llamada necesaria para el diseñador.
        InitializeComponent()
        _mUSUARIO = mUSUARIO
        _formPermisivos = formPermisivos
    End Sub
#End Region

#Region "Comportamiento del Formulario"

    Private Sub ChPass_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ChPass_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter is passed to Keysend.Sendkey as "{TAB}" so that pressing it moves through the
        ' fields like Tab.
        If e.KeyCode = Keys.Enter Then
            Call LORVAVEX.EVRERA.Components.Keysend.Sendkey("{TAB}", 0)
        End If
    End Sub

#End Region

#Region "Funciones Locales"

    Private Function DataValidation() As Boolean
        If Me.txtNewerPassword.Text.Trim = String.Empty Then
            MessageBox.Show("Contraseña Nueva es un campo obligatorio", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtNewerPassword.Focus()
            Me.txtNewerPassword.SelectAll()
            Return False
        ElseIf UCase(Me.txtNewerPassword.Text.Trim) <> UCase(_mUSUARIO.Password.Trim) Then
            MessageBox.Show("La Contraseña Actual ha sido modificada", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtNewerPassword.Focus()
            Me.txtNewerPassword.SelectAll()
            Return False
        ElseIf Me.txtPassword.Text.Trim = String.Empty Then
            MessageBox.Show("Nueva Contraseña es un campo obligatorio", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtPassword.Focus()
            Me.txtPassword.SelectAll()
            Return False
        ElseIf Me.txtConfirmPassword.Text.Trim = String.Empty Then
            MessageBox.Show("Confirmar Contraseña es un campo obligatorio", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtConfirmPassword.Focus()
            Me.txtConfirmPassword.SelectAll()
            Return False
        ElseIf UCase(Me.txtPassword.Text) <> UCase(Me.txtConfirmPassword.Text) Then
            MessageBox.Show("La Nueva Contraseña no es igual a la Confirmada", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtConfirmPassword.Focus()
            Me.txtConfirmPassword.SelectAll()
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region "Eventos de Usuario"

    Private Sub B_Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Change.Click
        Try
            If Me.DataValidation = False Then Return

            ' The lookup uses the stored password, not the typed one, and the new password is
            ' written from txtPassword without trimming.
            If Classes.CLS_USUARIO.ExistUsuario_(_mUSUARIO.Login, _mUSUARIO.Password) Then
                _mUSUARIO.SetPassword(Me.txtPassword.Text)
                Me.Hide()
                MessageBox.Show("La Contraseña ha sido Actualizada", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Me.Hide()
                MessageBox.Show("No se encuentra registrado el usuario en la Base de Datos", "Cambio de Contraseña", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            ' Reached after either branch; if an exception is thrown, this is skipped and the form
            ' stays open with only the error message shown.
            Me.Dispose(True)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub B_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Cancel.Click
        ' Cancel disposes the form without validating or saving anything.
        Me.Dispose(True)
    End Sub

    Private Sub B_Logout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Logout.Click
        ' Logout is handed to the object given to the two-argument constructor.
        _formPermisivos.SalirSistema()
    End Sub

#End Region

End Class
End Namespace
