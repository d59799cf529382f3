' Provides a user control to create, edit or view one "bandera" message (CLS_MENSAJE) sent from
' the signed-in user to a destination user. The constructor arguments choose the mode, and
' Form_Load then enables or locks the fields and loads the stored record through CargarDatos. The
' destination can be picked with the F4/double-click helper or by prefix matching on leaving
' either destination box. The sorteando flag stops that matching while the helper runs. Saving
' builds the message from the fields, shifts its time and dates by the chosen priority, then
' inserts or updates. Every exit path raises an event so the host can react or navigate.
Imports LORVAVEX.EVRERA.Classes

Namespace Controls
Public Class CTRL_BANDERAS

    ''' <summary>
    ''' The host subscribes to these. Except for RegresarClick after a delete, each is raised just
    ''' before the control disposes itself, so the host must replace or move on from the control.
    ''' </summary>
    Public Event RegresarClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event NextClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PrevClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Record id of the bandera. 0 means a new record, and a positive value loads and edits (or
    ''' views) that record.
    ''' </summary>
    Dim Icre As Integer = 0
    Dim oUsuario As CLS_USUARIO
    Dim oBandera As CLS_MENSAJE
    Dim dtUsuario As DataTable
    Dim dtDestinos As DataTable

    ''' <summary>
    ''' Picks the persistence call in btnGrabar_Click: False inserts with Save, True updates with
    ''' Update. Form_Load sets it.
    ''' </summary>
    Dim Guardar As Boolean = False
    ''' <summary>
    ''' When True, the control is read-only, and both LostFocus handlers skip their destination
    ''' matching.
    ''' </summary>
    Dim Bloqueo As Boolean = False

    Dim sorteando As Boolean = True 'Se utilizan para ver si puedo o no activar los controles con ENTER y F4
    ''' <summary>
    ''' These are read only in Form_Load, so the host must set them after construction and before
    ''' the control loads.
    ''' </summary>
    Public firstRecord, lastRecord As Boolean

    Public Sub New(ByVal User As CLS_USUARIO)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        oUsuario = User
        oBandera = New CLS_MENSAJE
        Icre = 0
    End Sub

    ''' <summary>
    ''' Used for edit or view mode. The id is also stored on oBandera, so if CargarDatos finds no
    ''' record, a later Update or Delete still targets this id.
    ''' </summary>
    Public Sub New(ByVal User As CLS_USUARIO, ByVal IdBandera As Integer, ByVal Bloqueo As Boolean)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()


        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        oUsuario = User
        Icre = IdBandera
        oBandera = New CLS_MENSAJE
        ' Keeps the requested id on the message even when the lookup in CargarDatos fails.
        oBandera.Id = IdBandera
        Me.Bloqueo = Bloqueo

    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            'Validación del Nivel de Acceso
            If Not Bloqueo And Icre = 0 Then 'Alta
                dtDestinos = CLS_USUARIO.GetAllUsuario_
                btnEliminar.Enabled = False
                btnEditar.Enabled = False
                btnBuscar.Enabled = False

                cbxPrioridad.SelectedIndex = 0
                txtDestinoClave.Focus()
                Guardar = False
            ElseIf Not Bloqueo And Icre > 0 Then 'Editar
                dtDestinos = CLS_USUARIO.GetAllUsuario_
                btnEditar.Enabled = False
                btnBuscar.Enabled = False
                CargarDatos()

                cbxPrioridad.SelectedIndex = 0
                txtDestinoClave.Focus()
                Guardar = True
            Else 'Consulta


                ' Read-only mode never loads dtDestinos. The LostFocus handlers still work because
                ' they check Bloqueo before touching it.
                btnGrabar.Enabled = False
                btnEditar.Enabled = False
                btnBuscar.Enabled = False
                txtDestinoClave.ReadOnly = True
                txtNombreOrigen.ReadOnly = True
                txtLinea2.ReadOnly = True
                txtLinea3.ReadOnly = True

                dtpFechaInicio.Enabled = False
                nHor.Enabled = False
                nMin.Enabled = False
                txtLinea1.ReadOnly = True
                pMemo.Visible = True

                ' btnPrevRecord raises PrevClick, so it is disabled on the first record of the
                ' host's list.
                If (firstRecord) Then
                    btnPrevRecord.Enabled = False
                End If
                ' btnFirstRecord is wired to btnNext_Click and raises NextClick, so it is the
                ' button disabled on the last record.
                If (lastRecord) Then
                    btnFirstRecord.Enabled = False
                End If

                CargarDatos()
                cbxPrioridad.SelectedIndex = 1
            End If

        Catch ex As Exception
            MessageBox.Show("Error en el Form Load: " + ex.Message)
        End Try
    End Sub

    Private Sub CTRL_BANDERAS_KeyDown(ByVal sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' The event is raised before Dispose, so host handlers run while the control still
            ' exists.
            RaiseEvent RegresarClick(sender, New EventArgs)
            Me.Dispose(True)
        End If
    End Sub

    Private Sub btnGrabar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGrabar.Click
        Try

            ' The destination id comes from the Tag set by a lookup or by CargarDatos, not from
            ' the visible alias text. If no destination was ever chosen, the Tag is Nothing.
            oBandera.Destino = Me.txtDestinoClave.Tag
            oBandera.NombreOrigen = Me.txtNombreOrigen.Text
            oBandera.Origen = oUsuario.ID
            oBandera.Sender = oUsuario.Nombre
            oBandera.TipoMsg = "MA"
            oBandera.Status = "P"
            oBandera.Linea2 = txtLinea2.Text
            oBandera.Linea3 = txtLinea3.Text

            oBandera.Linea1 = txtLinea1.Text

            ' Both dates must be assigned before CalculoFechaPrioridad runs, because that function
            ' moves them back in place.
            oBandera.FechaInicio = dtpFechaInicio.Value
            oBandera.FechaFin = dtpFechaInicio.Value
            ' Only the time of day matters here; year 1 is never stored. Hour values outside 0–23
            ' or minutes outside 0–59 throw, and the Catch below reports the error.
            Dim fecha = New Date(1, 1, 1, Convert.ToInt32(nHor.Value), Convert.ToInt32(nMin.Value), 0)
            oBandera.Hora = CalculoFechaPrioridad(fecha)

            If Not Guardar Then
                oBandera.Save()
                MessageBox.Show("Bandera guardada satisfactoriamente.", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnSalir.PerformClick()
            Else
                oBandera.Update()
                MessageBox.Show("Bandera Actualizada satisfactoriamente.", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                btnSalir.PerformClick()
            End If

        Catch ex As Exception
            MessageBox.Show("Error al guardar: " + ex.Message)
            Exit Sub
        End Try

    End Sub

    Private Sub btnNuevo_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub btnEliminar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEliminar.Click
        Try
            Dim continuar As Boolean

            continuar = (MessageBox.Show("¿Confirma que desea eliminar la bandera?", "Confirme:", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes)
            If continuar Then
                If Icre > 0 Then
                    oBandera.Delete()

                    MessageBox.Show("Bandera eliminada.", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    RaiseEvent RegresarClick(Me, New EventArgs)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Error al eliminar: " + ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub btnEditar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditar.Click

    End Sub

    Private Sub btnbuscar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBuscar.Click

    End Sub

    Private Sub btnSalir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSalir.Click
        RaiseEvent RegresarClick(sender, New EventArgs)
        Me.Dispose(True)
    End Sub

    Private Sub btnFirstRecord_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Me.BindingContext(dtUsuario).Position < dtUsuario.Rows.Count - 1 Then
            With Me.BindingContext(dtUsuario)
                .Position = .Position + 1
                Dim x As Integer = Me.BindingContext(dtUsuario).Position
            End With
        End If
    End Sub

    Private Sub btnPrevRecord_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Me.BindingContext(dtUsuario).Position > 0 Then
            With Me.BindingContext(dtUsuario)
                .Position = .Position - 1
                Dim x As Integer = Me.BindingContext(dtUsuario).Position
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the time as "HH:mm:ss" moved earlier by the priority selected in cbxPrioridad, and
    ''' moves oBandera's dates back as needed. Example: 00:10 with half-hour priority gives 00:10 −
    ''' 00:30 = −00:20, which wraps to 23:40 with both dates one day earlier, returning "23:40:00".
    ''' An index outside 0–4 leaves diferencia at zero, so there is no shift.
    ''' </summary>
    Private Function CalculoFechaPrioridad(ByVal Fecha As DateTime) As String
        Dim diferencia As TimeSpan

        Select Case cbxPrioridad.SelectedIndex
            Case 0 'Ninguna
                diferencia = New TimeSpan(0, 0, 0)
            Case 1 '5 Minutos antes
                diferencia = New TimeSpan(0, 5, 0)
            Case 2 ' media hora antes
                diferencia = New TimeSpan(0, 30, 0)
            Case 3 ' una hora antes
                diferencia = New TimeSpan(1, 0, 0)
            Case 4 ' un dia antes
                diferencia = New TimeSpan(1, 0, 0, 0)
                ' The one-day case sets both dates to midnight of the previous day and keeps the
                ' entered time unchanged, so it returns early and skips the wrap logic below.
                oBandera.FechaInicio = oBandera.FechaInicio.Date.Subtract(diferencia)
                oBandera.FechaFin = oBandera.FechaFin.Date.Subtract(diferencia)
                Return Format(Fecha, "HH:mm:ss")
        End Select
        ' Subtracting a span of at most one hour from a time of day can only go below zero by less
        ' than one day, so adding one day once is always enough.
        diferencia = Fecha.TimeOfDay.Subtract(diferencia)
        If diferencia < TimeSpan.Zero Then
            ' The advance crosses midnight, so the time wraps and both dates move back one day.
            diferencia = diferencia.Add(New TimeSpan(1, 0, 0, 0))
            oBandera.FechaInicio = oBandera.FechaInicio.AddDays(-1)
            oBandera.FechaFin = oBandera.FechaFin.AddDays(-1)
        End If
        Return Format(diferencia.Hours, "00") & ":" & Format(diferencia.Minutes, "00") & ":" & Format(diferencia.Seconds, "00")
    End Function


    Private Sub CargarDatos()

        ' Replaces oBandera with the stored record. When nothing is found the fields keep their
        ' current values, oBandera is kept, and only a message is shown.
        Dim encontrada As CLS_MENSAJE = CLS_MENSAJE.GetBanderasById_(Icre)
        If encontrada IsNot Nothing Then
            oBandera = encontrada
            txtDestinoClave.Text = oBandera.ClaveDestino
            txtDestinoClave.Tag = oBandera.Destino
            txtNombreOrigen.Text = oBandera.NombreOrigen
            txtLinea2.Text = oBandera.Linea2
            txtLinea3.Text = oBandera.Linea3
            dtpFechaInicio.Value = oBandera.FechaInicio
            ' Hora is a time string, so it is joined with the start date and parsed to pull out
            ' the hour and minute. The fields show the stored, already shifted time.
            nHor.Value = CDate(oBandera.FechaInicio.ToShortDateString & " " & oBandera.Hora).Hour
            nMin.Value = CDate(oBandera.FechaInicio.ToShortDateString & " " & oBandera.Hora).Minute
            txtLinea1.Text = oBandera.Linea1
        Else
            MessageBox.Show("Bandera no econtrada, favor de volver a intentar.", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub Fill_dtDestinos()
        Try
            Dim rows As DataRow
            ' A fresh table is fetched on each call into a local that shadows the field. The
            ' dtDestinos field used by the LostFocus handlers is left unchanged.
            Dim dtDestinos = CLS_USUARIO.GetAllUsuario_
            ' The helper returns the chosen row or Nothing. When nothing is chosen, the current
            ' alias, name and Tag are kept.
            rows = Funciones.ayudaF4x_(dtDestinos, txtDestinoClave.Text, "Destinos", "Alias", "Clave", "Nombre", "Destino", "", "", "", "")
            If rows IsNot Nothing Then
                Me.txtDestinoClave.Text = rows("Alias")
                Me.txtNombreOrigen.Text = rows("Nombre")
                txtDestinoClave.Tag = rows("ID")
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar el destino: " & ex.Message)
        End Try
    End Sub

    Private Sub Fill_dtDestinosByName()
        Try
            Dim rows As DataRow
            Dim dtDestinos = CLS_USUARIO.GetAllUsuario_
            rows = Funciones.ayudaF4x_(dtDestinos, txtNombreOrigen.Text, "Destinos", "Nombre", "Destino", "Alias", "Clave", "", "", "", "")
            If rows IsNot Nothing Then
                Me.txtDestinoClave.Text = rows("Alias")
                Me.txtNombreOrigen.Text = rows("Nombre")
                txtDestinoClave.Tag = rows("ID")
            End If
        Catch ex As Exception
            MessageBox.Show("Error al cargar el destino: " & ex.Message)
        End Try
    End Sub

    Private Sub txtDestinoClave_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtDestinoClave.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F4 Then
            ' Turning sorteando off while the helper runs makes the LostFocus handlers skip their
            ' prefix matching. Otherwise, partial text could raise a "No existe" message in the
            ' middle of the lookup.
            Me.sorteando = False
            Fill_dtDestinos()
            Me.sorteando = True
        End If
    End Sub

    Private Sub txtDestinoClave_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtDestinoClave.DoubleClick
        Me.sorteando = False
        Fill_dtDestinos()
        Me.sorteando = True
    End Sub

    Private Sub txtNombre_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtNombreOrigen.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F4 Then
            Me.sorteando = False
            Fill_dtDestinosByName()
            Me.sorteando = True
        End If
    End Sub

    Private Sub txtNombre_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles txtNombreOrigen.DoubleClick
        Me.sorteando = False
        Fill_dtDestinosByName()
        Me.sorteando = True
    End Sub

    Private Sub txtDestinoClave_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtDestinoClave.LostFocus
        Try
            Dim rows As DataRow()
            ' The match runs only when not in the middle of an F4 lookup and not in read-only
            ' mode. Empty text is left as is, so the Tag keeps any earlier destination.
            If sorteando And Not Bloqueo Then
                If txtDestinoClave.Text.Trim <> String.Empty Then
                    ' Single quotes are doubled and LIKE wildcards bracketed so the typed text
                    ' cannot break the DataTable.Select filter. The first prefix match wins when
                    ' several aliases share the prefix.
                    rows = dtDestinos.Select("Alias LIKE '" & Funciones.EscaparLike(txtDestinoClave.Text.Trim.Replace("'", "''")) & "%'")
                    If rows IsNot Nothing Then

                        If rows.Length > 0 Then
                            Dim row = rows(0)
                            txtNombreOrigen.Text = row("Nombre")
                            txtDestinoClave.Tag = row("ID")
                        Else
                            MessageBox.Show("No existe ese Destino, por favor pulse [F4]", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtDestinoClave.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Sub

    Private Sub txtNombre_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtNombreOrigen.LostFocus
        Try
            Dim rows As DataRow()
            If sorteando And Not Bloqueo Then
                If txtNombreOrigen.Text.Trim <> String.Empty Then
                    ' This mirrors the alias match, but it searches by Nombre and fills the alias
                    ' and id from the first row found.
                    rows = dtDestinos.Select("Nombre LIKE '" & Funciones.EscaparLike(txtNombreOrigen.Text.Trim.Replace("'", "''")) & "%'")
                    If rows IsNot Nothing Then

                        If rows.Length > 0 Then
                            Dim row = rows(0)
                            txtDestinoClave.Text = row("Alias")
                            txtDestinoClave.Tag = row("ID")
                        Else
                            MessageBox.Show("No existe ese Destino, por favor pulse [F4]", Application.CompanyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txtNombreOrigen.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Although its name suggests "first record", btnFirstRecord is handled here and moves to the
    ''' next record. The control disposes itself after raising the event, so the host must create
    ''' the next one.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFirstRecord.Click
        RaiseEvent NextClick(sender, New EventArgs)
        Me.Dispose(True)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrevRecord.Click
        RaiseEvent PrevClick(sender, New EventArgs)
        Me.Dispose(True)
    End Sub

    Private Sub pSub02_Paint(sender As Object, e As PaintEventArgs) Handles pSub02.Paint

    End Sub
End Class
End Namespace
