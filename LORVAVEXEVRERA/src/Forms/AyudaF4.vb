' A lookup dialog that lists the rows of a supplied DataTable in a DataGrid, filters them by the
' first named column as the user types, and exposes the chosen row through RowSelected. The
' constructor stores the table, the starting filter text and up to three column names with their
' headers. Load clones the schema into a working copy and builds one shared table style: sized,
' visible columns for the named columns first, then zero-width columns for the rest. It then fills
' the copy with the rows that match the filter. Each change of the filter box refills the copy,
' and every accept path finds the current grid row in the copy and disposes the form.
Namespace Forms
    Partial Public Class AyudaF4

        ''' <summary>
        ''' With this constructor AyudaTbl keeps the empty table from its field initializer, so Load
        ''' shows the no-data message and disposes the form.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Optional column names default to the empty string, which the rest of the class treats as
        ''' "no such column": AutoSize adds no style for it, and Load and btnAceptar_Click skip it.
        ''' </summary>
        Public Sub New(ByVal TablaAyuda As DataTable, ByVal PalabraFiltro As String, ByVal Columna1 As String, ByVal TituloColumna1 As String, Optional ByVal Columna2 As String = "", Optional ByVal TituloColumna2 As String = "", Optional ByVal Columna3 As String = "", Optional ByVal TituloColumna3 As String = "")
            MyBase.New()

            AyudaTbl = TablaAyuda
            TablaFiltro = PalabraFiltro
            NomColumna1 = Columna1
            NomColumna2 = Columna2
            NomColumna3 = Columna3
            TituColumna1 = TituloColumna1
            TituColumna2 = TituloColumna2
            TituColumna3 = TituloColumna3

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' AyudaTbl holds every source row; AyudaTblCopia has the same schema, is the grid's data
        ''' source and holds only the rows that pass the current filter.
        ''' </summary>
        Dim AyudaTbl As New DataTable
        Dim AyudaTblCopia As New DataTable
        Dim NomColumna1 As String
        Dim NomColumna2 As String
        Dim NomColumna3 As String
        Dim TituColumna1 As String
        Dim TituColumna2 As String
        Dim TituColumna3 As String
        Dim TablaFiltro As String
        ''' <summary>
        ''' This is a row of the working copy, not of the caller's table, and it stays Nothing
        ''' unless an accept finds a match.
        ''' </summary>
        Public RowSelected As DataRow
        ''' <summary>
        ''' A single style that AutoSize and Load fill in order: columns 1, 2 and 3, then the hidden
        ''' ones. Because of this, grid cells 0 and 1 are the first two named columns, which
        ''' btnAceptar_Click relies on.
        ''' </summary>
        Dim dgts As New DataGridTableStyle
        ''' <summary>
        ''' Sum of the widths AutoSize gives the sized columns, which Load uses to size the form.
        ''' </summary>
        Dim NewWidth As Double

        Private Sub AyudaF4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' An empty source table ends the dialog before any layout is built.
            If AyudaTbl.Rows.Count = 0 Then
                MessageBox.Show("No hay datos para mostrar", "Evrera", MessageBoxButtons.OK, MessageBoxIcon.Information)
                MyBase.Dispose()
            Else
                ' Clone copies only the schema; the rows are imported at the end of Load.
                AyudaTblCopia = AyudaTbl.Clone
                txtFiltro.Text = TablaFiltro

                ' The grid applies the style only when its MappingName equals the bound table's
                ' name.
                dgts.MappingName = AyudaTblCopia.TableName

                dgts.AlternatingBackColor = System.Drawing.Color.GhostWhite
                dgts.BackColor = System.Drawing.Color.GhostWhite
                dgts.ForeColor = System.Drawing.Color.MidnightBlue
                dgts.GridLineColor = System.Drawing.Color.RoyalBlue
                dgts.HeaderBackColor = System.Drawing.Color.MidnightBlue
                dgts.HeaderFont = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold)
                dgts.HeaderForeColor = System.Drawing.Color.Lavender
                dgts.LinkColor = System.Drawing.Color.Teal
                dgts.SelectionBackColor = System.Drawing.Color.MediumSlateBlue
                dgts.SelectionForeColor = System.Drawing.Color.White

                DataGrid1.DataSource = AyudaTblCopia
                ' The call order fixes the visible column order; an empty name adds nothing.
                Me.AutoSize(NomColumna1, TituColumna1)
                Me.AutoSize(NomColumna2, TituColumna2)
                Me.AutoSize(NomColumna3, TituColumna3)


                ' For example, sized columns totalling 150 give 235, which is below 320, so the
                ' form is 320 wide and the last named column grows by DataGrid1.Width - 150 - 57.
                ' A total of 400 gives a form width of 485.
                If NewWidth + 85 < 320 Then
                    Me.Width = 320

                    If NomColumna3 <> String.Empty Then
                        dgts.GridColumnStyles(NomColumna3).Width = DataGrid1.Width - NewWidth + dgts.GridColumnStyles(NomColumna3).Width - 57
                    ElseIf NomColumna2 <> String.Empty Then
                        dgts.GridColumnStyles(NomColumna2).Width = DataGrid1.Width - NewWidth + dgts.GridColumnStyles(NomColumna2).Width - 57
                    Else
                        dgts.GridColumnStyles(NomColumna1).Width = DataGrid1.Width - NewWidth + dgts.GridColumnStyles(NomColumna1).Width - 57
                    End If

                Else
                    Me.Width = NewWidth + 85
                End If

                ' Columns not named by the caller stay bound but get zero width and no header, so
                ' they are hidden and sit after the sized columns.
                For Each column As DataColumn In AyudaTblCopia.Columns
                    If column.ColumnName <> NomColumna1 And column.ColumnName <> NomColumna2 And column.ColumnName <> NomColumna3 Then
                        Dim column1 = New DataGridTextBoxColumn
                        column1.MappingName = column.ColumnName
                        column1.Width = 0
                        column1.NullText = String.Empty
                        column1.HeaderText = String.Empty
                        dgts.GridColumnStyles.Add(column1)
                    End If
                Next

                DataGrid1.TableStyles.Add(dgts)

                Dim rowselect As DataRow()
                ' The filter depends on the first column's type. A string column uses a prefix
                ' LIKE with escaping and doubled quotes. A date column uses quoted equality when
                ' the text parses. Other types use an unquoted ">=", for example "12" becomes "Col
                ' >= 12".
                If AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.String")) Then
                    rowselect = AyudaTbl.Select(NomColumna1 + " Like '" + Replace(Funciones.EscaparLike(TablaFiltro), "'", "''") + "%'")
                ElseIf AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.DateTime")) Then
                    Try
                        Dim fecha As Date = CDate(TablaFiltro)
                        rowselect = AyudaTbl.Select(NomColumna1 & " = '" & TablaFiltro & "'")

                    Catch
                        ' A filter that is not a date shows only rows whose column is null, and
                        ' the filter box and TablaFiltro are cleared.
                        rowselect = AyudaTbl.Select(NomColumna1 & " IS NULL")
                        txtFiltro.Text = String.Empty
                        TablaFiltro = String.Empty
                    End Try
                Else
                    If TablaFiltro <> String.Empty Then
                        Try
                            ' The text is inserted unquoted, so input that the expression parser
                            ' rejects throws and falls back to the null-only selection.
                            rowselect = AyudaTbl.Select(NomColumna1 + " >= " + TablaFiltro)
                        Catch
                            rowselect = AyudaTbl.Select(NomColumna1 & " IS NULL")
                        End Try
                    Else
                        'Select() sin filtro daba un error de que solo puede aceptar 32765 expresiones comparadas con "or"
                        rowselect = AyudaTbl.Select(NomColumna1 & " <> null")
                    End If
                End If
                ' ImportRow copies each matching row's values into the copy, so the grid never
                ' shows or returns the caller's own rows.
                AyudaTblCopia.Rows.Clear()
                For i As Integer = 0 To rowselect.Length - 1
                    AyudaTblCopia.ImportRow(rowselect(i))
                Next

            End If
        End Sub

        ''' <summary>
        ''' Measures the header and every value of the named column across the full table, not the
        ''' filtered copy, with the grid's font. It then adds a text-box style 7 units wider than
        ''' the widest text, capped at 500. For example, a widest measure of 120.4 gives a width of
        ''' 127, which is also added to NewWidth. The EnterDown event is wired to the accept path.
        ''' </summary>
        Public Sub AutoSize(ByVal Columna As String, ByVal Header As String)
            Dim g As Drawing.Graphics
            Dim strFormat As New Drawing.StringFormat(Drawing.StringFormat.GenericTypographic)
            g = Drawing.Graphics.FromHwnd(DataGrid1.Handle)
            Dim Fila As DataRow
            Dim MedidaMayor As Drawing.SizeF
            For Each column As DataColumn In AyudaTblCopia.Columns
                If column.ColumnName = Columna Then
                    MedidaMayor = g.MeasureString(Header, DataGrid1.Font, 500, strFormat)
                    For Each Fila In AyudaTbl.Rows
                        ' A null cell is measured as an empty string.
                        Dim texto As String = String.Empty
                        If Not Fila(Columna).Equals(DBNull.Value) Then
                            texto = CStr(Fila(Columna))
                        End If
                        ' The comparison measures the full text, but the size that is kept is that
                        ' of the text with trailing spaces trimmed.
                        If g.MeasureString(texto, DataGrid1.Font, 500, strFormat).Width > MedidaMayor.Width Then
                            MedidaMayor = g.MeasureString(texto.TrimEnd, DataGrid1.Font, 500, strFormat)
                        End If
                    Next
                    Dim column1 = New LORVAVEX.EVRERA.Components.txtEnterEvent
                    column1.MappingName = column.ColumnName
                    ' The cap matches the 500-unit layout width passed to MeasureString.
                    If MedidaMayor.Width >= 500 Then
                        column1.Width = 500
                    Else
                        column1.Width = MedidaMayor.Width + 7
                    End If
                    NewWidth += column1.Width
                    column1.NullText = String.Empty
                    column1.HeaderText = Header
                    AddHandler column1.EnterDown, AddressOf Columna_EnterDown
                    dgts.GridColumnStyles.Add(column1)
                    Exit For
                End If
            Next
            strFormat.Dispose()
            g.Dispose()
        End Sub

        ''' <summary>
        ''' Concatenating with the empty string turns Nothing into "", and doubling single quotes
        ''' lets the value sit inside a quoted expression literal, so a'b becomes a''b.
        ''' </summary>
        Private Function Comillas(ByVal valor As Object) As String
            Return Replace(String.Empty & valor, "'", "''")
        End Function

        ''' <summary>
        ''' Rebuilds the copy from the full table on every edit, using the same per-type rules as
        ''' Load.
        ''' </summary>
        Private Sub txtFiltro_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFiltro.TextChanged
            AyudaTblCopia.Rows.Clear()
            Dim rowselect As DataRow() = Nothing
            If AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.String")) Then
                rowselect = AyudaTbl.Select(NomColumna1 + " Like '" + Replace(Funciones.EscaparLike(txtFiltro.Text), "'", "''") + "%'")

            ElseIf AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.DateTime")) Then
                Try
                    Dim fecha As Date = CDate(txtFiltro.Text)
                    rowselect = AyudaTbl.Select(NomColumna1 & " = '" & txtFiltro.Text & "'")

                Catch
                    rowselect = AyudaTbl.Select(NomColumna1 & " IS NULL")
                    ' Text that does not parse yet stays in the box so a date can be typed in full.
                End Try
            Else
                If txtFiltro.Text <> String.Empty Then
                    Try
                        ' For example, "5" gives "Col >= 5", while text such as "abc" throws and
                        ' leaves only null rows.
                        rowselect = AyudaTbl.Select(NomColumna1 + " >= " + txtFiltro.Text)
                    Catch
                        rowselect = AyudaTbl.Select(NomColumna1 & " IS NULL")
                    End Try
                Else
                    'Select() sin filtro daba un error de que solo puede aceptar 32765 expresiones comparadas con "or"
                    rowselect = AyudaTbl.Select(NomColumna1 & " <> null")
                End If
            End If

            For i As Integer = 0 To rowselect.Length - 1
                AyudaTblCopia.ImportRow(rowselect(i))
            Next
        End Sub

        Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
            ' With nothing listed, the form closes and RowSelected is not set.
            If AyudaTblCopia.Rows.Count = 0 Then
                MyBase.Dispose()
            Else
                Dim Encontradas() As DataRow
                ' The current row is found again in the copy from its first one or two grid cells.
                ' Strings and dates compare with quoted equality, other types with unquoted
                ' equality. The first match is returned.
                If (AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.String")) Or AyudaTbl.Columns(NomColumna1).DataType.Equals(Type.GetType("System.DateTime"))) Then
                    If NomColumna2 <> String.Empty Then
                        If (AyudaTbl.Columns(NomColumna2).DataType.Equals(Type.GetType("System.String")) Or AyudaTbl.Columns(NomColumna2).DataType.Equals(Type.GetType("System.DateTime"))) Then
                            Encontradas = AyudaTblCopia.Select(NomColumna1 & " = '" & Comillas(DataGrid1(DataGrid1.CurrentRowIndex, 0)) & "' and " & NomColumna2 & " = '" & Comillas(DataGrid1(DataGrid1.CurrentRowIndex, 1)) & "'")
                        Else
                            ' A value from a second column that is not a string or date is
                            ' concatenated unquoted, as is the first column's value in the
                            ' branches below.
                            Encontradas = AyudaTblCopia.Select(NomColumna1 & " = '" & Comillas(DataGrid1(DataGrid1.CurrentRowIndex, 0)) & "' and " & NomColumna2 & " = " & DataGrid1(DataGrid1.CurrentRowIndex, 1))
                        End If
                    Else
                        Encontradas = AyudaTblCopia.Select(NomColumna1 & " = '" & Comillas(DataGrid1(DataGrid1.CurrentRowIndex, 0)) & "'")
                    End If
                Else
                    If NomColumna2 <> String.Empty Then
                        If (AyudaTbl.Columns(NomColumna2).DataType.Equals(Type.GetType("System.String")) Or AyudaTbl.Columns(NomColumna2).DataType.Equals(Type.GetType("System.DateTime"))) Then
                            Encontradas = AyudaTblCopia.Select(NomColumna1 & " = " & DataGrid1(DataGrid1.CurrentRowIndex, 0) & " and " & NomColumna2 & " = '" & Comillas(DataGrid1(DataGrid1.CurrentRowIndex, 1)) & "'")
                        Else
                            Encontradas = AyudaTblCopia.Select(NomColumna1 & " = " & DataGrid1(DataGrid1.CurrentRowIndex, 0) & " and " & NomColumna2 & " = " & DataGrid1(DataGrid1.CurrentRowIndex, 1))
                        End If
                    Else
                        Encontradas = AyudaTblCopia.Select(NomColumna1 & " = " & DataGrid1(DataGrid1.CurrentRowIndex, 0))
                    End If
                End If
                ' A nonzero Length converts to True; with no match RowSelected keeps its previous
                ' value, yet the form still closes.
                If Encontradas.Length Then
                    RowSelected = Encontradas(0)
                End If
                MyBase.Dispose()
            End If


        End Sub

        Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
            ' Closing through cancel leaves RowSelected untouched.
            MyBase.Dispose()
        End Sub

        ''' <summary>
        ''' Enter in the grid, a double-click, Enter in the filter box and EnterDown from a sized
        ''' column all run the accept handler. It ignores the sender and arguments it is passed.
        ''' </summary>
        Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
            If e.KeyCode = Keys.Enter Then
                btnAceptar_Click(MouseButtons, EventArgs.Empty)
            End If
        End Sub

        Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
            btnAceptar_Click(MouseButtons, EventArgs.Empty)
        End Sub

        Private Sub txtFiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
            If e.KeyCode = Keys.Enter Then
                btnAceptar_Click(MouseButtons, EventArgs.Empty)
            End If
        End Sub

        ''' <summary>
        ''' Raised by the txtEnterEvent column styles that AutoSize creates.
        ''' </summary>
        Private Sub Columna_EnterDown()
            btnAceptar_Click(MouseButtons, EventArgs.Empty)
        End Sub
    End Class
End Namespace
