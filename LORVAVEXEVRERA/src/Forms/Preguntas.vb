' Lets the user browse question records from the PreguntasOrdenadasV view in a read-only grid,
' open one in the Preguntar dialog, or start a new one there. The form starts collapsed. Loading
' either the full list or the active list enlarges it and shows the actions group. tipoLista
' records which list was last loaded, so Visualizar can reload that same list after its dialog
' closes. The caller must set userInitials, userName and userLevel before the form is first
' activated, because ChangeFocus checks them at that point.
Imports System.Data.SqlClient

Namespace Forms
Partial Public Class Preguntas
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opened on load and closed when the form closes; the list queries go through their own
    ''' adapter connections built from the same connection string.
    ''' </summary>
    Private cnPreguntas As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the most recent list. Each load replaces it with a new DataSet before filling, so a
    ''' failed fill leaves it with no tables.
    ''' </summary>
    Private dsPreguntas As DataSet
    Public userInitials As String
    Public userName As String
    ''' <summary>
    ''' Compared against "Administrador" in ListaTotal to choose the query filter.
    ''' </summary>
    Public userLevel As String

    Private Sub Cargartabla(ByVal According As String, ByVal encabezados() As String, Optional ByVal iniciales As String = Nothing)
        Dim estilo As DataGridTableStyle = New DataGridTableStyle
        Dim adaptador As New SqlDataAdapter(According, [GLOBAL].CONFIG.CONN_STRING_PASS)
        If Not iniciales Is Nothing Then
            adaptador.SelectCommand.Parameters.AddWithValue("@iniciales", iniciales)
        End If
        Try
            dsPreguntas = New DataSet
            ' Brings key schema from the source, where available, along with the columns.
            adaptador.MissingSchemaAction = MissingSchemaAction.AddWithKey
            adaptador.Fill(dsPreguntas)
        Catch Exp As Exception
            MessageBox.Show(Exp.Message)
            Exit Sub
        End Try
        Dim numColumnas As Integer = encabezados.Length
        ' A VB array declared with upper bound numColumnas has numColumnas + 1 slots; the extra
        ' slot stays empty.
        Dim columnas(numColumnas) As DataGridTextBoxColumn
        Dim columna As DataColumn
        Dim i As Integer
        estilo.MappingName = dsPreguntas.Tables(0).TableName
        estilo.ReadOnly = True
        Me.dgListaPreguntas.DataSource = dsPreguntas.Tables(0)
        For i = LBound(encabezados) To UBound(encabezados)
            columnas(i) = New DataGridTextBoxColumn
            columnas(i).HeaderText = encabezados(i)
            columna = dsPreguntas.Tables(0).Columns(i)
            columnas(i).MappingName = columna.ColumnName
            Try
                ' Splits the grid width evenly, leaving 56 pixels of margin: for a 556-pixel grid
                ' and 5 headers, (556 - 56) / 5 = 100. Any failure leaves the column at its
                ' default width.
                columnas(i).Width = (Me.dgListaPreguntas.Width - 56) / numColumnas
            Catch
            End Try
            estilo.GridColumnStyles.Add(columnas(i))
        Next
        Try
            ' Clearing first leaves this new style as the grid's only table style.
            Me.dgListaPreguntas.TableStyles.Clear()
            Me.dgListaPreguntas.TableStyles.Add(estilo)
            Me.dgListaPreguntas.CaptionVisible = False
        Catch We As Exception
            MsgBox(We)
        End Try
    End Sub

    Private Sub OpenConn()
        cnPreguntas.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
        cnPreguntas.Open()
    End Sub

    ''' <summary>
    ''' Collapsed layout used at start, before child dialogs, and when the search buttons regain
    ''' focus; it hides the list actions group.
    ''' </summary>
    Private Sub Inicio()
        Me.Width = 256
        Me.Height = 196
        Me.gbAccionesListaPreguntas.Visible = False
    End Sub

#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'Llamada requerida por el Diseñador de Windows Forms.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' 0 means the full list and 1 the active list; Visualizar reads it to reload the same list.
    ''' </summary>
    Private tipoLista As Integer = 0
    ''' <summary>
    ''' Ensures ChangeFocus validates the user fields on the first activation only.
    ''' </summary>
    Private primeraActivacion As Boolean = True

#End Region

    ''' <summary>
    ''' If the connection cannot be opened, the form is disposed right after the message and is not
    ''' shown.
    ''' </summary>
    Private Sub CargarVentana(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Inicio()
        Try
            Me.OpenConn()
        Catch ex As Exception
            MessageBox.Show("No fue posible establecer la conexión con la base de datos.")
            Me.Dispose()
            Exit Sub
        End Try
        Me.Show()
    End Sub

    'Propósito: Si la lista no está vacia, pasa a modo vista el usuario seleccionó 
    '           el boton bVisualizarListaPreguntas
    '-------------------------------------------------------------------------
    Private Sub Visualizar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bVisualizarListaPreguntas.Click, dgListaPreguntas.DoubleClick
        ' Also covers a failed load, where the DataSet has no tables.
        If dsPreguntas.Tables.Count = 0 OrElse (dsPreguntas.Tables(0).Rows.Count) = 0 Then
            MsgBox("No hay ninguna pregunta en la lista.")
            Exit Sub
        End If

        ' Guards against a grid row index that is past the loaded rows.
        If (dsPreguntas.Tables(0).Rows.Count <= dgListaPreguntas.CurrentRowIndex) Then
            MsgBox("No hay ninguna pregunta en la lista.")
            Exit Sub
        End If

        Dim frmPregunta As Preguntar
        frmPregunta = New Preguntar
        ' The grid is bound to this same table, so its BindingContext current row is the row
        ' selected in the grid.
        frmPregunta.Fila = CType(BindingContext(dsPreguntas.Tables(0)).Current, DataRowView).Row
        frmPregunta.Columnas = dsPreguntas.Tables(0).Columns
        frmPregunta.Editar = False
        frmPregunta.AllowAnswerEdit = True
        frmPregunta.userInitials = userInitials
        frmPregunta.userName = userName
        frmPregunta.userLevel = userLevel
        frmPregunta.ShowDialog()
        frmPregunta = Nothing
        ' Reloads after the dialog so that changes made in it show in the list that was on screen.
        If tipoLista = 0 Then
            ListaTotal()
        Else
            ListaActiva()
        End If
    End Sub

    Private Sub OcultarLista(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bListaActivaBuscarPreguntas.GotFocus, bListaTotalBuscarPreguntas.GotFocus
        Me.Inicio()
    End Sub
    'Propósito: Terminar la ventana para saber las preguntas
    '-------------------------------------------------------------------------
    Private Sub CerrarVentana(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.cnPreguntas.Close()
    End Sub

    ''' <summary>
    ''' Opens Preguntar in edit mode without a row, for a new question; the list is not reloaded
    ''' afterwards.
    ''' </summary>
    Private Sub Buscar(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bNuevaPreguntaBuscarPreguntas.Click
        Dim frmPregunta As New Preguntar
        Me.Inicio()
        With frmPregunta
            .Editar = True
            .userInitials = userInitials
            .userName = userName
            .userLevel = userLevel
            .ShowDialog()
        End With
    End Sub

    'Propósito:Despliega todas las preguntas con la opcion de inactivas
    '-------------------------------------------------------------------------
    Private Sub ListaTotal(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bListaTotalBuscarPreguntas.Click
        ' Set before loading so that a later Visualizar reloads this list.
        tipoLista = 0
		Me.ListaTotal()
	End Sub
    'Propósito:Despliega sólo las preguntas activas
    '-------------------------------------------------------------------------
    Private Sub ListaActiva(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bListaActivaBuscarPreguntas.Click
        tipoLista = 1
        Me.ListaActiva()
	End Sub

    Private Sub AyudaListaPreguntas(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bListaPreguntasSalir.Click
        Me.Inicio()
        Me.bNuevaPreguntaBuscarPreguntas.Focus()
    End Sub

    ''' <summary>
    ''' Escape on the main buttons closes the whole form.
    ''' </summary>
    Private Sub BotonesBuscarPreguntas_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bListaActivaBuscarPreguntas.KeyDown, bListaTotalBuscarPreguntas.KeyDown, bNuevaPreguntaBuscarPreguntas.KeyDown, bSalirBuscarPreguntas.KeyDown, bAyudaListaPreguntas.KeyDown
        If e.KeyCode = Keys.Escape Then
		Me.Close()
		Me.Dispose()
		End If
	End Sub

    ''' <summary>
    ''' Escape inside the list area only collapses the form and returns focus to the new-question
    ''' button.
    ''' </summary>
    Private Sub dgListaPreguntas_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgListaPreguntas.KeyDown, gbAccionesListaPreguntas.KeyDown, bListaPreguntasSalir.KeyDown, bVisualizarListaPreguntas.KeyDown
        If e.KeyCode = Keys.Escape Then
		Me.Inicio()
		Me.bNuevaPreguntaBuscarPreguntas.Focus()
		End If
	End Sub

    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSalirBuscarPreguntas.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Type 0 rows are always included. For non-administrators the query also adds type 2 rows and
    ''' rows whose U_idVisibilidad contains the user's initials; for example, initials "ABC" match
    ''' the pattern '%ABC%'.
    ''' </summary>
    Private Sub ListaTotal()
        Dim consulta As String
        consulta = "SELECT * FROM PreguntasOrdenadasV " & _
         "WHERE U_idTipo = 0 "
        If Me.userLevel <> "Administrador" Then
            consulta = consulta & "OR U_idTipo = 2 " & _
            "OR U_idVisibilidad Like '%' + @iniciales + '%' "
        End If
        consulta = consulta & "ORDER BY U_Nombre ASC"

        ' Passing String.Empty instead of Nothing means the parameter is always added, even when
        ' the administrator query does not reference it.
        Me.Cargartabla(consulta, New String() {"ID", "ESTADO", "NOMBRE", "RESPUESTA", "MODIFICADO"}, If(Me.userInitials, String.Empty))

        Me.Width = 590
        Me.Height = 428
        Me.gbAccionesListaPreguntas.Text = "Entrar datos de Pregunta"
        Me.gbAccionesListaPreguntas.Visible = True
        Me.gbAccionesListaPreguntas.Focus()
    End Sub
    Private Sub ListaActiva()
        ' Lists type 1 rows only, with no per-user filter, so no parameter is passed.
        Me.Cargartabla("SELECT *" & " FROM PreguntasOrdenadasV  " & "WHERE U_idTipo = 1 " & "ORDER BY U_Nombre ASC", New String() {"ID", "ESTADO", "NOMBRE", "RESPUESTA", "MODIFICADO"})
        Me.Width = 590
        Me.Height = 428
        Me.gbAccionesListaPreguntas.Text = "Pregunta Observación"
        Me.gbAccionesListaPreguntas.Visible = True
        Me.gbAccionesListaPreguntas.Focus()
    End Sub

    ''' <summary>
    ''' Shows frmFAQSubjects modally after collapsing the form.
    ''' </summary>
    Private Sub VerMetodos(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bAyudaListaPreguntas.Click
        Dim ErrorHelper As New frmFAQSubjects
        Me.Inicio()
        With ErrorHelper
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' On first activation, checks the user fields in the order initials, name, level. The first
    ''' missing one is reported and the form is disposed.
    ''' </summary>
    Private Sub ChangeFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If primeraActivacion Then
            primeraActivacion = False
            If userInitials Is Nothing Then
                MessageBox.Show("La forma fue invocada sin proveer las iniciales del usuario.", "Error de acceso")
                Me.Dispose()
            ElseIf userName Is Nothing Then
                MessageBox.Show("La forma fue invocada sin el nombre del usuario.", "Error de acceso")
                Me.Dispose()
            ElseIf userLevel Is Nothing Then
                MessageBox.Show("La forma fue invocada sin el nivel de acceso del usuario.", "Error de acceso")
                Me.Dispose()
            End If
        End If
    End Sub

End Class
End Namespace
