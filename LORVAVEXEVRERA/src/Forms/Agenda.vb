' Maintains agenda records in a Windows form. On load it fills the "Agenda" table of an in-memory
' DataSet from SGA_Top_Agenda and keys it on Cod_Agenda, and the text boxes then read, add, change
' and delete rows of that table. Leaving the key box (TxtTelefonos_Ciudad) looks the key up and
' sets insertando, which CmdAceptar_Click reads to choose between adding a row and editing the
' found one. F4 or a double-click opens a lookup list instead, with Permitir_Buscar turned off
' around it. Changes stay in the DataSet until the form is disposed, when the Disposed handler
' writes them back through the data adapter.
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.DataAccess

Namespace Forms
Public Class Agenda

#Region " Variables de acceso a datos "

    ''' <summary>
    ''' Holds the adapter built in Iniciar; the same adapter fills the table on load and writes the
    ''' changes back on dispose.
    ''' </summary>
    Private dataClient As CLS_SQL_DATA
    ''' <summary>
    ''' Holds the single "Agenda" table; every add, edit and delete lives here until the form is
    ''' disposed.
    ''' </summary>
    Private dtsAgenda As DataSet
    ''' <summary>
    ''' False only while a lookup list runs, so that Ciudad_LostFocus skips its own Find during that
    ''' time.
    ''' </summary>
    Private Permitir_Buscar As Boolean = True
    ''' <summary>
    ''' True after Ciudad_LostFocus found the typed key in the table, and False after it did not.
    ''' CmdAceptar_Click edits the found row when True and adds a new one when False. It keeps its
    ''' last value until the next lookup on LostFocus.
    ''' </summary>
    Private insertando As Boolean = False
    Private _primera_vez As Integer = -1
#End Region

    Public Sub New()
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    Public Sub New(path As String)
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on Load. The primary key on Cod_Agenda is what lets Rows.Find work in the lookup, save
    ''' and delete handlers. Eliminar starts disabled because the key box is empty at that point.
    ''' </summary>
    Private Sub Iniciar(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myPKArray(0) As DataColumn
        Try
            dataClient = New CLS_SQL_DATA([GLOBAL].CONFIG.CONN_STRING_PASS)
            dtsAgenda = New DataSet(NameOf(dtsAgenda))
            dataClient.SetDataAdapter_("SELECT * FROM SGA_Top_Agenda")
            dataClient.DataAdapter.Fill(dtsAgenda, "Agenda")
            ' If the connection or Fill fails, the Catch shows the message and closes the form.
            If dtsAgenda.Tables.Count > 0 Then
                myPKArray(0) = dtsAgenda.Tables(0).Columns("Cod_Agenda")
                dtsAgenda.Tables(0).PrimaryKey = myPKArray
            End If
            CmdEliminar.Enabled = False
        Catch ex As Exception
            MessageBox.Show("Error al mostrar la información " + ex.Message)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enter is passed on as a {TAB} request to Keysend.Sendkey instead of being typed, and other
    ''' keys go through unchanged. The fax and country boxes below use the same pattern.
    ''' </summary>
    Private Sub Ciudad_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtTelefonos_Ciudad.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        End If
    End Sub

    Private Sub TxtFax_Ciudad_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtFax_Ciudad.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        End If
    End Sub

    Private Sub TxtCodigo_Pais_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodigo_Pais.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        End If
    End Sub

    ''' <summary>
    ''' Besides the Enter handling, only digits and control characters such as Backspace are
    ''' accepted. For example, typing 'a' sets Handled and the character is dropped.
    ''' TxtNombre_Ciudad and TxtCodigo_Ciudad use the same filter.
    ''' </summary>
    Private Sub TxtCodigo_Departamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodigo_Departamento.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        Else
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TxtNombre_Ciudad_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtNombre_Ciudad.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        Else
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TxtCodigo_Ciudad_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtCodigo_Ciudad.KeyPress
        Dim Espera As Short
        If e.KeyChar = ChrW(Keys.Return) Then
            Keysend.Sendkey("{TAB}", Espera)
        Else
            If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposing the form raises Disposed, so cancelling still runs Almacenar_Actualizaciones and
    ''' saves the pending changes.
    ''' </summary>
    Private Sub CmdCancelar_Click(sender As Object, e As EventArgs) Handles CmdCancelar.Click
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Validates the key, then adds or edits a row depending on insertando. Each box maps to a
    ''' fixed column, for example TxtCodigo_Pais to Telefonos_Agenda and TxtCodigo_Ciudad to
    ''' Celular_Agenda. This is the same mapping used when the boxes are filled from a row.
    ''' </summary>
    Private Sub CmdAceptar_Click(sender As Object, e As EventArgs) Handles CmdAceptar.Click
        Try
            Dim findclient As DataRow
            Dim newcliente As Boolean
            newcliente = int_Verificado()
            If newcliente Then
                ' Example: if the key "100" was not found on LostFocus, insertando is False, so
                ' newcliente is True and a new row is added. If "100" was found, the existing row
                ' is edited instead.
                newcliente = Not insertando
                If newcliente Then
                    Dim newRow As DataRow
                    newRow = dtsAgenda.Tables(0).NewRow
                    With newRow
                        .Item("Cod_Agenda") = TxtTelefonos_Ciudad.Text.Trim()
                        .Item("Fax_Agenda") = TxtFax_Ciudad.Text.Trim()
                        .Item("Telefonos_Agenda") = TxtCodigo_Pais.Text.Trim()
                        .Item("Cod_Departamento_Agenda") = TxtCodigo_Departamento.Text.Trim()
                        .Item("Cod_Ciudad_Agenda") = TxtNombre_Ciudad.Text.Trim()
                        .Item("Celular_Agenda") = TxtCodigo_Ciudad.Text.Trim()
                        .Item("Observacion") = txtObservacion.Text.Trim()
                        .Item("referencia") = TxtCodigoRDBMS_Ciudad.Text.Trim()
                    End With
                    ' A key already in the table makes Rows.Add throw. The Catch then shows the
                    ' message and leaves the boxes filled.
                    dtsAgenda.Tables(0).Rows.Add(newRow)
                Else
                    ' If the key box no longer holds a key present in the table, Find returns
                    ' Nothing and the first assignment throws. The Catch then shows its message.
                    findclient = dtsAgenda.Tables(0).Rows.Find(TxtTelefonos_Ciudad.Text.Trim())
                    With findclient
                        .Item("Cod_Agenda") = TxtTelefonos_Ciudad.Text.Trim()
                        .Item("Fax_Agenda") = TxtFax_Ciudad.Text.Trim()
                        .Item("Telefonos_Agenda") = TxtCodigo_Pais.Text.Trim()
                        .Item("Cod_Departamento_Agenda") = TxtCodigo_Departamento.Text.Trim()
                        .Item("Cod_Ciudad_Agenda") = TxtNombre_Ciudad.Text.Trim()
                        .Item("Celular_Agenda") = TxtCodigo_Ciudad.Text.Trim()
                        .Item("Observacion") = txtObservacion.Text.Trim()
                        .Item("referencia") = TxtCodigoRDBMS_Ciudad.Text.Trim()
                    End With
                End If
                ' The same message is shown for both adding and editing. Clearing the key box
                ' afterwards also disables Eliminar through TextChanged.
                MessageBox.Show("Entidad creada exitosamente.", "Agenda Creados con suxesso. ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TxtTelefonos_Ciudad.Focus()
                limpiar_Group_Of_TextBox()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' F4 opens the lookup list. Permitir_Buscar is off during the call, so a LostFocus raised
    ''' meanwhile does not run its own Find.
    ''' </summary>
    Private Sub Ciudad_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtTelefonos_Ciudad.KeyDown
        If e.KeyCode = Keys.F4 Then
            Permitir_Buscar = False
            ayudaF4Ciudad()
            Permitir_Buscar = True
        End If
    End Sub

    ''' <summary>
    ''' Funciones.ayudaF4x_ receives the Agenda table, the current key text and the column to
    ''' search. It returns the chosen row, or Nothing when none is picked. Unlike Ciudad_LostFocus,
    ''' this method fills the boxes without setting insertando.
    ''' </summary>
    Private Sub ayudaF4Ciudad()
        Dim busqueda As DataRow
        busqueda = Funciones.ayudaF4x_(dtsAgenda.Tables("Agenda"), TxtTelefonos_Ciudad.Text.Trim(), "Telefono de Agenda", "Cod_Agenda", "Telefono", String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
        If Not busqueda Is Nothing Then
            TxtTelefonos_Ciudad.Text = busqueda.Item("Cod_Agenda")
            TxtFax_Ciudad.Text = busqueda.Item("Fax_Agenda").ToString()
            TxtCodigo_Pais.Text = busqueda.Item("Telefonos_Agenda").ToString()
            TxtCodigo_Departamento.Text = busqueda.Item("Cod_Departamento_Agenda").ToString()
            TxtNombre_Ciudad.Text = busqueda.Item("Cod_Ciudad_Agenda").ToString()
            TxtCodigo_Ciudad.Text = busqueda.Item("Celular_Agenda").ToString()
            txtObservacion.Text = busqueda.Item("Observacion").ToString()
            TxtCodigoRDBMS_Ciudad.Text = busqueda.Item("referencia").ToString().Trim()
        End If
    End Sub

    ''' <summary>
    ''' Only the key box shows the F4 hint in the status panel; the GotFocus handlers of the other
    ''' boxes and of Aceptar clear it.
    ''' </summary>
    Private Sub Ciudad_GotFocus(sender As Object, e As EventArgs) Handles TxtTelefonos_Ciudad.GotFocus
        Barra.Panels.Item(1).Text = "Pulse F4 para ver lista..."
    End Sub

    Private Sub TxtFax_Ciudad_GotFocus(sender As Object, e As EventArgs) Handles TxtFax_Ciudad.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    Private Sub TxtCodigo_Pais_GotFocus(sender As Object, e As EventArgs) Handles TxtCodigo_Pais.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    Private Sub TxtCodigo_Departamento_GotFocus(sender As Object, e As EventArgs) Handles TxtCodigo_Departamento.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    Private Sub TxtNombre_Ciudad_GotFocus(sender As Object, e As EventArgs) Handles TxtNombre_Ciudad.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    Private Sub TxtCodigo_Ciudad_GotFocus(sender As Object, e As EventArgs) Handles TxtCodigo_Ciudad.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    Private Sub CmdAceptar_GotFocus(sender As Object, e As EventArgs) Handles CmdAceptar.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    ''' <summary>
    ''' Binds the boxes directly to the columns of the Agenda table. Old bindings are cleared first
    ''' because adding a second binding for the same Text property throws. TxtCodigoRDBMS_Ciudad is
    ''' not bound here.
    ''' </summary>
    Private Sub Buscar()
        unbineCliente()
        TxtTelefonos_Ciudad.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Cod_Agenda")
        TxtFax_Ciudad.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Fax_Agenda")
        TxtCodigo_Departamento.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Cod_Departamento_Agenda")
        TxtCodigo_Pais.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Telefonos_Agenda")
        TxtNombre_Ciudad.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Cod_Ciudad_Agenda")
        TxtCodigo_Ciudad.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Celular_Agenda")
        txtObservacion.DataBindings.Add("Text", Me.dtsAgenda.Tables("Agenda"), "Observacion")
    End Sub

    Private Sub unbineCliente()
        TxtTelefonos_Ciudad.DataBindings.Clear()
        TxtFax_Ciudad.DataBindings.Clear()
        TxtCodigo_Departamento.DataBindings.Clear()
        TxtCodigo_Pais.DataBindings.Clear()
        TxtNombre_Ciudad.DataBindings.Clear()
        TxtCodigo_Ciudad.DataBindings.Clear()
        txtObservacion.DataBindings.Clear()
    End Sub

    Private Sub limpiar_Group_Of_TextBox()
        TxtTelefonos_Ciudad.Text = String.Empty
        TxtFax_Ciudad.Text = String.Empty
        TxtCodigo_Departamento.Text = String.Empty
        TxtCodigo_Pais.Text = String.Empty
        TxtNombre_Ciudad.Text = String.Empty
        TxtCodigo_Ciudad.Text = String.Empty
        txtObservacion.Text = String.Empty
        TxtCodigoRDBMS_Ciudad.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Looks up the key when focus leaves the box. A blank key does nothing and leaves insertando
    ''' as it was. On a miss the other fields are cleared, except TxtCodigoRDBMS_Ciudad, which keeps
    ''' its text.
    ''' </summary>
    Private Sub Ciudad_LostFocus(sender As Object, e As EventArgs) Handles TxtTelefonos_Ciudad.LostFocus
        Dim findCliente As DataRow

        If Permitir_Buscar Then
            If TxtTelefonos_Ciudad.Text.Trim() <> String.Empty Then
                findCliente = dtsAgenda.Tables("Agenda").Rows.Find(TxtTelefonos_Ciudad.Text.Trim())
                If Not findCliente Is Nothing Then
                    TxtTelefonos_Ciudad.Text = findCliente.Item("Cod_Agenda")
                    TxtFax_Ciudad.Text = findCliente.Item("Fax_Agenda").ToString()
                    TxtCodigo_Pais.Text = findCliente.Item("Telefonos_Agenda").ToString()
                    TxtCodigo_Departamento.Text = findCliente.Item("Cod_Departamento_Agenda").ToString()
                    TxtNombre_Ciudad.Text = findCliente.Item("Cod_Ciudad_Agenda").ToString()
                    TxtCodigo_Ciudad.Text = findCliente.Item("Celular_Agenda").ToString()
                    txtObservacion.Text = findCliente.Item("Observacion").ToString()
                    TxtCodigoRDBMS_Ciudad.Text = findCliente.Item("referencia").ToString().Trim()
                    insertando = True
                Else
                    insertando = False
                    TxtFax_Ciudad.Text = String.Empty
                    TxtCodigo_Departamento.Text = String.Empty
                    TxtCodigo_Pais.Text = String.Empty
                    TxtNombre_Ciudad.Text = String.Empty
                    TxtCodigo_Ciudad.Text = String.Empty
                    txtObservacion.Text = String.Empty
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the row by the key text without Trim, so a key typed with surrounding spaces is not
    ''' found and nothing happens. Delete changes only the DataSet, and the database sees it on the
    ''' next adapter Update. The boxes are cleared whether the user answers Yes or No, and any
    ''' exception is ignored without a message.
    ''' </summary>
    Private Sub CmdEliminar_Click(sender As Object, e As EventArgs) Handles CmdEliminar.Click
        Try
            Dim ask As DialogResult
            Dim findClient As DataRow = Me.dtsAgenda.Tables("Agenda").Rows.Find(TxtTelefonos_Ciudad.Text)
            If Not findClient Is Nothing Then
                ask = MessageBox.Show("¿Desea eliminar la Informacion de la Agenda?", "Eliminar Agenda", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If ask = Windows.Forms.DialogResult.Yes Then
                    findClient.Delete()
                    MessageBox.Show("Agenda eliminado exitosamente.", "Eliminado Suxesfully", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                limpiar_Group_Of_TextBox()
                TxtTelefonos_Ciudad.Focus()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the form is disposed, for example from CmdCancelar_Click. Update sends the added,
    ''' changed and deleted rows of the Agenda table through the adapter in one call, and any
    ''' failure is shown in a message box.
    ''' </summary>
    Private Sub Almacenar_Actualizaciones(sender As Object, e As EventArgs) Handles MyBase.Disposed
        Try
            Me.dataClient.DataAdapter.Update(Me.dtsAgenda.Tables("Agenda"))

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the key box is empty or holds only spaces, after warning the user and
    ''' focusing that box. Otherwise it returns True.
    ''' </summary>
    Private Function int_Verificado() As Boolean
        Dim verificado As Boolean
        verificado = True
        If TxtTelefonos_Ciudad.Text.Trim() = String.Empty Then
            MessageBox.Show("Debe digita una Agenda para poder almacenar.", "Nuevo Agenda", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            verificado = False
            TxtTelefonos_Ciudad.Focus()
        End If
        int_Verificado = verificado
    End Function

    Private Sub dgAgenda_GotFocus(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Eliminar is enabled only while the key box has non-blank text; for example, "  " disables
    ''' it.
    ''' </summary>
    Private Sub TxtTelefonos_Ciudad_TextChanged(sender As Object, e As EventArgs) Handles TxtTelefonos_Ciudad.TextChanged
        If TxtTelefonos_Ciudad.Text.Trim().Length = 0 Then
            CmdEliminar.Enabled = False
        Else
            CmdEliminar.Enabled = True
        End If
    End Sub

    Private Sub TxtCodigoRDBMS_Ciudad_GotFocus(sender As Object, e As EventArgs) Handles TxtCodigoRDBMS_Ciudad.GotFocus
        Barra.Panels.Item(1).Text = String.Empty
    End Sub

    ''' <summary>
    ''' Runs the same lookup as F4, triggered by a double-click on the key box.
    ''' </summary>
    Private Sub TxtTelefonos_Ciudad_DoubleClick(sender As Object, e As EventArgs) Handles TxtTelefonos_Ciudad.DoubleClick
        Permitir_Buscar = False
        ayudaF4Ciudad()
        Permitir_Buscar = True
    End Sub
End Class
End Namespace
