Namespace Forms
Public Class ayudaF4x__CxC
    Dim _DSDatos As DataTable
    Dim _Datos_aux As DataTable
    Dim _Filtro As String = String.Empty
    Dim _Caption As String
    Dim _TituloCampo1 As String = String.Empty
    Dim _TituloCampo2 As String = String.Empty
    Dim _TituloCampo3 As String = String.Empty
    Dim _TituloCampo4 As String = String.Empty
    Dim _Campo1 As String = String.Empty
    Dim _Campo2 As String = String.Empty
    Dim _Campo3 As String = String.Empty
    Dim _Campo4 As String = String.Empty
    ''' <summary>
    ''' Slots 0 to 5 of both arrays are filled by the Campo1..Campo6 and Titulo1..Titulo6 setters,
    ''' and Grid__DarFormato reads only those six; index 6 is never written here.
    ''' </summary>
    Dim _titulos(6) As String
    Dim _campos(6) As String
    Dim _CampoOrden As Integer
    Dim _pos As Integer
    ''' <summary>
    ''' Set when the form loads and compared against the system double-click interval in
    ''' Grid_Click_.
    ''' </summary>
    Dim _UltimoClick As DateTime
    ''' <summary>
    ''' Number of grid columns actually built by Grid__DarFormato. It bounds the F4 cycle and tells
    ''' the width routines how many column styles exist.
    ''' </summary>
    Dim _countCampos As Integer = 0
    ''' <summary>
    ''' Number of underscores in the search text, so the number of extra OR terms the filter gets.
    ''' </summary>
    Dim _ContarFil As Integer
    Dim _MensajeCad As String
    ''' <summary>
    ''' VecBus1..VecBus5 hold the extra underscore-separated search terms. Each is overwritten only
    ''' when the current text has enough underscores, and it is read only in those same cases.
    ''' </summary>
    Dim VecBus1 As String
    Dim VecBus2 As String
    Dim VecBus3 As String
    Dim VecBus4 As String
    Dim VecBus5 As String
    ''' <summary>
    ''' The row handed back through SelectedRow. It is Nothing after Cancel or when the accepted
    ''' grid value matches no row.
    ''' </summary>
    Private drFilaSeleccionada As DataRow
    ''' <summary>
    ''' 1-based number of the CampoN being searched. It is set to 1 at load and advanced by F4, and
    ''' txt_campo_TextChanged maps it to the column name.
    ''' </summary>
    Dim intBtn As Integer
    ''' <summary>
    ''' DataSource must be assigned before the form loads, because Ayuda_Load reads _DSDatos
    ''' directly.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a 'InitializeComponent()'.
        _CampoOrden = 0
        _pos = 0
    End Sub
    Public Sub New(ByVal Source As DataTable)
        MyBase.New()
        'Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a 'InitializeComponent()'.
        _DSDatos = Source
        _CampoOrden = 0
        _pos = 0
    End Sub

