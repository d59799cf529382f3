' Captures a new review question or shows an existing C_REVISIONES record so it can be read or
' answered. Before showing the form, the caller sets Editar, Fila, Columnas, AllowAnswerEdit and
' the user fields. Load then chooses a mode. With Editar, it loads the whole table into ds through
' da, so GuardarRegistro can append a row and send it through a command builder. Otherwise
' InfoComplete copies Fila into the controls, after Bloquear locks everything or Habilitar opens
' only the answer fields. Subtopic codes are checked against C_PS_TEMA when a box loses focus, or
' picked from a list with F4 or a double click through ayudaF4. Answers are saved by a
' parameterized UPDATE and records are removed by folio, and each closes the form by disposing it
' when it succeeds.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Components

Namespace Forms
Public Class Preguntar
    ''' <summary>
    ''' Row supplied by the caller in view or answer mode; InfoComplete overwrites its null columns
    ''' in place. In new-question mode GuardarRegistro replaces it with a fresh row of ds.
    ''' </summary>
    Public Fila As DataRow
    Dim dRc As DataRow
    ''' <summary>
    ''' Must describe Fila's columns in the same order, because InfoComplete indexes both by the
    ''' same position j.
    ''' </summary>
    Public Columnas As DataColumnCollection
    ''' <summary>
    ''' True selects the new-question layout in Load, so it must be set before the form is shown.
    ''' </summary>
    Public Editar As Boolean
    ''' <summary>
    ''' Opened in Load only in Editar mode and released by the Disposed handler; da.Fill is given
    ''' its own connection string and does not use this connection.
    ''' </summary>
    Public oConn2 As SqlConnection
    Dim da As SqlDataAdapter
    Dim oCmdB As New SqlCommand
    ''' <summary>
    ''' Attached to da just before Update so it can build the INSERT from the SELECT * schema.
    ''' </summary>
    Dim oCmdBuilder As New SqlCommandBuilder
    Dim ds As DataSet
    Dim dt As DataTable
    ''' <summary>
    ''' Upper bound 5 gives six slots; the position of a button in this array is the value kept in
    ''' vRb and turned into an answer type by GuardarRegistro.
    ''' </summary>
    Dim RadioButtons(5) As RadioButton
    ''' <summary>
    ''' Index of the checked radio button; starts at 0, which GuardarRegistro maps to "STRING".
    ''' </summary>
    Dim vRb As Integer = 0
    ''' <summary>
    ''' In view mode, true opens the answer fields and makes Guardar call ActualizarRegistro; false
    ''' locks the form.
    ''' </summary>
    Public AllowAnswerEdit As Boolean
    Public userInitials As String
    Public userName As String
    Public userLevel As String
    ''' <summary>
    ''' Lets Activated move focus to the answer box only on the first activation, not each time the
    ''' form regains focus.
    ''' </summary>
    Dim FirstTime As Boolean = True
    ''' <summary>
    ''' Filled from Fila's nd and IdCreador columns in InfoComplete and read only by the delete
    ''' permission check.
    ''' </summary>
    Dim Nivel As String
    Dim iniciales As String

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        RadioButtons(0) = Me.RadioButton0N
        RadioButtons(1) = Me.RadioButton1N
        ' Slot 2 holds no button, so the scan in RadioButton_CheckedChanged skips it and vRb can
        ' never point at it.
        RadioButtons(2) = Nothing
        RadioButtons(3) = Me.RadioButton3N
        RadioButtons(4) = Me.RadioButton4N
    End Sub

    Private Sub Preguntar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim NewTextBox As New TextBox
        Me.LblSubTemaDescripcion.Text = String.Empty
        Me.LblRevisorNombre.Text = String.Empty
        Me.LblSubTemaRespuestaDescripcion.Text = String.Empty
        ' New-question mode loads the full table with key schema, which the command builder needs
        ' and fncIni reads; if the load fails, Guardar is disabled because ds would be Nothing.
        If Editar Then
            oCmdB.CommandText = "SELECT * FROM C_REVISIONES"
            da = New SqlDataAdapter(oCmdB.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Try
                oConn2 = New SqlConnection
                oConn2.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
                oConn2.Open()
                ds = New DataSet
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.Fill(ds)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Me.BtnGuardar.Enabled = False
            End Try

            ' The answer group and folio are hidden, so the question group moves up by the folio
            ' label height and the buttons by both heights.
            GrpPregunta.Top = GrpPregunta.Top - LblFolio.Height
            GrpBotones.Top = GrpBotones.Top - GrpRespuesta.Height - LblFolio.Height
            LblAyuda.Top = GrpBotones.Top
            Dim vPosList As Integer = Me.Height
            Me.Height = GrpPregunta.Height + GrpBotones.Height + 45
            ' Recenters on the old position: a drop from 600 to 300 pixels moves Top down by 150;
            ' an odd difference gives a half pixel that is rounded when assigned.
            Me.Top = Me.Top + (vPosList - Me.Height) / 2

            GrpRespuesta.Visible = False
            Me.TxtFolio.Visible = False
            Me.LblFolio.Visible = False
            Me.RadioButton0N.Select()
            Me.TxtSubTema.Select()
            Me.TxtFecha.Visible = False
            Me.TxtHora.Visible = False
            Me.LblFecha.Visible = False
            Me.LblHora.Visible = False
            Me.LblUsuario.Visible = False
            Me.LblUsuarioNombre.Visible = False
            ' No stored record exists yet, so there is nothing to delete.
            Me.BtnEliminar.Enabled = False
        Else
            ' Locking or unlocking runs before InfoComplete, so InfoComplete's later disabling of
            ' Guardar and Eliminar for TengoCaja overrides Habilitar's enabling.
            If Not Me.AllowAnswerEdit Then
                Bloquear()
                InfoComplete()
            Else
                Habilitar()
                InfoComplete()
            End If
        End If
    End Sub

    ''' <summary>
    ''' oConn2 is only created in Editar mode, hence the Nothing check.
    ''' </summary>
    Private Sub Preguntar_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        If oConn2 IsNot Nothing Then oConn2.Dispose()
    End Sub

    ''' <summary>
    ''' A new question keeps the form open and cleared for the next one; an answer closes the form
    ''' only if the update reported success.
    ''' </summary>
    Private Sub BtnGuardar_Click(sender As Object, e As EventArgs) Handles BtnGuardar.Click
        If Not AllowAnswerEdit Then
            GuardarRegistro()
        Else
            If ActualizarRegistro() Then
                MyBase.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns C_REVISION of the last row in the order SELECT * returned them; 0 when ds is
    ''' Nothing, the table is empty, or reading fails. A last folio of 57 gives 58 in
    ''' GuardarRegistro.
    ''' </summary>
    Private Function fncIni() As Integer
        '    funcion que obtiene el ultimo Folio registrado.
        Dim UltimoFolio As Integer
        Try
            If Not ds Is Nothing Then
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim dRw As DataRow
                    dRw = ds.Tables(0).Rows(ds.Tables(0).Rows.Count - 1)
                    UltimoFolio = dRw("C_REVISION")
                End If
            Else
                UltimoFolio = 0
            End If
            fncIni = UltimoFolio
        Catch ex As Exception
            MessageBox.Show("Problemas al Iniciar la Aplicación. " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fires for both the unchecked and the newly checked button; scanning the array finds the one
    ''' now checked and stores its slot in vRb. If none is checked, vRb keeps its previous value.
    ''' </summary>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton0N.CheckedChanged, RadioButton1N.CheckedChanged, RadioButton3N.CheckedChanged, RadioButton4N.CheckedChanged
        '  No confiar en el sender del objeto
        '  Asegúrese de que se verifica el botón actual e iterar sobre 6 objetos RadioButton
        Dim i As Integer = 0
        Dim radioButtonChecked = False
        While (Not radioButtonChecked AndAlso i < RadioButtons.GetLength(0))
            If Not RadioButtons(i) Is Nothing Then
                If RadioButtons(i).Checked Then
                    radioButtonChecked = True
                    vRb = i
                End If
            End If
            i += 1
        End While
    End Sub

    ''' <summary>
    ''' Text and description are passed by reference; if nothing is picked, ayudaF4 leaves them
    ''' unchanged and the same values are written back.
    ''' </summary>
    Private Sub TxtSubTema_DoubleClick(sender As Object, e As EventArgs) Handles TxtSubTema.DoubleClick
        Dim SubTitle, SubTitleD As String

        With Me.TxtSubTema
            SubTitle = .Text
            With Me.LblSubTemaDescripcion
                SubTitleD = .Text
                ayudaF4(SubTitle, SubTitleD)
                .Text = SubTitleD
            End With
            .Text = SubTitle
        End With
    End Sub

    ''' <summary>
    ''' F4 does the same lookup as a double click.
    ''' </summary>
    Private Sub TxtSubTema_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSubTema.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim sampl As String
            Dim TemaD As String

            With Me.TxtSubTema
                sampl = .Text
                With Me.LblSubTemaDescripcion
                    TemaD = .Text
                    ayudaF4(sampl, TemaD)
                    .Text = TemaD
                End With
                .Text = sampl
            End With

        End If
    End Sub

    Private Sub Preguntar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim accion As Short = 0
            Keysend.Sendkey("{NUMLOCK}", accion)
        End If
    End Sub

    ''' <summary>
    ''' A non-numeric code clears the description, which GuardarRegistro then rejects. A numeric
    ''' code in an editable box is looked up; with no matching row, Rows(0) throws and the marker
    ''' text "Descripcion No Existe" is shown, which the save checks for.
    ''' </summary>
    Private Sub TxtSubTema_LostFocus(sender As Object, e As EventArgs) Handles TxtSubTema.LostFocus
        LblAyuda.Text = String.Empty
        If IsNumeric(TxtSubTema.Text.Trim) = False Then
            LblSubTemaDescripcion.Text = String.Empty
        Else
            If Not TxtSubTema.ReadOnly AndAlso Trim(TxtSubTema.Text) <> String.Empty Then
                oCmdB.CommandText = "SELECT * FROM C_PS_TEMA WHERE C_PS_TEMA_ID = " & Trim(TxtSubTema.Text.Trim)
                Dim rdr As DataTable = DataAccess.SqlHelper.ExecuteDatatable(oCmdB.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
                Try
                    dRc = rdr.Rows(0)
                    TxtSubTema.Text = dRc("C_PS_TEMA_ID")
                    LblSubTemaDescripcion.Text = dRc("DESCRIPCION")
                Catch
                    LblSubTemaDescripcion.Text = "Descripcion No Existe"
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the F4 hint for the two subtopic boxes; the LostFocus handlers clear it. When Bloquear
    ''' has locked the form, focus is pushed to Cancel.
    ''' </summary>
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs) Handles TxtSubTema.GotFocus, TxtFolio.GotFocus, TxtIniciales.GotFocus, TxtSubTemaRespuesta.GotFocus, TxtFecha.GotFocus, TxtHora.GotFocus, TxtDescripcion.GotFocus, TxtObservacion.GotFocus, TxtComentario.GotFocus, TxtRespuesta.GotFocus
        Dim tb As Boolean = TypeOf sender Is System.Windows.Forms.TextBox
        If tb Then
            Dim t As String = DirectCast(sender, TextBox).Name
            If t = Me.TxtSubTema.Name Or t = Me.TxtSubTemaRespuesta.Name Then
                Me.LblAyuda.Text = "* Press F4 to view the list of available options"
            End If
        End If
        If Not Me.AllowAnswerEdit Then
            If Me.TxtFolio.ReadOnly Then
                Me.BtnCancelar.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads every subtopic and lets Funciones.ayudaF4x_ show them starting from the current code;
    ''' codigo and Nombre change only when a row comes back, and on error they stay as passed.
    ''' </summary>
    Private Sub ayudaF4(ByRef codigo As String, ByRef Nombre As String)
        Try

            Dim dtTemas As DataTable
            dtTemas = Classes.CLS_TEMA.GetAllSubjects_()
            Dim dRw As DataRow
            dRw = Funciones.ayudaF4x_(dtTemas, codigo, "CATALOGO DE SUBTEMAS", "C_PS_TEMA_ID", "ID SUBTEMA", "DESCRIPCION", "DESCRIPCIÓN", String.Empty, String.Empty, String.Empty, String.Empty)
            If (Not dRw Is Nothing) Then
                codigo = dRw("C_PS_TEMA_ID")
                Nombre = dRw("DESCRIPCION")
            End If
        Catch ex As Exception
            MessageBox.Show("Se detecto un problema al mostrar la lista de sub temas." & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears only TextBoxes that are direct children of the two groups, matched by exact type
    ''' name, then resets the three description labels; used after a successful save.
    ''' </summary>
    Private Sub LimpiarElementos()
        Dim i As Integer
        Dim tipo As Type
        Dim nombretipo As String
        For i = 0 To Me.GrpPregunta.Controls.Count - 1
            tipo = Me.GrpPregunta.Controls.Item(i).GetType
            nombretipo = tipo.ToString
            If nombretipo = "System.Windows.Forms.TextBox" Then
                Me.GrpPregunta.Controls.Item(i).Text = String.Empty
            End If
        Next

        For i = 0 To Me.GrpRespuesta.Controls.Count - 1
            tipo = Me.GrpRespuesta.Controls.Item(i).GetType
            nombretipo = tipo.ToString
            If nombretipo = "System.Windows.Forms.TextBox" Then
                Me.GrpRespuesta.Controls.Item(i).Text = String.Empty
            End If
        Next

        Me.LblSubTemaDescripcion.Text = String.Empty
        Me.LblRevisorNombre.Text = String.Empty
        Me.LblSubTemaRespuestaDescripcion.Text = String.Empty

        Me.RadioButton0N.Select()
        Me.TxtSubTema.Select()
    End Sub

    Private Sub InfoComplete()
        Dim j As Integer
        Dim inc As Integer
        Try
            ' If Columnas or Fila is missing, the exception is caught below and the message box is
            ' shown.
            inc = Columnas.Count - 1
            For j = 0 To inc
                ' Nulls in the caller's row are replaced in place so the Text assignments below
                ' never receive DBNull. FC_MODIF defaults to today, and H_MODIF and any other date
                ' to the current date and time.
                If Fila.IsNull(j) = True Then
                    ' Column types not listed here keep DBNull.
                    Select Case Columnas(j).DataType.ToString
                        Case "System.String"
                            Fila(j) = ""
                        Case "System.Boolean"
                            Fila(j) = False
                        Case "System.Byte"
                            Fila(j) = CByte(0)
                        Case "System.Char"
                            Fila(j) = " "c
                        Case "System.DateTime"
                            If Columnas(j).ColumnName = "FC_MODIF" Then
                                Fila(j) = Now.Date
                            ElseIf Columnas(j).ColumnName = "H_MODIF" Then
                                Fila(j) = Now()
                            Else
                                Fila(j) = Now()
                            End If
                        Case "System.Int32"
                            Fila(j) = 0
                    End Select
                End If
            Next

            ' Checking a button raises CheckedChanged, which updates vRb. "TengoDinero" has no
            ' button and checks nothing; unknown types fall back to STRING.
            Select Case Fila("C_ANSWERTYPE")
                Case "STRING"
                    Me.RadioButton0N.Checked = True
                Case "BOOL"
                    Me.RadioButton1N.Checked = True
                Case "TengoDinero"
                Case "MFECHA"
                    Me.RadioButton3N.Checked = True
                Case "TengoCaja"
                    Me.RadioButton4N.Checked = True
                Case Else
                    Me.RadioButton0N.Checked = True
            End Select

            ' This folio is the key used by the UPDATE and the DELETE, and BtnComentarios parses
            ' it as an Integer.
            Me.TxtFolio.Text = Fila("C_REVISION")
            Me.TxtDescripcion.Text = Fila("DESCRIPT")
            Me.TxtSubTema.Text = Fila("C_PS_TEMA_ID")
            Me.LblSubTemaDescripcion.Text = Fila("TEMA_NAME")
            Me.TxtDescripcion.Text = Fila("DESCRIPT")
            Me.TxtObservacion.Text = Fila("DETALLE")
            Me.TxtFecha.Text = Fila("FC_MODIF")
            Me.TxtHora.Text = Fila("H_MODIF")
            Me.TxtIniciales.Text = Fila("REVI")
            Me.LblRevisorNombre.Text = Fila("REVISO")
            Me.LblUsuarioNombre.Text = Fila("NOMBRE_CREADOR")

            ' The current user fills in reviewer initials and name only when answering and the
            ' record has none yet; an existing reviewer is kept.
            If Me.TxtIniciales.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit Then
                    Me.TxtIniciales.Text = userInitials
                End If
            End If

            If Me.LblRevisorNombre.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit Then
                    Me.LblRevisorNombre.Text = Me.userName
                End If
            End If

            Me.TxtSubTemaRespuesta.Text = Fila("ACCURACY")
            Me.LblSubTemaRespuestaDescripcion.Text = Fila("C_RQ_FCREALIZACION")

            ' "0" comes from a null Int32 replaced above and an empty string from a null string
            ' column, so either means no answer subtopic yet, and the question's subtopic becomes
            ' the starting answer.
            If Me.TxtSubTemaRespuesta.Text.Trim = "0" Or Me.TxtSubTemaRespuesta.Text.Trim.Length = 0 Then
                If Me.AllowAnswerEdit Then
                    Me.TxtSubTemaRespuesta.Text = Me.TxtSubTema.Text
                    Me.LblSubTemaRespuestaDescripcion.Text = Me.LblSubTemaDescripcion.Text
                End If
            End If

            Me.TxtComentario.Text = Fila("COMENTARIOS")
            Me.TxtRespuesta.Text = Fila("OBSERVATION")

            Nivel = Fila("nd")
            iniciales = Fila("IdCreador")

            ' TengoCaja questions always show as closed, and the check box cannot be changed.
            If Me.RadioButton4N.Checked Then
                Me.ChkCerrada.Checked = True
                Me.ChkCerrada.Enabled = False
                Me.LblCerrada.Enabled = False
            End If

            If AllowAnswerEdit Then
                Me.TxtRespuesta.Focus()
            End If

            ' Users whose level is not exactly "Admin" cannot save or delete TengoCaja questions.
            If Me.userLevel <> "Admin" And Fila("C_ANSWERTYPE") = "TengoCaja" Then
                Me.BtnGuardar.Enabled = False
                Me.BtnEliminar.Enabled = False
            End If

        Catch ex As Exception
            MessageBox.Show("Error al Cargar Pregunta." & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' TxtFolio.ReadOnly also acts as the flag TextBox_GotFocus reads to send focus to Cancel.
    ''' </summary>
    Private Sub Bloquear()
        '    Bloquear los controles de esta formularios.
        Me.TxtSubTema.ReadOnly = True
        Me.RadioButton0N.Enabled = False
        Me.RadioButton1N.Enabled = False
        Me.RadioButton3N.Enabled = False
        Me.RadioButton4N.Enabled = False
        Me.TxtDescripcion.ReadOnly = True
        Me.TxtObservacion.ReadOnly = True
        Me.TxtFecha.ReadOnly = True
        Me.TxtHora.ReadOnly = True
        Me.TxtIniciales.ReadOnly = True
        Me.TxtSubTemaRespuesta.ReadOnly = True
        Me.TxtRespuesta.ReadOnly = True
        Me.TxtComentario.ReadOnly = True
        Me.TxtFolio.ReadOnly = True

        Me.BtnGuardar.Enabled = False
    End Sub

    ''' <summary>
    ''' Question fields are disabled and removed from the tab order; only the answer subtopic,
    ''' response and comment stay editable.
    ''' </summary>
    Private Sub Habilitar()
        Me.TxtSubTema.Enabled = False
        Me.TxtSubTema.TabStop = False

        Me.RadioButton0N.Enabled = False
        Me.RadioButton1N.Enabled = False
        Me.RadioButton3N.Enabled = False
        Me.RadioButton4N.Enabled = False

        Me.TxtDescripcion.Enabled = False
        Me.TxtDescripcion.TabStop = False
        Me.TxtObservacion.Enabled = False
        Me.TxtObservacion.TabStop = False
        Me.TxtFecha.ReadOnly = True
        Me.TxtFecha.TabStop = False
        Me.TxtHora.ReadOnly = True
        Me.TxtHora.TabStop = False
        Me.TxtIniciales.ReadOnly = True
        Me.TxtIniciales.TabStop = False

        Me.TxtSubTemaRespuesta.ReadOnly = False
        Me.TxtSubTemaRespuesta.Enabled = True
        Me.TxtRespuesta.ReadOnly = False
        Me.TxtRespuesta.Enabled = True
        Me.TxtComentario.ReadOnly = False
        Me.TxtComentario.Enabled = True

        Me.TxtFolio.ReadOnly = True
        Me.TxtFolio.TabStop = False

        Me.BtnGuardar.Enabled = True

    End Sub

    ''' <summary>
    ''' F4 lookup for the answer subtopic, same pattern as TxtSubTema.
    ''' </summary>
    Private Sub TxtSubTemaRespuesta_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSubTemaRespuesta.KeyDown
        If e.KeyCode = Keys.F4 Then
            Dim sampl As String
            Dim TemaD As String

            With Me.TxtSubTemaRespuesta
                sampl = .Text
                With Me.LblSubTemaRespuestaDescripcion
                    TemaD = .Text
                    ayudaF4(sampl, TemaD)
                    .Text = TemaD
                End With
                .Text = sampl
            End With

        End If
    End Sub

    ''' <summary>
    ''' Double-click lookup for the answer subtopic; values are unchanged if nothing is picked.
    ''' </summary>
    Private Sub TxtSubTemaRespuesta_DoubleClick(sender As Object, e As EventArgs) Handles TxtSubTemaRespuesta.DoubleClick
        Dim SubTitle, SubTitleD As String

        With Me.TxtSubTemaRespuesta
            SubTitle = .Text
            With Me.LblSubTemaRespuestaDescripcion
                SubTitleD = .Text
                ayudaF4(SubTitle, SubTitleD)
                .Text = SubTitleD
            End With
            .Text = SubTitle
        End With
    End Sub

    Private Sub GuardarRegistro()
        Dim j As Integer
        Dim strTipo As String
        Dim strHora As String = String.Empty
        Dim strMinuto As String = String.Empty
        Dim strSegundo As String = String.Empty
        ' The row is created before validation but is added to the table only on the success path,
        ' so a rejected entry leaves ds untouched.
        Fila = ds.Tables(0).NewRow()
        Fila.BeginEdit()
        If LblSubTemaDescripcion.Text = "Descripcion No Existe" Or LblSubTemaDescripcion.Text = String.Empty Then
            MessageBox.Show("El sub tema capturado no existe.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TxtSubTema.Focus()
        ElseIf Trim(TxtSubTema.Text) = String.Empty OrElse Trim(TxtDescripcion.Text) = String.Empty Then
            MessageBox.Show("Capture el sub tema y la descripción de la pregunta.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TxtSubTema.Focus()
        Else
            ' Null non-auto-increment Boolean, Byte and Int32 columns get zero values; strings,
            ' chars and dates stay DBNull unless set below.
            For j = 0 To ds.Tables(0).Columns.Count - 1
                If Fila.IsNull(j) Then
                    If Not ds.Tables(0).Columns(j).AutoIncrement Then
                        Select Case ds.Tables(0).Columns(j).DataType.ToString
                            Case "System.String"
                            Case "System.Boolean"
                                Fila(j) = False
                            Case "System.Byte"
                                Fila(j) = CByte(0)
                            Case "System.Char"
                            Case "System.DateTime"
                            Case "System.Int32"
                                Fila(j) = 0
                        End Select
                    End If
                End If
            Next

            Fila("IdCreador") = userInitials
            Fila("NOMBRE_CREADOR") = userName
            ' Next folio is the last loaded folio plus one, as computed by fncIni.
            Fila("C_REVISION") = fncIni() + 1
            Fila("C_PS_TEMA_ID") = Trim(TxtSubTema.Text)
            Fila("TEMA_NAME") = Trim(LblSubTemaDescripcion.Text)
            Fila("DESCRIPT") = Trim(TxtDescripcion.Text)
            Fila("DETALLE") = Trim(TxtObservacion.Text)
            Fila("nd") = 1
            Fila("FC_MODIF") = Now.Date

            ' Each part is zero-padded to two digits, so 9:05:07 is stored as "09:05:07".
            If Now.Hour.ToString.Length = 1 Then
                strHora &= "0"
            End If
            If Now.Minute.ToString.Length = 1 Then
                strMinuto &= "0"
            End If
            If Now.Second.ToString.Length = 1 Then
                strSegundo &= "0"
            End If
            strHora = strHora & Now.Hour.ToString
            strMinuto = strMinuto & Now.Minute.ToString
            strSegundo = strSegundo & Now.Second.ToString
            Fila("H_MODIF") = strHora & ":" & strMinuto & ":" & strSegundo

            ' Turns the checked slot back into the stored type code, the reverse of InfoComplete's
            ' mapping.
            Select Case RadioButtons(vRb).Name
                Case "RadioButton0N"
                    strTipo = "STRING"
                Case "RadioButton1N"
                    strTipo = "BOOL"
                Case "RadioButton2N"
                    strTipo = "TengoDinero"
                Case "RadioButton3N"
                    strTipo = "MFECHA"
                Case "RadioButton4N"
                    strTipo = "TengoCaja"
                Case Else
                    strTipo = "STRING"
            End Select
            Fila("C_ANSWERTYPE") = strTipo

            Fila.EndEdit()
            oCmdBuilder.DataAdapter = da
            ' The row is added before Update; if Update fails it is removed again, so ds keeps no
            ' unsaved row and fncIni does not count it next time.
            ds.Tables(0).Rows.Add(Fila)
            Try
                da.Update(ds)
            Catch ex As Exception
                ds.Tables(0).Rows.Remove(Fila)
                MessageBox.Show("Error al guardar la pregunta. " & ex.Message)
                Exit Sub
            End Try
            ' Marks all rows in ds as Unchanged, so a later Update sends only newly added rows.
            ds.AcceptChanges()
            MessageBox.Show("Se guardó la pregunta con folio: " & CStr(Fila("C_REVISION")))
            LimpiarElementos()
        End If
    End Sub

    ''' <summary>
    ''' Returns False and keeps the form open when validation fails, no row matched the folio, or
    ''' the database call threw; returns True only after at least one row was updated.
    ''' </summary>
    Private Function ActualizarRegistro() As Boolean
        Dim strSql As String
        Dim filas As Integer
        Try
            If LblSubTemaRespuestaDescripcion.Text = "Descripcion No Existe" Or LblSubTemaRespuestaDescripcion.Text = String.Empty Then
                MessageBox.Show("El sub tema capturado no existe.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TxtSubTemaRespuesta.Focus()
                Return False
            End If
            If Trim(TxtSubTemaRespuesta.Text) = String.Empty OrElse Trim(TxtRespuesta.Text) = String.Empty Then
                MessageBox.Show("Capture el sub tema y la respuesta.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TxtSubTemaRespuesta.Focus()
                Return False
            End If

            strSql = "UPDATE C_REVISIONES SET ACCURACY = @ACCURACY, C_RQ_FCREALIZACION = @C_RQ_FCREALIZACION, REVI = @REVI, REVISO = @REVISO, FC_RESPUESTA = @FC_RESPUESTA, OBSERVATION = @OBSERVATION, COMENTARIOS = @COMENTARIOS"
            ' CERRADA is set to 1 only when the box is checked; an unchecked box leaves the stored
            ' value as it is.
            If ChkCerrada.Checked Then
                strSql = strSql & ", CERRADA = 1"
            End If
            strSql = strSql & " WHERE C_REVISION = @C_REVISION"

            Using oConn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                Using oCmd As New SqlCommand(strSql, oConn)
                    oCmd.Parameters.AddWithValue("@ACCURACY", TxtSubTemaRespuesta.Text.Trim)
                    oCmd.Parameters.AddWithValue("@C_RQ_FCREALIZACION", LblSubTemaRespuestaDescripcion.Text.Trim)
                    oCmd.Parameters.AddWithValue("@REVI", TxtIniciales.Text.Trim)
                    oCmd.Parameters.AddWithValue("@REVISO", LblRevisorNombre.Text.Trim)
                    ' The answer time is sent as text in the form "yyyy-MM-dd HH:mm:ss".
                    oCmd.Parameters.AddWithValue("@FC_RESPUESTA", Format(Now, "yyyy-MM-dd HH:mm:ss"))
                    oCmd.Parameters.AddWithValue("@OBSERVATION", TxtRespuesta.Text.Trim)
                    oCmd.Parameters.AddWithValue("@COMENTARIOS", TxtComentario.Text.Trim)
                    oCmd.Parameters.AddWithValue("@C_REVISION", TxtFolio.Text.Trim)
                    oConn.Open()
                    filas = oCmd.ExecuteNonQuery()
                End Using
            End Using
            If filas = 0 Then
                MessageBox.Show("No se actualizó el registro.")
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Error al guardar la respuesta. " & ex.Message & vbCrLf & ex.StackTrace)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Focus requested during Load comes before the form is shown, so it is requested again on the
    ''' first activation.
    ''' </summary>
    Private Sub Preguntar_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If FirstTime Then
            FirstTime = False
            If AllowAnswerEdit Then
                Me.TxtRespuesta.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike TxtSubTema, the lookup here runs whenever the text is numeric, with no ReadOnly
    ''' check.
    ''' </summary>
    Private Sub TxtSubTemaRespuesta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSubTemaRespuesta.LostFocus
        Me.LblAyuda.Text = String.Empty
        If IsNumeric(Me.TxtSubTemaRespuesta.Text.Trim) = False Then
            Me.LblSubTemaRespuestaDescripcion.Text = String.Empty
        Else
            oCmdB.CommandText = "SELECT * FROM C_PS_TEMA WHERE C_PS_TEMA_ID = " & Trim(Me.TxtSubTemaRespuesta.Text.Trim)
            Dim rdr As DataTable = DataAccess.SqlHelper.ExecuteDatatable(oCmdB.CommandText, [GLOBAL].CONFIG.CONN_STRING_PASS)
            Try
                dRc = rdr.Rows(0)
                Me.TxtSubTemaRespuesta.Text = dRc("C_PS_TEMA_ID")
                Me.LblSubTemaRespuestaDescripcion.Text = dRc("DESCRIPCION")
            Catch
                LblSubTemaRespuestaDescripcion.Text = "Descripcion No Existe"
            End Try
        End If
    End Sub

    Private Sub BtnEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnEliminar.Click
        Dim filas As Integer
        Dim strSql As String
        ' Ownership is checked only for TengoCaja questions. If the record's nd is "Admin", only
        ' the creator may delete; otherwise only the reviewer whose initials are shown may.
        If Me.RadioButton4N.Checked Then
            If Nivel = "Admin" Then
                If userInitials <> iniciales Then
                    MessageBox.Show("Solo quien creó la pregunta puede eliminarla.")
                    Exit Sub
                End If
            Else
                If userInitials <> Me.TxtIniciales.Text.Trim Then
                    MessageBox.Show("Solo quien revisó la pregunta puede eliminarla.")
                    Exit Sub
                End If
            End If
        End If

        If MessageBox.Show("¿Desea eliminar la pregunta?", "Eliminar", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then
            Exit Sub
        End If

        Try
            Me.Cursor = Cursors.WaitCursor
            strSql = "DELETE FROM C_REVISIONES WHERE C_REVISION = @C_REVISION"
            Using oConn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                Using oCmd As New SqlCommand(strSql, oConn)
                    oCmd.Parameters.AddWithValue("@C_REVISION", Me.TxtFolio.Text.Trim)
                    oConn.Open()
                    filas = oCmd.ExecuteNonQuery()
                End Using
            End Using
            ' The cursor is restored on both the success and the error path. If no row was
            ' deleted, a message is shown but the form still closes.
            Me.Cursor = Cursors.Default
            If filas = 0 Then
                MessageBox.Show("No se eliminó el registro.")
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("Error al eliminar la pregunta. " & ex.Message & vbCrLf & ex.StackTrace)
            Exit Sub
        End Try
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Needs an integer folio, so in new-question mode, where TxtFolio is empty, the button does
    ''' nothing. The current values are copied into the Comment dialog, which is shown modally and
    ''' disposed after it closes.
    ''' </summary>
    Private Sub BtnComentarios_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnComentarios.Click
        Dim folio As Integer
        If Not Integer.TryParse(Me.TxtFolio.Text, folio) Then
            Exit Sub
        End If
        Dim cmntC1 As New Comment

        cmntC1.LblSubTema_Codigo.Text = Me.LblSubTemaDescripcion.Text.Trim
        cmntC1.LblCriterio_Codigo.Text = Me.TxtDescripcion.Text.Trim
        cmntC1.LblDescrip_Codigo.Text = Me.TxtObservacion.Text.Trim
        cmntC1.LblFolio.Text = Me.LblSubTemaRespuestaDescripcion.Text.Trim
        cmntC1.lblToDO.Text = Me.TxtRespuesta.Text.Trim
        cmntC1.lblFecha.Text = Me.TxtComentario.Text.Trim
        cmntC1.qFolio = folio
        cmntC1.userInitials = Me.userInitials
        cmntC1.ShowDialog()
        cmntC1.Dispose()
    End Sub

    ''' <summary>
    ''' Closes without saving; the Disposed handler releases oConn2.
    ''' </summary>
    Private Sub BtnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancelar.Click
        MyBase.Dispose()
    End Sub

End Class
End Namespace
