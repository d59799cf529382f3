' Provides a user-to-user messaging control with two modes, chosen by the constructor's write
' flag. In compose mode the user types semicolon-separated recipient initials, and GetDestinos
' resolves them into three parallel arrays (ids, emails, email preference). The send handler reads
' those arrays to save one message per recipient and optionally email it. In read mode the control
' loads the user's messages into a bound DataTable and pages through them, and a one-shot timer
' changes each shown message's status from "P" to "N". Escape or a successful send raises
' RegresarClick and disposes the control.
Option Strict Off
Namespace Controls
Public Class CTRL_MENSAJES

#Region "Constructores"

    ''' <summary>
    ''' Designer constructor; it leaves _User and mMsg unset, and Form_Load, the send handler and
    ''' the lookups all read them.
    ''' </summary>
    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Opens in compose mode, because m_PermisoEscritura keeps its default of True.
    ''' </summary>
    Public Sub New(ByVal User As EVRERA.Classes.CLS_USUARIO)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me._User = User
        Me.mMsg = New CLS_MENSAJE
    End Sub
    ''' <summary>
    ''' Escribir = False selects read mode in Form_Load; True gives the same compose mode as the
    ''' one-argument constructor.
    ''' </summary>
    Public Sub New(ByVal User As EVRERA.Classes.CLS_USUARIO, ByVal Escribir As Boolean)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me._User = User
        Me.mMsg = New CLS_MENSAJE
        Me.m_PermisoEscritura = Escribir

    End Sub

#End Region

#Region "Eventos"

    ''' <summary>
    ''' Raised only by Limpiar, just before the control disposes itself, so the host can react while
    ''' the control still exists.
    ''' </summary>
    Public Delegate Sub RegresarClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)

    ' Defina el evento.
    Public Event RegresarClick As RegresarClickEventHandler

#End Region

#Region "Atributos"
    Private _User As EVRERA.Classes.CLS_USUARIO
    Private mMsg As CLS_MENSAJE
    ''' <summary>
    ''' Set only in read mode by CargarListaMsg; the delete, navigation and timer code all index it
    ''' by the BindingContext position.
    ''' </summary>
    Private mdtMsg As DataTable
    ''' <summary>
    ''' Chooses the mode in Form_Load; in read mode cmdRegresar ends up disabled, and the other
    ''' handlers test that button as their "composing" flag.
    ''' </summary>
    Private m_PermisoEscritura As Boolean = True
    Private m_UpdateTime As Boolean = True
    ''' <summary>
    ''' Created only in read mode; each tick turns it off again, so it fires once per enable, and
    ''' the navigation buttons re-enable it.
    ''' </summary>
    Private _timer As Windows.Forms.Timer
    Private mCount As Integer
    ''' <summary>
    ''' mIdList, mEmail and mUseM are parallel arrays rebuilt by GetDestinos and GetAutor; index k
    ''' holds the k-th resolved recipient, and each array always has one spare slot at the end.
    ''' </summary>
    Private mIdList() As Integer
    Private mEmail() As String
    Private mUseM() As String

#End Region

#Region "Procedimientos"
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Compose mode fills the sender from the logged-in user and keeps the origin fixed;
            ' TxtOrigen.Tag carries the user id that the send handler converts with CInt.
            If m_PermisoEscritura Then
                Me.TxtDe.Text = Me._User.Nombre
                Me.TxtOrigen.Text = Me._User.Nombre
                Me.TxtOrigen.Tag = Me._User.ID
                Me.TxtOrigen.ReadOnly = True
                'Habilitar o deshabilitar botones
                Me.cmdBorrar.Enabled = False
                Me.cmdTransfer.Enabled = False
                Me.cmdCancelar.Enabled = False
                Me.pnlNavegador.Visible = False
                Me.lblDate.Text = Now.ToLongDateString()
                Me.txtPara.Focus()
            Else
                'caso de cuando solo se consulta
                Me._timer = New Windows.Forms.Timer

                AddHandler Me._timer.Tick, AddressOf Timer_Tick
                Me._timer.Interval = 1000
                Me._timer.Enabled = True
                'Habilitar o deshabilitar botones
                Me.cmdRegresar.Enabled = False
                Me.cmdEscribir.Enabled = False
                Me.cmdTransfer.Enabled = False
                Me.cmdCancelar.Enabled = False

                ' The recipient boxes show the current user, because the list below holds the
                ' messages for this user's id.
                Me.txtPara.Text = Me._User.Iniciales
                Me.txtBuscar.Text = Me._User.Nombre
                Me.CargarListaMsg()
                Me.txtPara.ReadOnly = True
                Me.txtBuscar.ReadOnly = True
                Me.TxtDe.ReadOnly = True
                Me.TxtOrigen.ReadOnly = True
                Me.chkConfirmation.Enabled = False
                Me.chkSend.Enabled = False
                Me.txtBody.ReadOnly = True

                Me.cmdSiguiente.Focus()

            End If
        Catch ex As Exception
            MessageBox.Show("Error : " & ex.Message)
        End Try
    End Sub
    Private Sub EnviarMailToolStripMenuItem(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegresar.Click
        Try
            ' Only a blank box is rejected here; text that names no known user is caught by the
            ' zero count from GetDestinos.
            If Me.txtPara.Text.Trim.Length = 0 Then
                MessageBox.Show("Debes capturar el nombre del destino", "CPNUC")
                Me.txtPara.Focus()
                Exit Sub
            End If

            ' GetDestinos both counts the recipients that resolved and refills mIdList, mEmail and
            ' mUseM, so the loop below must run after this call.
            Dim _IdDestino As Integer = Me.GetDestinos(Me.txtPara.Text.Trim)
            Dim _Flag As Boolean
            If _IdDestino = 0 Then
                _Flag = True
            End If
            If _Flag Then
                MessageBox.Show("Destino no valido, Debes seleccionar un destino valido", "CPNUC")
                Me.txtPara.Focus()
                Exit Sub
            End If

            ' The same mMsg instance is reused for every recipient; only Destino changes inside
            ' the loop, and each Save stores one copy.
            Me.mMsg.NombreOrigen = Me.TxtOrigen.Text
            Me.mMsg.Origen = CInt(Me.TxtOrigen.Tag)
            Me.mMsg.Sender = Me.TxtDe.Text
            Me.mMsg.Hora = Now.ToShortTimeString
            Me.mMsg.TipoMsg = "T"
            Me.mMsg.Status = "P"
            Me.mMsg.Confirmacion = Me.chkConfirmation.Checked

            Me.mMsg.Linea1 = Me.txtBody.Text

            Dim i As Integer
            ' Runs once per resolved recipient. For "AB;XX;CD" where XX is unknown, the count is 2
            ' and indexes 0 and 1 hold AB and CD, so unresolved entries leave no gaps.
            For i = 1 To _IdDestino

                Me.mMsg.Destino = Me.mIdList(i - 1)
                Me.mMsg.Save()

                ' Email goes out when the user ticked chkSend or the recipient's stored UseEmail
                ' value compares equal to 1. Option Strict Off allows that string-to-number
                ' comparison.
                Dim _Flag3 As Boolean = Me.chkSend.Checked Or Me.mUseM(i - 1) = 1
                If _Flag3 Then
                    Me.SendMail2Mail(Me.mMsg, Me.mEmail(i - 1))
                End If
            Next

            MessageBox.Show("La información ha sido ingresada correctamente", "INFORMACIÓN", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Clicking cmdNuevo runs Limpiar, so after a successful send the control raises
            ' RegresarClick and disposes itself.
            Me.cmdNuevo.PerformClick()
        Catch ex As Exception
            MessageBox.Show("error al realizar la operación : " & ex.Message)
        End Try
    End Sub


    Private Sub cmdEscribir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEscribir.Click
        Me.m_UpdateTime = False
        Me._F4Origen()
        Me.m_UpdateTime = True
    End Sub

    Private Sub cmdBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.Click
        Dim _Flag As Boolean
        Try
            ' With an empty table nothing is deleted, so Rows(Position) is never read when there
            ' are no rows.
            If Me.mdtMsg.Rows.Count > 0 Then
                _Flag = True
            End If
            If _Flag Then
                ' The current row is the one the CurrencyManager points at. It is deleted in
                ' storage first and then removed from the local table, so the bound controls move
                ' to a neighbouring row.
                Dim _row As DataRow = Me.mdtMsg.Rows(Me.BindingContext(Me.mdtMsg).Position)

                Me.mMsg.Id = CInt(_row("ID"))
                Me.mMsg.Delete()

                Me.mdtMsg.Rows.Remove(_row)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al tratar de borrar el mensaje actual" & ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub cmdTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTransfer.Click

    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click

    End Sub

    ''' <summary>
    ''' Despite the name, this does not reset the fields; Limpiar closes the control.
    ''' </summary>
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Me.Limpiar(sender)
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Dim _BM As BindingManagerBase = Me.BindingContext(Me.mdtMsg)

        ' Stops at the first row. After moving, the date label is reformatted, because its binding
        ' to Fecha shows the raw value, and the timer is re-armed so this message's status is
        ' checked too.
        If _BM.Position > 0 Then
            _BM.Position -= 1
            Dim _pos As Integer = Me.BindingContext(Me.mdtMsg).Position
            If _pos >= 0 Then

                Me.lblDate.Text = CDate(Me.mdtMsg.Rows(Me.BindingContext(Me.mdtMsg).Position)("Fecha")).ToLongDateString
                Me._timer.Enabled = True
            End If
        End If
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Dim _BM As BindingManagerBase = Me.BindingContext(Me.mdtMsg)
        ' Stops at the last row; with 3 rows, positions 0 to 2 are valid, so the move happens only
        ' while Position < 2.
        If _BM.Position < Me.mdtMsg.Rows.Count - 1 Then
            _BM.Position += 1
            Dim _pos As Integer = Me.BindingContext(Me.mdtMsg).Position
            If _pos >= 0 Then
                Me.lblDate.Text = CDate(Me.mdtMsg.Rows(Me.BindingContext(Me.mdtMsg).Position)("Fecha")).ToLongDateString
                Me._timer.Enabled = True
            End If
        End If

    End Sub

    Private Sub txtPara_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPara.KeyDown
        If e.KeyCode = Keys.F4 Then
            Me.m_UpdateTime = False
            ' F4 opens the user lookup only while composing; in read mode cmdRegresar is disabled
            ' and the key does nothing.
            If Me.cmdRegresar.Enabled Then Me._F4x()
            Me.m_UpdateTime = True
        End If
    End Sub

    Private Sub txtPara_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPara.DoubleClick
        Me.m_UpdateTime = False
        If Me.cmdRegresar.Enabled Then Me._F4x()
        Me.m_UpdateTime = True

    End Sub

    Private Sub txtBuscar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBuscar.KeyDown
        If e.KeyCode = Keys.F4 Then
            m_UpdateTime = False
            If Me.cmdRegresar.Enabled Then Me._FindAutor()
            m_UpdateTime = True
        End If
    End Sub

    Private Sub txtBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.DoubleClick
        m_UpdateTime = False
        If Me.cmdRegresar.Enabled Then Me._FindAutor()
        m_UpdateTime = True
    End Sub

    Private Sub TxtDe_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtDe.KeyDown
        If e.KeyCode = Keys.F4 Then
            m_UpdateTime = False
            If Me.cmdRegresar.Enabled Then Me._F4Origen()
            m_UpdateTime = True
        End If

    End Sub

    Private Sub TxtDe_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDe.DoubleClick
        m_UpdateTime = False
        If Me.cmdRegresar.Enabled Then Me._F4Origen()
        m_UpdateTime = True

    End Sub

    ''' <summary>
    ''' Shows a lookup over all users filtered by the text in txtPara. A non-empty result replaces
    ''' txtPara and is resolved through GetDestinos, which also writes the names into txtBuscar; an
    ''' empty result clears both boxes.
    ''' </summary>
    Private Sub _F4x()
        Try
            Dim _dtu As DataTable = EVRERA.Classes.CLS_USUARIO.GetAllUsuario_()
            Dim _Nombre As String
            _Nombre = Funciones.ayudaMultiplex_(_dtu, Me.txtPara.Text.Trim, "Buscar Usuarios por nombre ", "NOMBRE", "Nombre", "INICIALES", "Iniciales", String.Empty, String.Empty, String.Empty, String.Empty)
            Dim _Flag As Boolean = _Nombre.Length > 0

            If _Flag Then
                Me.txtPara.Text = _Nombre
                Me.GetDestinos(Me.txtPara.Text.Trim)
            Else
                Me.txtPara.Text = String.Empty
                Me.txtBuscar.Text = String.Empty
            End If

        Catch ex As Exception
            MessageBox.Show("Error al cargar la lista de Usuarios" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The reverse of _F4x: it looks users up from txtBuscar and resolves the choice through
    ''' GetAutor, which fills txtPara with initials and refills the recipient arrays.
    ''' </summary>
    Private Sub _FindAutor()
        Try
            Dim _dtu As DataTable = EVRERA.Classes.CLS_USUARIO.GetAllUsuario_()
            Dim _Nombre As String
            _Nombre = Funciones.ayudaMultiplex_(_dtu, Me.txtBuscar.Text.Trim, "Buscar Usuarios por inicial ", "INICIALES", "Iniciales", "NOMBRE", "Nombre", String.Empty, String.Empty, String.Empty, String.Empty)
            Dim _Flag As Boolean = _Nombre.Length > 0

            If _Flag Then
                Me.txtBuscar.Text = _Nombre
                Me.GetAutor(Me.txtBuscar.Text.Trim)
            Else
                Me.txtPara.Text = String.Empty
                Me.txtBuscar.Text = String.Empty
            End If

        Catch ex As Exception
            MessageBox.Show("Error al cargar la lista de Usuarios" & ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' The lookup returns a whole row, or Nothing on no choice; only its INICIALES value is copied
    ''' into TxtDe, and no choice leaves TxtDe unchanged.
    ''' </summary>
    Private Sub _F4Origen()
        Try
            Dim _dtu As DataTable = EVRERA.Classes.CLS_USUARIO.GetAllUsuario_()
            Dim _Nombre As DataRow

            _Nombre = Funciones.ayudaF4x_(_dtu, Me.TxtDe.Text.Trim, "Buscar Usuarios por nombre ", "INICIALES", "Iniciales", "NOMBRE", "Nombre", String.Empty, String.Empty, String.Empty, String.Empty)
            Dim _Flag As Boolean = _Nombre IsNot Nothing

            If _Flag Then
                Me.TxtDe.Text = CStr(_Nombre("INICIALES"))
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar la lista de Usuarios" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Called from Timer_Tick for messages that asked for confirmation. A Yes answer saves a new
    ''' message addressed to TxtOrigen.Tag, which in read mode is bound to the current message's
    ''' Origen, so the notice goes back to that message's origin user.
    ''' </summary>
    Private Sub cmdS_Click()
        Dim resp As Boolean
        Try
            resp = MessageBox.Show("Seguro de cancelar el mensaje actual? , todos los cambios se perderan", "AVISO", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes

            If resp Then
                ' All fields of the shared mMsg are overwritten here. Timer_Tick then sets Id and
                ' Status on the same object for the status update.
                Me.mMsg.Destino = CInt(Me.TxtOrigen.Tag)
                Me.mMsg.NombreOrigen = Me._User.Nombre
                Me.mMsg.Origen = Me._User.ID
                Me.mMsg.Sender = Me._User.Nombre
                Me.mMsg.Hora = Now.ToShortTimeString
                Me.mMsg.TipoMsg = "T"
                Me.mMsg.Status = "P"
                Me.mMsg.Confirmacion = False
                Me.mMsg.Linea1 = "El Usuario " & Me._User.Nombre & " ha cancelado el mensaje del : " & DateTime.Now.ToShortDateString
                Me.mMsg.Save()
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cancelar el mensaje : " & ex.Message)
        End Try

    End Sub
    Private Sub CargarListaMsg()
        Dim _fecha As DateTime
        Me.mdtMsg = CLS_MENSAJE.GetAllMessageByUser_(Me._User.ID)

        ' Bindings are added only when rows exist, so an empty list shows a notice and leaves the
        ' controls unbound. Each binding is added once per load; adding it again to the same
        ' property would throw.
        If Me.mdtMsg.Rows.Count > 0 Then
            Me.TxtDe.DataBindings.Add("Text", Me.mdtMsg, "Sender")
            Me.TxtOrigen.DataBindings.Add("Text", Me.mdtMsg, "Sender")
            Me.TxtOrigen.DataBindings.Add("Tag", Me.mdtMsg, "Origen")
            Me.chkConfirmation.DataBindings.Add("Checked", Me.mdtMsg, "Confirmacion")
            Me.lblDate.DataBindings.Add("Text", Me.mdtMsg, "Fecha")
            Me.txtBody.DataBindings.Add("Text", Me.mdtMsg, "Linea1")

            ' Replaces the raw Fecha text from the binding with the long date format of the first
            ' row.
            _fecha = CDate(Me.mdtMsg.Rows(Me.BindingContext(Me.mdtMsg).Position)("Fecha"))
            Me.lblDate.Text = _fecha.ToLongDateString

        Else
            MessageBox.Show("No hay mensajes", "INFORMACIÓN", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disabled first so a slow update or the confirmation dialog cannot be re-entered by the
        ' next tick.
        _timer.Enabled = False
        Dim pos As Integer = Me.BindingContext(Me.mdtMsg).Position
        If pos >= 0 Then
            Dim _Msg As String = Me.mdtMsg.Rows(pos)("Status")
            Dim _Conf As Boolean = Me.mdtMsg.Rows(pos)("Confirmacion")
            ' Only rows still in status "P" are handled. The local row is set to "N" as well as
            ' the stored one, so revisiting the row later skips it without another prompt or
            ' update.
            If _Msg = "P" Then
                If _Conf Then
                    Me.cmdS_Click()
                End If

                Me.mMsg.Id = Me.mdtMsg.Rows(pos)("ID")
                Me.mMsg.Status = "N"
                Me.mMsg.UpdateStatus()
                Me.mdtMsg.Rows(pos)("Status") = "N"
            End If

        End If
    End Sub
    ''' <summary>
    ''' Carriage returns in the body become '#' and the "FORMAT('text')=" marker is removed before
    ''' sending. The return value is Funciones.SendMail's result, or -1 after a failure has been
    ''' shown.
    ''' </summary>
    Private Function SendMail2Mail(ByVal MessagE As CLS_MENSAJE, ByVal Email As String) As Integer
        Try
            Dim _msg As String = MessagE.Linea1
            _msg = _msg.Replace(Chr(13), "#"c)
            _msg = _msg.Replace("FORMAT('text')=", String.Empty)

            Dim _Body As String = "Este un mensaje enviado por CPNUC,<Br> Fue escrito por el usuario " & MessagE.Sender & " el día " & MessagE.Fecha.ToString

            Return Funciones.SendMail(_Body, Email, _msg)

        Catch ex As Exception
            MessageBox.Show("error al mandar el correo : " & ex.Message)
            Return -1
        End Try
    End Function

    Private Sub txtPara_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPara.LostFocus
        ' In read mode the recipient text is fixed, so leaving the box must not re-resolve it or
        ' overwrite txtBuscar.
        Dim _Flag As Boolean = Not Me.cmdRegresar.Enabled
        If _Flag Then Exit Sub

        Me.lblAyuda.Text = String.Empty

        Try
            Dim _Flag2 As Boolean = Me.txtPara.Text.Trim <> String.Empty

            ' Blank text is not resolved, so leaving an empty box keeps the arrays from the
            ' previous lookup.
            If _Flag2 Then Me.GetDestinos(Me.txtPara.Text.Trim)
        Catch ex As Exception
            MessageBox.Show("Error al convertil el nombre del usuario : " & ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub txtBuscar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.LostFocus
        Dim _Flag As Boolean = Me.cmdRegresar.Enabled

        If _Flag Then
            Me.lblAyuda.Text = String.Empty

            Try
                Dim _Flag2 As Boolean = Me.txtBuscar.Text.Trim <> String.Empty

                If _Flag2 Then Me.GetAutor(Me.txtBuscar.Text.Trim)
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al convertil el nombre del usuario : {0}", ex.Message))
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Splits on semicolons and looks each trimmed piece up as user initials. Resolved names, and
    ''' "ERROR#" for unknown non-blank pieces, are joined into txtBuscar with ';'. Example: "AB;;ZZ"
    ''' with AB known and ZZ unknown gives "Name;ERROR#;" and returns 1. On an exception it returns
    ''' 0 and the arrays hold only what was filled so far.
    ''' </summary>
    Private Function GetDestinos(ByVal mDestino As String) As Integer
        Dim mDest() As String = mDestino.Split(Chr(59))
        Dim mName As String = String.Empty
        Dim Resp As Integer = 0
        Dim Flag As Boolean
        Dim _usr As EVRERA.Classes.CLS_USUARIO

        ' Each call starts the arrays over with one slot, so earlier recipients never carry over.
        ReDim Me.mIdList(0)
        ReDim Me.mEmail(0)
        ReDim Me.mUseM(0)

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim i As Integer
            For i = 1 To mDest.Length
                _usr = EVRERA.Classes.CLS_USUARIO.GetUsuaurioByIniciales_(mDest(i - 1).Trim)

                Flag = _usr Is Nothing

                If Flag Then
                    If mDest(i - 1).Trim.Length > 0 Then mName = mName & "ERROR#;"
                Else
                    mName = mName & _usr.Nombre.Trim & ";"
                    Resp += 1

                    ' Writes into the spare slot, then grows each array by one. After n hits, each
                    ' array has n+1 elements and the last one is empty.
                    Me.mIdList(Resp - 1) = _usr.ID
                    Me.mEmail(Resp - 1) = _usr.Correo
                    Me.mUseM(Resp - 1) = _usr.UseEmail
                    ReDim Preserve Me.mIdList(Resp)
                    ReDim Preserve Me.mEmail(Resp)
                    ReDim Preserve Me.mUseM(Resp)
                End If

            Next

            Me.txtBuscar.Text = mName
            Return Resp

        Catch ex As Exception
            MessageBox.Show("Error al convertir las iniciales : " & ex.Message, "CPNUC")
            Return 0
        Finally
            Me.Cursor = Cursors.Default
        End Try


    End Function
    ''' <summary>
    ''' Mirror of GetDestinos, but it looks each piece up by user name and writes the resolved
    ''' initials into txtPara. That keeps txtPara in the initials form the send handler later
    ''' resolves again.
    ''' </summary>
    Private Function GetAutor(ByVal mAutor As String) As Integer
        Dim mAut() As String = mAutor.Split(Chr(59))
        Dim mName As String = String.Empty
        Dim Resp As Integer = 0
        Dim Flag As Boolean
        Dim _usr As EVRERA.Classes.CLS_USUARIO

        ReDim Me.mIdList(0)
        ReDim Me.mEmail(0)
        ReDim Me.mUseM(0)


        Try
            Me.Cursor = Cursors.WaitCursor
            Dim i As Integer
            For i = 1 To mAut.Length
                _usr = EVRERA.Classes.CLS_USUARIO.GetUserByName_(mAut(i - 1).Trim)

                Flag = _usr Is Nothing
                If Flag Then
                    If mAut(i - 1).Trim.Length > 0 Then mName = mName & "ERROR#;"
                Else
                    mName = mName & _usr.Iniciales.Trim & ";"
                    Resp += 1
                    Me.mIdList(Resp - 1) = _usr.ID
                    Me.mEmail(Resp - 1) = _usr.Correo
                    Me.mUseM(Resp - 1) = _usr.UseEmail

                    ReDim Preserve Me.mIdList(Resp)
                    ReDim Preserve Me.mEmail(Resp)
                    ReDim Preserve Me.mUseM(Resp)
                End If
            Next

            Me.txtPara.Text = mName
            Return Resp
        Catch ex As Exception
            MessageBox.Show("Error al convertir los Usuarios : " & ex.Message, "CPNUC")
            Return 0
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' The help text shows only while composing; TxtDe_LostFocus clears it unconditionally, and the
    ''' other two boxes clear it only in compose mode.
    ''' </summary>
    Private Sub txtPara_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPara.GotFocus
        Dim _Flag As Boolean = Me.cmdRegresar.Enabled

        If _Flag Then
            Me.lblAyuda.Text = "ESPECIFICAR DESTINO(S) " & vbCrLf & "SI ES MAS DE UNA USAR ';' SIN ESPACIOS "
        End If
    End Sub

    Private Sub txtBuscar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.GotFocus
        Dim _Flag As Boolean = Me.cmdRegresar.Enabled
        If _Flag Then
            Me.lblAyuda.Text = "BUSCAR USUARIO POR NOMBRE"
        End If

    End Sub

    Private Sub TxtDe_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDe.GotFocus
        Dim _Flag As Boolean = Me.cmdRegresar.Enabled

        If _Flag Then
            Me.lblAyuda.Text = "BUSCAR USUARIO POR NOMBRE"
        End If
    End Sub

    Private Sub TxtDe_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDe.LostFocus
        Me.lblAyuda.Text = String.Empty
    End Sub
#End Region

    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the control the same way as cmdNuevo, with no prompt, so any message being
        ' typed is dropped.
        Dim _Flag As Boolean = e.KeyCode = Keys.Escape
        If _Flag Then
            Me.Limpiar(sender)
        End If
    End Sub

    Private Sub Limpiar(ByVal sender As Object)
        ' The event is raised before Dispose so handlers run while the control and its data are
        ' still usable.
        RaiseEvent RegresarClick(sender, New System.EventArgs())
        Me.Dispose(True)
    End Sub

End Class
End Namespace