#Region "MANTENIMIENTO A PROPIEDADES PARA LA CONFIGURACION DEL OBJETO"
    ''' <summary>
    ''' Setting the caption also changes the window title.
    ''' </summary>
    Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal Value As String)
            _Caption = Value
            Me.Text = _Caption
        End Set
    End Property
    Public ReadOnly Property SelectedRow() As DataRow
        Get
            Return Me.drFilaSeleccionada
        End Get
    End Property
    Property DataSource() As DataTable
        Get
            Return _DSDatos
        End Get
        Set(ByVal Binding As DataTable)
            _DSDatos = Binding
        End Set
    End Property
    Property Filtro() As String
        Get
            Return _Filtro
        End Get
        Set(ByVal Value As String)
            _Filtro = Value
        End Set
    End Property
    ''' <summary>
    ''' Campo1 serves as the initial sort column and as the key column that the accept paths search
    ''' when turning the selected grid cell back into a DataRow.
    ''' </summary>
    Property Campo1() As String
        Get
            Return _Campo1
        End Get
        Set(ByVal Value As String)
            _Campo1 = Value
            _campos(0) = Value
        End Set
    End Property
    Property Titulo1() As String
        Get
            Return _TituloCampo1
        End Get
        Set(ByVal TituloCampo As String)
            _TituloCampo1 = TituloCampo
            _titulos(0) = TituloCampo
        End Set
    End Property
    Property Campo2() As String
        Get
            Return _Campo2
        End Get
        Set(ByVal Value As String)
            _Campo2 = Value
            _campos(1) = Value
        End Set
    End Property
    Property Titulo2() As String
        Get
            Return _TituloCampo2
        End Get
        Set(ByVal Titulocampo2 As String)
            _TituloCampo2 = Titulocampo2
            _titulos(1) = Titulocampo2
        End Set
    End Property
    Property Campo3() As String
        Get
            Return _Campo3
        End Get
        Set(ByVal Value As String)
            _Campo3 = Value
            _campos(2) = Value
        End Set
    End Property
    Property Titulo3() As String
        Get
            Return _TituloCampo3
        End Get
        Set(ByVal Titulocampo3 As String)
            _TituloCampo3 = Titulocampo3
            _titulos(2) = Titulocampo3
        End Set
    End Property
    Property Campo4() As String
        Get
            Return _Campo4
        End Get
        Set(ByVal Value As String)
            _Campo4 = Value
            _campos(3) = Value
        End Set
    End Property
    Property Titulo4() As String
        Get
            Return _TituloCampo4
        End Get
        Set(ByVal Titulocampo4 As String)
            _TituloCampo4 = Titulocampo4
            _titulos(3) = Titulocampo4
        End Set
    End Property
    Dim _Campo5 As String
    Dim _TituloCampo5 As String
    Property Campo5() As String
        Get
            Return _Campo5
        End Get
        Set(ByVal Value As String)
            _Campo5 = Value
            _campos(4) = Value
        End Set
    End Property
    Property Titulo5() As String
        Get
            Return _TituloCampo5
        End Get
        Set(ByVal Titulocampo5 As String)
            _TituloCampo5 = Titulocampo5
            _titulos(4) = Titulocampo5
        End Set
    End Property
    Dim _Campo6 As String
    Dim _TituloCampo6 As String
    Property Campo6() As String
        Get
            Return _Campo6
        End Get
        Set(ByVal Value As String)
            _Campo6 = Value
            _campos(5) = Value
        End Set
    End Property
    Property Titulo6() As String
        Get
            Return _TituloCampo6
        End Get
        Set(ByVal Titulocampo6 As String)
            _TituloCampo6 = Titulocampo6
            _titulos(5) = Titulocampo6
        End Set
    End Property
    Dim _btnFactura As Boolean
    ''' <summary>
    ''' When True, Ayuda_Load enables btn_aceptar, which launches the external program for the
    ''' selected row.
    ''' </summary>
    Property btnFactura() As Boolean
        Get
            Return _btnFactura
        End Get
        Set(ByVal value As Boolean)
            _btnFactura = value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' The table style must exist before the grid is bound so that it applies to this table. The
    ''' column widths are then measured against the bound data. Any exception is shown in a message
    ''' box and the form stays open.
    ''' </summary>
    Private Sub Ayuda_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _UltimoClick = DateTime.Now
            ' Dar Formato para la ayuda
            Call Grid__DarFormato()
            ' An empty Campo1 gives an empty Sort string, which leaves the view unsorted.
            _DSDatos.DefaultView.Sort = _Campo1
            With Grid
                .DataSource = _DSDatos
                ' No Expand(-1): the table has no child rows to expand, and Mono's DataGrid rejects
                ' the row -1 (all rows) with an exception.
                Call .NavigateTo(0, _DSDatos.TableName)
                ' Header-click sorting is disabled so the rows stay in Campo1 order.
                .AllowSorting = False
            End With
            Call Grid__SizeDataGrid()
            Call Grid__CalculaColumnas()
            ' The label starts with the first field's title, and the search box is positioned just
            ' after it.
            Call txt_campo__Ubicacion(_TituloCampo1)
            ' If this changes the box text, txt_campo_TextChanged runs at once with intBtn still
            ' 0. Its Case Else then filters on Campo1, the same column as intBtn 1.
            txt_campo.Text = _Filtro.Trim
            ' Puts the caret at the end of the pre-filled text so typing extends the filter.
            txt_campo.SelectionStart = Len(txt_campo.Text.Trim)
            intBtn = 1
            If Me.btnFactura = False Then
                btn_aceptar.Enabled = False
            Else
                btn_aceptar.Enabled = True
            End If
        Catch ex As Exception

            MessageBox.Show("Se produjo el siguiente Error: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wired to the search box, not the form. Enter accepts the current row, and F4 moves the
    ''' search to the next shown field.
    ''' </summary>
    Private Sub Ayuda_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_campo.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call btn_aceptar__Click()
        ElseIf e.KeyCode = Keys.F4 Then
            ' Wraps round the built columns: with _countCampos = 3, intBtn goes 1, 2, 3, 1. With
            ' _countCampos = 0 it stays at 1.
            If intBtn + 1 > _countCampos Then
                intBtn = 1
            Else
                intBtn += 1
            End If
            Dim t As String = If(_titulos(intBtn - 1), String.Empty)
            If t Is Nothing Then t = String.Empty
            ' The label now shows the new field's title, so the text box is moved and resized to
            ' follow it.
            Call txt_campo__Ubicacion(t)
            ' Clearing the box fires TextChanged when it held text, which removes the row filter
            ' so the new field starts from the full list.
            txt_campo.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Counts occurrences of Caracter by restarting InStr just past each hit. For "a_b_c" with "_",
    ''' hits at 2 and 4 and then 0 give 2. An empty Cadena gives 0.
    ''' </summary>
    Public Function Contar_(ByVal Cadena As String, ByVal Caracter As String) As Integer
        Dim Ini As Integer
        Dim IRet As Integer
        Ini = 0
        IRet = 0
        Do
            Ini = InStr(Ini + 1, Cadena, Caracter)
            If Ini = 0 Then Exit Do
            IRet = IRet + 1
        Loop
        Contar_ = IRet
    End Function
    ''' <summary>
    ''' Rebuilds the view's RowFilter on every edit. Underscores split the text into up to six
    ''' alternatives, each matched anywhere in the chosen column with LIKE and joined by OR.
    ''' </summary>
    Private Sub txt_campo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_campo.TextChanged
        Dim _FiltroSalida As String = String.Empty
        Dim _Campo As String
        Dim i_ContFil As Integer
        Dim _DescCampo As String

        ' The count is taken from the raw text and decides how many of dat(1) to dat(5) are read
        ' below.
        _ContarFil = Contar_(txt_campo.Text, "_")

        Dim dat() As String
        ' Doubling single quotes keeps each term inside the quoted LIKE literal of the filter
        ' expression before the text is split on underscores.
        dat = Split(Funciones.EscaparLike(Replace(txt_campo.Text, "'", "''")), "_")
        _Campo = dat(0)

        ' With more than five underscores no branch below matches, so _FiltroSalida stays empty
        ' and every row is shown.
        If _ContarFil >= 1 Then VecBus1 = dat(1)
        If _ContarFil >= 2 Then VecBus2 = dat(2)
        If _ContarFil >= 3 Then VecBus3 = dat(3)
        If _ContarFil >= 4 Then VecBus4 = dat(4)
        If _ContarFil >= 5 Then VecBus5 = dat(5)

        ' Case Else covers intBtn = 0, which happens during load, and falls back to Campo1.
        Select Case intBtn

            Case 1
                _DescCampo = _Campo1.Trim

            Case 2
                _DescCampo = _Campo2.Trim

            Case 3
                _DescCampo = _Campo3.Trim

            Case 4
                _DescCampo = _Campo4.Trim

            Case 5
                _DescCampo = _Campo5.Trim

            Case 6
                _DescCampo = _Campo6.Trim
            Case Else
                _DescCampo = _Campo1.Trim
        End Select

        ' Blank or whitespace-only text leaves the filter empty, so the whole table is listed.
        If Me.txt_campo.Text.Trim = String.Empty Then
            _FiltroSalida = If(_FiltroSalida, String.Empty)
        ElseIf _ContarFil = 0 Then
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        ElseIf _ContarFil = 1 Then
            ' Example: with dat = {"ab", "cd"} and column X this yields (X LIKE '%ab%' OR X LIKE
            ' '%cd%').
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%' OR " + _DescCampo + " LIKE '%" + VecBus1 + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        ElseIf _ContarFil = 2 Then
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%' OR " + _DescCampo + " LIKE '%" + VecBus1 + "%' OR " + _DescCampo + " LIKE '%" + VecBus2 + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        ElseIf _ContarFil = 3 Then
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%' OR " + _DescCampo + " LIKE '%" + VecBus1 + "%' OR " + _DescCampo + " LIKE '%" + VecBus2 + "%' OR " + _DescCampo + " LIKE '%" + VecBus3 + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        ElseIf _ContarFil = 4 Then
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%' OR " + _DescCampo + " LIKE '%" + VecBus1 + "%' OR " + _DescCampo + " LIKE '%" + VecBus2 + "%' OR " + _DescCampo + " LIKE '%" + VecBus3 + "%' OR " + _DescCampo + " LIKE '%" + VecBus4 + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        ElseIf _ContarFil = 5 Then
            _FiltroSalida = "(" + _DescCampo + " LIKE '%" + _Campo + "%' OR " + _DescCampo + " LIKE '%" + VecBus1 + "%' OR " + _DescCampo + " LIKE '%" + VecBus2 + "%' OR " + _DescCampo + " LIKE '%" + VecBus3 + "%' OR " + _DescCampo + " LIKE '%" + VecBus4 + "%' OR " + _DescCampo + " LIKE '%" + VecBus5 + "%')" & IIf(_FiltroSalida.Trim = String.Empty, _FiltroSalida, " AND " + _FiltroSalida)

        End If

        ' The grid is bound to the table, so it displays this DefaultView. Assigning RowFilter
        ' refilters the grid immediately.
        _DSDatos.DefaultView.RowFilter = _FiltroSalida
        i_ContFil = _DSDatos.DefaultView.Count
        ' Selects the first match and enables btn_ver_factura only when rows remain, since its
        ' accept path needs a current row.
        If i_ContFil > 0 Then
            Grid.Select(0)
            btn_ver_factura.Enabled = True
        Else
            btn_ver_factura.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Clicking btn_ver_factura runs the shared accept routine that returns the selected row.
    ''' </summary>
    Private Sub btn_aceptar__Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ver_factura.Click
        Call btn_aceptar__Click()
    End Sub

    ''' <summary>
    ''' Disposing closes the dialog. The caller then sees SelectedRow as Nothing.
    ''' </summary>
    Private Sub btn_cancelar__Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_cancelar.Click
        'Si se presiona "Cancelar" entonces vamos a cerrar el dialogo
        drFilaSeleccionada = Nothing
        Me.Dispose(True)
    End Sub
    Private Sub Grid_DoubleClick(sender As Object, e As EventArgs) Handles Grid.DoubleClick
        Call btn_aceptar__Click()
    End Sub
    ''' <summary>
    ''' Builds _Datos_aux as an empty clone of _DSDatos and imports the rows returned by Select. The
    ''' expression is chosen by whether the first row's Campo1 value is Int32. An empty table fails
    ''' at Rows(0), and that error goes to the message box like any other.
    ''' </summary>
    Private Sub CrearTablaAuxiliar1()
        Dim tipo As Type
        Dim esnumerico As Boolean
        Try
            _Datos_aux = New DataTable
            tipo = _DSDatos.Rows(0)(_Campo1).GetType
            esnumerico = tipo.Equals(System.Type.GetType("System.Int32"))
            If esnumerico = True Then
                Dim DrAuxiliar() As DataRow = _DSDatos.Select(_Campo1 + " = " + _Filtro.Trim + "'", _Campo1)
                _Datos_aux = _DSDatos.Clone
                Dim dr As DataRow
                For Each dr In DrAuxiliar
                    _Datos_aux.ImportRow(dr)
                Next
            Else
                Dim DrAuxiliar() As DataRow = _DSDatos.Select(_Campo1, _Campo1)
                _Datos_aux = _DSDatos.Clone
                Dim dr As DataRow
                For Each dr In DrAuxiliar
                    _Datos_aux.ImportRow(dr)
                Next
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One grid column per Campo1..Campo6 that is set, in that order, headed by its title; the number
    ''' of columns shown is kept in _countCampos.
    ''' </summary>
    Private Sub Grid__DarFormato()
        ' MappingName equal to the table name makes the grid use this style when it shows
        ' _DSDatos.
        Dim estilo As New DataGridTableStyle
        estilo.MappingName = _DSDatos.TableName
        estilo.ReadOnly = True
        _countCampos = 0
        For i As Integer = 0 To 5
            ' Skips fields left unset or not present in the table. Example: Campo1 and Campo3 set
            ' with Campo2 empty builds two columns, and _countCampos becomes 2.
            If Not String.IsNullOrEmpty(_campos(i)) AndAlso _DSDatos.Columns.Contains(_campos(i)) Then
                Dim columna As New DataGridTextBoxColumn
                columna.MappingName = _campos(i)
                columna.HeaderText = _titulos(i)
                estilo.GridColumnStyles.Add(columna)
                _countCampos += 1
            End If
        Next
        ' Replaces any earlier style so reloading does not stack duplicate styles.
        Grid.TableStyles.Clear()
        Grid.TableStyles.Add(estilo)
    End Sub
    ''' <summary>
    ''' Stretches the last shown column to fill the space left in the grid. Example: client width
    ''' 600 and no scrollbar give 596; row header 41 plus first columns of 100 and 150 give 291; the
    ''' gain is 305, and a last column of 120 becomes 305. At least one column must exist, or index
    ''' i - 1 fails.
    ''' </summary>
    Private Sub Grid__CalculaColumnas()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ganancia As Integer
        Dim MinMoulCol As Integer
        Dim tamTotal As Integer
        Dim table As DataTable = CType(Grid.DataSource, DataTable)
        i = table.Columns.Count
        i = _countCampos

        ' Subtracts the scrollbar width when visible, plus 4 pixels of border, to get the usable
        ' width.
        Dim VSBWidth As Integer = CInt(IIf(Grid.VerticalScrollBarVisible, SystemInformation.VerticalScrollBarWidth, 0))
        tamTotal = Grid.ClientSize.Width - VSBWidth - 4
        ' Starts the running total with the row header width when headers are shown.
        j = CInt(IIf(Grid.TableStyles(0).RowHeadersVisible, Grid.TableStyles(0).RowHeaderWidth, 0))
        k = 0
        While k < i - 1
            j += Grid.TableStyles(0).GridColumnStyles(k).Width
            k += 1
        End While

        If (j < tamTotal) Then
            ganancia = tamTotal - j
            MinMoulCol = Grid.TableStyles(0).GridColumnStyles(i - 1).Width
            ' Only widens; a last column already wider than the free space keeps its measured
            ' width.
            If (ganancia > MinMoulCol) Then
                Grid.TableStyles(0).GridColumnStyles(i - 1).Width = ganancia
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sizes each built column from its content, in column order, so Grid__CalculaColumnas can then
    ''' fill the leftover width.
    ''' </summary>
    Private Sub Grid__SizeDataGrid()
        Dim GridWidth As Double = 0
        Dim i, _cont As Integer
        _cont = CInt(Grid.DataSource.Columns.Count)
        _cont = _countCampos
        For i = 0 To _cont - 1
            GridWidth += CalculaNcolumnas(i)
        Next
    End Sub

    ''' <summary>
    ''' The width starts at header text + 20, and any cell wider than the current width sets it to
    ''' that cell + 10. Example: header 60 gives 80; a cell of 95 gives 105; a later 90 changes
    ''' nothing. All table rows are measured, not just filtered ones, and measurement wraps at 500.
    ''' Returns width + 10.
    ''' </summary>
    Private Function CalculaNcolumnas(ByVal colNum As Integer) As Double
        Dim Width As Integer = 0
        Dim i As Integer
        Dim totalNum As Integer = _DSDatos.Rows.Count
        Dim cName As String = Grid.TableStyles(0).GridColumnStyles(colNum).MappingName
        ' The Graphics is created from the grid's window handle and disposed once every
        ' measurement is done.
        Dim CurrentGraphics As Graphics = Graphics.FromHwnd(Grid.Handle)
        Dim CurrentStringFormat As New StringFormat(StringFormat.GenericTypographic)
        Dim CurrentSizeF As SizeF = CurrentGraphics.MeasureString(Grid.TableStyles(0).GridColumnStyles(colNum).HeaderText, Grid.Font, 500, CurrentStringFormat)
        Width = CInt(CurrentSizeF.Width + 20)
        For i = 0 To totalNum - 1
            CurrentSizeF = CurrentGraphics.MeasureString(_DSDatos.Rows(i).Item(cName).ToString, Grid.Font, 500, CurrentStringFormat)
            If CurrentSizeF.Width > Width Then
                Width = CInt(CurrentSizeF.Width + 10)
            End If
        Next
        CurrentGraphics.Dispose()
        With Grid.TableStyles(0)
            .GridColumnStyles(colNum).Width = Width
        End With
        ' Retorna el nuevo ancho de la columna
        Return Width + 10
    End Function
    ''' <summary>
    ''' Forces the current cell back to column 0 and selects the whole row, because the accept
    ''' routines read column 0. Focus then moves to btn_ver_factura so Enter or Space acts on that
    ''' row.
    ''' </summary>
    Private Sub Grid_CurrentCellChanged_(ByVal sender As Object, ByVal e As EventArgs) Handles Grid.CurrentCellChanged
        Dim x As New DataGridCell
        x.RowNumber = Grid.CurrentRowIndex
        x.ColumnNumber = 0
        Grid.CurrentCell = x
        Grid.Select(x.RowNumber)
        btn_ver_factura.Focus()
    End Sub
    Private Sub Grid_Navigate_(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' No Handles clause attaches this. When called, it shows the message only within one system
    ''' double-click interval of _UltimoClick, which is set only at load.
    ''' </summary>
    Private Sub Grid_Click_(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If DateTime.Now < _UltimoClick.AddMilliseconds(SystemInformation.DoubleClickTime) Then
            MessageBox.Show("Presionar F4 para retornar el tipo de cambio autorizado.")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Reads the current row's first grid column as text and takes the first table row whose Campo1
    ''' equals it, with quotes doubled. It then disposes the form. Example: "O'Neil" becomes Campo1
    ''' = 'O''Neil'. Nothing happens while the filter shows no rows.
    ''' </summary>
    Private Sub btn_aceptar__Click()
        If _DSDatos.DefaultView.Count > 0 Then
            Dim dr() As DataRow
            Dim XCELL As New DataGridCell(Grid.CurrentRowIndex, 0)
            Dim newNum As String = CType(Grid.Item(XCELL), String)
            dr = _DSDatos.Select(_Campo1 + " = '" + Replace(newNum, "'", "''") + "'")
            If dr.Length > 0 Then
                drFilaSeleccionada = dr(0)
            Else
                drFilaSeleccionada = Nothing
            End If

            ' Closing here ends a ShowDialog call, so the caller can read SelectedRow right away.
            MyBase.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Sets the label to the title followed by " :" and caps its width at the form width - 40. The
    ''' text box sits 10 px right of the label. Example: form 500, label at X 12 and 80 wide gives
    ''' box X 102 and width 500 - 40 - 102 + 16 = 374.
    ''' </summary>
    Private Sub txt_campo__Ubicacion(ByVal vCaption As String)
        lbl_Buscar.Text = vCaption.Trim + " :"
        If lbl_Buscar.Width > Me.Width - 40 Then
            lbl_Buscar.AutoSize = False
            lbl_Buscar.Width = Me.Width - 40
        End If
        Dim P As New Point
        P = lbl_Buscar.Location
        Dim P2 As New Point
        P2.X = P.X + lbl_Buscar.Width + 10 'OJO CON EL 10
        P2.Y = txt_campo.Location.Y
        txt_campo.Location = P2
        txt_campo.Width = Me.Width - 40 - txt_campo.Location.X + 16
    End Sub

    ''' <summary>
    ''' Enter pressed inside the grid accepts the current row, like a double-click.
    ''' </summary>
    Private Sub Grid_FechaClick_(sender As Object, e As EventArgs) Handles Grid.GridEnterPressed_
        Call btn_aceptar__Click()
    End Sub
    ''' <summary>
    ''' Wired to btn_aceptar. It finds the iCliente of the row matching the current row's first
    ''' column and starts the fixed external program with login, password and that number joined by
    ''' underscores. It blocks until the program exits. intRow stays 0 when nothing is listed or no
    ''' row matches.
    ''' </summary>
    Private Sub btn_ver_factura_Click(sender As Object, e As EventArgs) Handles btn_aceptar.Click
        Try
            Dim intRow As Integer = 0
            If _DSDatos.DefaultView.Count > 0 Then
                Dim XCELL As New DataGridCell(Grid.CurrentRowIndex, 0)
                Dim newNum As String = CType(Grid.Item(XCELL), String)
                Dim dr As DataRow() = _DSDatos.Select(_Campo1 + " = '" + Replace(newNum, "'", "''") + "'")
                If dr.Length > 0 Then
                    ' A DBNull or non-numeric iCliente fails the Integer conversion and ends in
                    ' the error message below.
                    intRow = dr(0).Item("iCliente")

                End If
            End If
            Dim ruta As String = "\\appserver.example\Aplicaciones\Gateway\bin\Gateway.exe"
            Dim argumentos As String = gUsuario.Login + "_" + gUsuario.Password + "_" + CStr(intRow)
            Dim myProcessor As New ProcessStartInfo(ruta, argumentos)
            Using myProcess As New Process()
                myProcess.StartInfo = myProcessor
                myProcess.Start()
                myProcess.WaitForExit()
            End Using
        Catch ex As Exception
            MessageBox.Show("Se produjo el siguiente error al leer la Factura. " + ex.Message)
        End Try
    End Sub


End Class
End Namespace
