' Shows the rows of a caller-supplied DataTable filtered on one column, and returns the row the
' user picks. The caller sets DataSource (or passes it to the constructor), Filtro and the
' Campo/Titulo pairs before the form loads. Load then copies the matching rows into a separate
' table, builds a read-only grid style from the fields that are set, binds the grid and sizes the
' columns to their contents and to the grid width. Picking a row goes through the grid's
' GridEnterPressed_ event, which stores the row in SelectedRow and disposes the form; Cancel
' leaves SelectedRow as Nothing.
Option Strict Off
Option Compare Binary
Imports LORVAVEX.EVRERA.Components

Namespace Forms
Public Class ayuda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Source table supplied by the caller; it is only read, and the matching rows are copied out
    ''' of it into _DataSourceFiltrada.
    ''' </summary>
    Private _DataSource As DataTable
    ''' <summary>
    ''' Table actually bound to the grid: a clone of the source structure holding the matching rows
    ''' sorted by Campo1. Column styles, measured widths and the picked row all refer to this table,
    ''' not to the source.
    ''' </summary>
    Private _DataSourceFiltrada As DataTable
    Private _Filtro As String = String.Empty
    Private _Caption As String
    Private _campo1 As String = String.Empty
    Private _titulo1 As String = String.Empty
    Private _campo2 As String = String.Empty
    Private _titulo2 As String = String.Empty
    Private _campo3 As String = String.Empty
    Private _titulo3 As String = String.Empty
    Private _campo4 As String = String.Empty
    Private _titulo4 As String = String.Empty
    Private _activationtime As DateTime
    Private _IndiceNuevaColumna As Integer = 0
    Private _SelectedRow As DataRow

#Region "Inicialización de Objetos de visualización"
    ''' <summary>
    ''' With this constructor, DataSource must be set before the form loads.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub
    Public Sub New(ByVal Source As DataTable)
        MyBase.New()
        ' Only stores the table; nothing is read until Load, so Campo1 and Filtro can still be set
        ' after construction.
        Me.InitializeComponent()
        _DataSource = Source
    End Sub
#End Region

#Region "Propiedades"

    ''' <summary>
    ''' Setting the caption also changes the form's title bar text.
    ''' </summary>
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(ByVal Value As String)
            _Caption = Value
            MyBase.Text = _Caption
        End Set
    End Property
    ''' <summary>
    ''' Nothing until a row is confirmed with Enter in the grid, and set back to Nothing by Cancel.
    ''' </summary>
    Public ReadOnly Property SelectedRow() As DataRow
        Get
            Return _SelectedRow
        End Get
    End Property
    Public Property DataSource() As DataTable
        Get
            Return _DataSource
        End Get
        Set(ByVal Value As DataTable)
            _DataSource = Value
        End Set
    End Property
    ''' <summary>
    ''' Search text, trimmed before use; on a string Campo1 it matches anywhere in the value, on
    ''' other types it must equal the value.
    ''' </summary>
    Public Property Filtro() As String
        Get
            Return _Filtro
        End Get
        Set(ByVal Value As String)
            _Filtro = Value
        End Set
    End Property
    ''' <summary>
    ''' Campo1 is used as the filter column, as the sort order of the filtered rows and as the first
    ''' grid column; if it names no column of DataSource, AplicarFiltro shows an error message.
    ''' </summary>
    Public Property Campo1() As String
        Get
            Return _campo1
        End Get
        Set(ByVal Value As String)
            _campo1 = Value
        End Set
    End Property
    Public Property Titulo1() As String
        Get
            Return _titulo1
        End Get
        Set(ByVal Value As String)
            _titulo1 = Value
        End Set
    End Property
    Public Property Campo2() As String
        Get
            Return _campo2
        End Get
        Set(ByVal Value As String)
            _campo2 = Value
        End Set
    End Property
    Public Property Titulo2() As String
        Get
            Return _titulo2
        End Get
        Set(ByVal Value As String)
            _titulo2 = Value
        End Set
    End Property
    Public Property Campo3() As String
        Get
            Return _campo3
        End Get
        Set(ByVal Value As String)
            _campo3 = Value
        End Set
    End Property
    Public Property Titulo3() As String
        Get
            Return _titulo3
        End Get
        Set(ByVal Value As String)
            _titulo3 = Value
        End Set
    End Property
    Public Property Campo4() As String
        Get
            Return _campo4
        End Get
        Set(ByVal Value As String)
            _campo4 = Value
        End Set
    End Property
    Public Property Titulo4() As String
        Get
            Return _titulo4
        End Get
        Set(ByVal Value As String)
            _titulo4 = Value
        End Set
    End Property
#End Region

#Region "Carga de datos"
    'Aplica el filtro a la tabla origen de datos..
    Private Sub AplicarFiltro()
        ' Needs Campo1 set. With an empty source table the grid gets an empty copy of its
        ' structure.
        Try
            Dim dt As New DataTable
            Dim ColType As Type
            Dim EsString As Boolean

            'Creamos una tabla vacía para copiarle la estructura
            _DataSourceFiltrada = dt

            'Obtenemos el tipo de dato del campo del filtro
            ColType = _DataSource.Columns(_campo1).DataType
            ' The column type comes from the column definition, so null values do not change
            ' the branch taken.
            EsString = ColType.Equals(System.Type.GetType("System.String"))

            'filtramos segun el tipo de dato de la columna.
            If EsString Then
                Dim FilasSel() As DataRow

                ' Example: Filtro " ab'c " on Campo1 "Nombre" becomes ab''c after trimming and
                ' quote doubling, is passed through Funciones.EscaparLike and ends up inside
                ' Nombre like '%...%'; the second Select argument sorts the matches by the same
                ' column. An empty Filtro yields the pattern '%%'.
                FilasSel = _DataSource.Select(_campo1 & " like '%" & Funciones.EscaparLike(_Filtro.Trim.Replace("'", "''")) & "%'", _campo1)

                'Copiamos la estructura del DataTable de la fuente de datos
                _DataSourceFiltrada = _DataSource.Clone()

                For Each itemDR As DataRow In FilasSel  'recorremos cada fila
                    _DataSourceFiltrada.ImportRow(itemDR)   'la importamos a la tabla vacia
                Next
            Else
                Dim FilasSel() As DataRow

                ' Other types use equality against a quoted literal, which DataTable.Select
                ' converts to the column type; for example, Filtro "42" on an integer column
                ' Codigo gives Codigo = '42'.
                FilasSel = _DataSource.Select(_campo1 & " = '" & _Filtro.Trim.Replace("'", "''") & "'", _campo1)

                'Copiamos la estructura del DataTable de la fuente de datos
                _DataSourceFiltrada = _DataSource.Clone()

                For Each itemDR As DataRow In FilasSel  'recorremos cada fila
                    _DataSourceFiltrada.ImportRow(itemDR)   'la importamos a la tabla vacia
                Next
            End If
        Catch ex As Exception
            ' When the failure happens before the clone (missing column, bad filter expression),
            ' _DataSourceFiltrada stays the empty table assigned at the start, which has no
            ' columns, so ConfigurarGrilla adds no column styles.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Order matters: ConfigurarGrilla needs the filtered table's name and columns, AjustarColumnas
    ''' needs the grid bound and styled, and AjustarGrilla needs the widths that AjustarColumnas has
    ''' just set.
    ''' </summary>
    Private Sub ayuda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _activationtime = Date.Now
            'Hacemos el query    '
            AplicarFiltro()
            ConfigurarGrilla()
            'rellenamos la grilla.
            Me.grdAyuda.DataSource = _DataSourceFiltrada
            'ajustamos las columnas
            AjustarColumnas()
            'Ajustamos el grid
            AjustarGrilla()
            ' Focus starts on the select button, so pressing Enter confirms the highlighted row
            ' through btnSeleccionar_Click.
            Me.btnSeleccionar.Focus()
        Catch ex As Exception
            MessageBox.Show("Error al iniciar la búsqueda: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps a whole row highlighted: whatever cell the user clicks, the current cell moves to
    ''' column 0 of that row, the row is selected and focus returns to the select button.
    ''' </summary>
    Private Sub grdAyuda_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdAyuda.CurrentCellChanged
        Dim Cell As New DataGridCell
        Cell.RowNumber = Me.grdAyuda.CurrentRowIndex
        Cell.ColumnNumber = 0
        Me.grdAyuda.CurrentCell = Cell
        Me.grdAyuda.Select(Cell.RowNumber)
        Me.btnSeleccionar.Focus()
    End Sub
    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        'Cerramos.
        _SelectedRow = Nothing
        ' Disposing closes the form; SelectedRow reads Nothing after a cancel.
        Me.Dispose(True)
    End Sub
    ''' <summary>
    ''' The row is not read here. Focus moves to the grid and an Enter key is sent to it, so the row
    ''' is taken by grdAyuda_GridEnterPressed_, the same path as pressing Enter in the grid.
    ''' </summary>
    Private Sub btnSeleccionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeleccionar.Click
        Me.grdAyuda.Focus()

        'Suelta la tecla enter hacia el grid
        Keysend.Sendkey("{ENTER}", CShort(False))
    End Sub
    ''' <summary>
    ''' One grid column per Campo1..Campo4 that is set, in that order, headed by its title. The
    ''' number of columns shown is kept in _IndiceNuevaColumna.
    ''' </summary>
    Private Sub ConfigurarGrilla()
        Dim Estilo As New DataGridTableStyle
        ' The style applies only when MappingName equals the bound table's name; Clone keeps the
        ' source TableName, so it matches once Load binds _DataSourceFiltrada.
        Estilo.MappingName = _DataSourceFiltrada.TableName
        Estilo.ReadOnly = True
        _IndiceNuevaColumna = 0
        ' Pairs are processed in order 1 to 4. A field that is empty or missing from the filtered
        ' table is skipped without leaving a gap, so Campo3 can become the second grid column.
        For Each Columna As String() In New String()() {New String() {_campo1, _titulo1}, New String() {_campo2, _titulo2}, New String() {_campo3, _titulo3}, New String() {_campo4, _titulo4}}
            If Columna(0) <> String.Empty AndAlso _DataSourceFiltrada.Columns.Contains(Columna(0)) Then
                Dim ColEstilo As New DataGridTextBoxColumn
                ColEstilo.MappingName = Columna(0)
                ColEstilo.HeaderText = Columna(1)
                Estilo.GridColumnStyles.Add(ColEstilo)
                _IndiceNuevaColumna += 1
            End If
        Next
        ' Clearing before adding leaves a single style, which every other method reads as
        ' TableStyles(0).
        Me.grdAyuda.TableStyles.Clear()
        Me.grdAyuda.TableStyles.Add(Estilo)
    End Sub
    Private Sub AjustarGrilla()

        Dim sumwidth, n, colcount, clientwidth As Integer
        Dim dt As DataTable = DirectCast(grdAyuda.DataSource, DataTable)
        colcount = dt.Columns.Count


        ' The count used is the number of styled columns, not the table's column count, because
        ' only that many GridColumnStyles entries exist; the value read from dt is overwritten.
        colcount = _IndiceNuevaColumna

        ' Usable width is the client width minus the vertical scrollbar when shown, minus 4; for
        ' example, 400 wide with a 16 pixel scrollbar gives 380.
        clientwidth = Me.grdAyuda.ClientSize.Width - CInt((IIf(Me.grdAyuda.VerticalScrollBarVisible, System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, 0))) - 4

        sumwidth = CInt((IIf(Me.grdAyuda.TableStyles(0).RowHeadersVisible, Me.grdAyuda.TableStyles(0).RowHeaderWidth, 0)))

        n = 0
        ' Sums the row header and every column except the last. Continuing the example, a row
        ' header of 35 and columns of 100 and 120 give 255, so the third column is set to 380 -
        ' 255 = 125 whatever its measured width was. When the sum already reaches the usable
        ' width, the last column keeps its measured width.
        While n < colcount - 1

            sumwidth += Me.grdAyuda.TableStyles(0).GridColumnStyles(n).Width
            n += 1

        End While

        If sumwidth < clientwidth Then

            Me.grdAyuda.TableStyles(0).GridColumnStyles(colcount - 1).Width = clientwidth - sumwidth

        End If

    End Sub
    Private Sub AjustarColumnas()
        Dim ColCount As Integer
        Dim TotalWidth As Double = 0
        Dim Index As Integer
        ColCount = grdAyuda.DataSource.Columns.Count
        ColCount = _IndiceNuevaColumna

        ' Each styled column is measured in display order.
        For Index = 0 To ColCount - 1
            TotalWidth += AjustarColumna(Index)
        Next
    End Sub
    ''' <summary>
    ''' Sets the style width of column Col to the widest measured text and returns that width plus
    ''' 10. Text is measured with the grid's own font and a generic typographic format, with a 500
    ''' pixel layout width.
    ''' </summary>
    Private Function AjustarColumna(ByVal Col As Integer) As Double
        Dim MaxWidth As Integer = 0
        Dim Index As Integer
        Dim Rows As Integer
        Dim SizeF As System.Drawing.SizeF
        Dim TableStyle As DataGridTableStyle
        Dim GridColEstilo As DataGridColumnStyle
        Dim ColumnName As String
        Dim MaxRealWidth As Double

        Rows = _DataSourceFiltrada.Rows.Count
        ColumnName = grdAyuda.TableStyles(0).GridColumnStyles(Col).MappingName
        'Get graphics from datagrid...
        Dim grfx As Drawing.Graphics = System.Drawing.Graphics.FromHwnd(grdAyuda.Handle)

        'Extra spacing--use generic typographic 
        'rather than specific printer 
        Dim fmt As New Drawing.StringFormat( _
           Drawing.StringFormat.GenericTypographic)

        '**** Self-Tune Column Header **** 
        SizeF = grfx.MeasureString(_DataSourceFiltrada.Columns(Col).ColumnName, _
           grdAyuda.Font, 500, fmt)
        ' The header width is the starting minimum for the column.
        MaxWidth = CInt(SizeF.Width)

        '**** Self-Tune Column Value **** 
        For Index = 0 To Rows - 1
            SizeF = grfx.MeasureString(_DataSourceFiltrada.Rows(Index).Item(ColumnName).ToString(), _
               grdAyuda.Font, 500, fmt)

            ' Only a value wider than the current maximum raises it, and then to its width plus
            ' 10. Example: header 40 and values 30, 55, 58: the 55 sets 65, and 58 is not above
            ' 65, so the column ends at 65.
            If SizeF.Width > MaxWidth Then
                MaxWidth = CInt(SizeF.Width + 10)
            End If

        Next

        '**** Release Graphics Stuff **** 
        grfx.Dispose()

        '*** Define New Width in Grid **** 
        TableStyle = Me.grdAyuda.TableStyles(0)
        GridColEstilo = TableStyle.GridColumnStyles(Col)
        GridColEstilo.Width = MaxWidth

        'set return value...
        MaxRealWidth = MaxWidth + 10
        ' The returned value adds a further 10 on top of the width set on the column.
        AjustarColumna = MaxRealWidth

    End Function
    Private Sub grdAyuda_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MessageBox.Show("Sus selecciones realizadas:" & vbCrLf & "1. columna: ")
    End Sub
    Private Sub grdAyuda_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Date.Now < _activationtime.AddMilliseconds(SystemInformation.DoubleClickTime) Then
            MessageBox.Show("Doble click..... se cerrara la ventana")
        End If
    End Sub
    ''' <summary>
    ''' Raised by the grid when Enter is pressed, either by the user or by the keystroke sent from
    ''' btnSeleccionar_Click; the grid's RowSelected becomes SelectedRow before the form is
    ''' disposed.
    ''' </summary>
    Private Sub grdAyuda_GridEnterPressed_(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdAyuda.GridEnterPressed_
        'Obtenemos la fila elegida.
        Dim ItemSelect As DataRow = Me.grdAyuda.RowSelected
        'Mandamos la fila elegida al Datarow de resultados.
        _SelectedRow = ItemSelect
        'Cerramos.
        MyBase.Dispose()
    End Sub
End Class
End Namespace
