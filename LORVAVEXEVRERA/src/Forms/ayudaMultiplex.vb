Namespace Forms
    Public Class ayudaMultiplex
        Inherits System.Windows.Forms.Form
        Private mCaption As String = String.Empty
        Private mSelectedRow As DataRow
        Private mDataSource As DataTable
        Private mCampo1 As String = String.Empty, mCampo2 As String = String.Empty, mCampo3 As String = String.Empty, mCampo4 As String = String.Empty
        ''' <summary>
        ''' Holds the field names from the Campo1 to Campo4 setters in slots 0 to 3, so
        ''' CrearListViewColumnas can loop over them. New String(4) gives five slots, and the fifth
        ''' is not filled by any setter.
        ''' </summary>
        Private mCaptionCampo() As String = New String(4) {}
        ''' <summary>
        ''' Holds the column headers from the Titulo1 to Titulo4 setters in slots 0 to 3, in step
        ''' with mCaptionCampo by index.
        ''' </summary>
        Private mTituloCampo() As String = New String(4) {}
        Private indice As Integer = 0
        ''' <summary>
        ''' A comma-separated list of Campo1 values. It is read on load to pre-check rows and
        ''' rewritten by Button2 with the checked items.
        ''' </summary>
        Private mSeleccion As String = String.Empty
        Private mF As Integer
        Private mTitulo1 As String = String.Empty
        Private mTitulo2 As String = String.Empty
        Private mTitulo3 As String = String.Empty
        Private mTitulo4 As String = String.Empty

        Public Sub New()
            MyBase.New()

            'Llamada necesaria para el diseñador.
            InitializeComponent()

            'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        End Sub

        Public Property Caption() As String
            Get
                Return mCaption
            End Get
            Set(ByVal Value As String)
                mCaption = Value
                ' Mirrors the caption onto the form's title bar.
                Me.Text = mCaption
            End Set
        End Property

        Public ReadOnly Property SelectedRow() As System.Data.DataRow
            Get
                Return mSelectedRow
            End Get
        End Property

        Public Property DataSource() As System.Data.DataTable
            Get
                Return mDataSource
            End Get
            Set(ByVal Value As System.Data.DataTable)
                mDataSource = Value
            End Set
        End Property

        Public Property Campo1() As String
            Get
                Return mCampo1
            End Get
            Set(ByVal Value As String)
                mCampo1 = Value
                mCaptionCampo(0) = Value
            End Set
        End Property

        Public Property Titulo1() As String
            Get
                Return mTitulo1
            End Get
            Set(ByVal Value As String)
                mTitulo1 = Value
                mTituloCampo(0) = Value
            End Set
        End Property

        Public Property Campo2() As String
            Get
                Return mCampo2
            End Get
            Set(ByVal Value As String)
                mCampo2 = Value
                mCaptionCampo(1) = Value
            End Set
        End Property

        Public Property Titulo2() As String
            Get
                Return mTitulo2
            End Get
            Set(ByVal Value As String)
                mTitulo2 = Value
                mTituloCampo(1) = Value
            End Set
        End Property

        Public Property Campo3() As String
            Get
                Return mCampo3
            End Get
            Set(ByVal Value As String)
                mCampo3 = Value
                mCaptionCampo(2) = Value
            End Set
        End Property

        Public Property Titulo3() As String
            Get
                Return mTitulo3
            End Get
            Set(ByVal Value As String)
                mTitulo3 = Value
                mTituloCampo(2) = Value
            End Set
        End Property

        Public Property Campo4() As String
            Get
                Return mCampo4
            End Get
            Set(ByVal Value As String)
                mCampo4 = Value
                mCaptionCampo(3) = Value
            End Set
        End Property

        Public Property Titulo4() As String
            Get
                Return mTitulo4
            End Get
            Set(ByVal Value As String)
                mTitulo4 = Value
                mTituloCampo(3) = Value
            End Set
        End Property

        Public Property Seleccion() As String
            Get
                Return mSeleccion
            End Get
            Set(ByVal Value As String)
                mSeleccion = Value
            End Set
        End Property

        ''' <summary>
        ''' Columns are built before rows, and both read the properties only here. DataSource, the
        ''' Campo and Titulo properties and Seleccion must therefore be set before the form is
        ''' shown; changes made after loading have no effect on the list.
        ''' </summary>
        Private Sub ayudaMultiplex_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            CrearListViewColumnas()
            CrearListViewFilas()
        End Sub

        ''' <summary>
        ''' Checks every listed item; the form stays open.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            Try
                Dim lvItem As ListViewItem
                For Each lvItem In ListView1.Items
                    lvItem.Checked = True
                Next
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & " - " & ex.Message, "Error de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        ''' <summary>
        ''' Clears the check on every listed item; it neither records a selection nor closes the
        ''' form.
        ''' </summary>
        Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
            Try
                Dim lvItem As ListViewItem
                For Each lvItem In ListView1.Items
                    lvItem.Checked = False
                Next
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & " - " & ex.Message, "Error de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            Dim item As String = String.Empty
            Try
                ' Clearing first means a later reader sees an empty Seleccion when nothing
                ' non-blank was checked.
                Me.mSeleccion = String.Empty
                Dim items As ListView.CheckedListViewItemCollection = ListView1.CheckedItems
                Dim i As Integer
                For i = 0 To items.Count() - 1
                    If items.Item(i).Text.Trim <> String.Empty Then
                        ' The first text is added bare and each later one gets a leading comma.
                        ' For example, checked texts "A", "" and "B" give "A,B", because blank
                        ' texts are skipped by the test above.
                        item &= IIf(item.Trim = String.Empty, items.Item(i).Text.Trim, "," & items.Item(i).Text.Trim)
                    End If
                Next
                ' Because mSeleccion was just emptied, this stores item only when at least one
                ' non-blank item was checked; otherwise Seleccion stays empty.
                If item.Trim <> Me.mSeleccion.Trim Then Me.mSeleccion = item
                Me.Close()
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & " - " & ex.Message, "Error de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        Private Sub CrearListViewFilas()
            Try
                ' Splitting an empty Seleccion yields one empty token, which the blank test below
                ' ignores, so no row is pre-checked.
                Dim m() As String = Split(mSeleccion, ",")
                Dim rr As System.Data.DataRow
                ' The empty filter takes every current row, sorted by Campo1. A missing DataSource
                ' or an unknown Campo1 column throws, and the Catch shows it, leaving the list
                ' empty or partly filled.
                Dim r() As System.Data.DataRow = Me.mDataSource.Select(String.Empty, mCampo1, System.Data.DataViewRowState.CurrentRows)
                Dim i As Integer
                For Each rr In r
                    ' Each item's text is its Campo1 value. Sub-items are then added for Campo2,
                    ' Campo3 and Campo4 in that order, only when set, which matches the column
                    ' order built by CrearListViewColumnas.
                    Dim li As New ListViewItem(rr.Item(mCampo1).ToString.Trim)
                    If mCampo2 <> String.Empty Then
                        li.SubItems.Add(rr.Item(mCampo2).ToString.Trim)
                    End If
                    If mCampo3 <> String.Empty Then
                        li.SubItems.Add(rr.Item(mCampo3).ToString.Trim)
                    End If
                    If mCampo4 <> String.Empty Then
                        li.SubItems.Add(rr.Item(mCampo4).ToString.Trim)
                    End If
                    ' Every token is compared after trimming on both sides. For example, Seleccion
                    ' "A, B" checks the rows whose Campo1 is "A" or "B".
                    For i = 0 To m.Length - 1
                        If m(i) IsNot Nothing Then
                            If Not m(i).Trim = String.Empty AndAlso rr.Item(mCampo1).ToString.Trim = m(i).Trim Then
                                li.Checked = True
                            End If
                        End If
                    Next
                    Me.ListView1.Items.Add(li)
                Next
            Catch ex As Exception
                MessageBox.Show("Error en " & ex.TargetSite.Name & " - " & ex.Message, "Error de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Sub

        ''' <summary>
        ''' Returns a pixel width for one column. It is the header's measured width plus padding,
        ''' widened for any value that is wider, plus a final 20.
        ''' </summary>
        Private Function CheckWidth(ByVal Campo As String, ByVal DisplayName As String) As Double
            Dim i As Integer
            Dim columnWidth As Integer = 0
            Dim TotalItems As Integer = mDataSource.Rows.Count

            ' Getting the ListView's Handle creates the control's window if needed. The Graphics
            ' is released in the Finally.
            Dim ListViewItemGraphics As Graphics = Graphics.FromHwnd(Me.ListView1.Handle)
            Dim StrFormat As New System.Drawing.StringFormat(StringFormat.GenericTypographic)
            Try

                'First do Measure for the column width based on the DisplayName
                Dim ColSize As SizeF
                ' A layout width of 500 makes text longer than that wrap, so a measured width
                ' stays at or under 500.
                ColSize = ListViewItemGraphics.MeasureString(DisplayName, Me.ListView1.Font, 500, StrFormat)
                columnWidth = ColSize.Width + 20
                ' Scans every row of the table except deleted ones, not only the current rows that are listed.
                For i = 0 To TotalItems - 1
                    ' Reading a field of a deleted row throws, so deleted rows are passed over.
                    If mDataSource.Rows(i).RowState = System.Data.DataRowState.Deleted Then Continue For
                    ColSize = ListViewItemGraphics.MeasureString(mDataSource.Rows(i).Item(Campo).ToString, Me.ListView1.Font, 500, StrFormat)
                    ' The raw value width is compared against a width that already has 20 added.
                    ' For example, a header measuring 40 gives 60; a value of 50 leaves it at 60,
                    ' a value of 70 makes it 90, and the function returns 110.
                    If ColSize.Width > columnWidth Then
                        columnWidth = ColSize.Width + 20
                    End If
                Next i
            Finally
                ListViewItemGraphics.Dispose()
                StrFormat.Dispose()
            End Try
            ' Adds a second padding of 20 on top of the per-measurement 20.
            CheckWidth = columnWidth + 20
        End Function

        ''' <summary>
        ''' One column per field that is set (Campo1 to Campo4), titled from its Titulo and measured on
        ''' its values, as the rows carry one sub-item per such field. Errors jump to ErrSub and are only
        ''' shown.
        ''' </summary>
        Private Sub CrearListViewColumnas()
            On Error GoTo ErrSub
            Dim i As Integer

            'Agrega las columnas del DataTable al ListView
            For i = 0 To 3
                ' mCaptionCampo is filled by the same setters as mCampo1 to mCampo4. This skips
                ' exactly the fields that CrearListViewFilas leaves without a sub-item, keeping
                ' columns and sub-items aligned.
                If Not String.IsNullOrEmpty(mCaptionCampo(i)) Then
                    Me.ListView1.Columns.Add(mTituloCampo(i), CInt(CheckWidth(mCaptionCampo(i), mTituloCampo(i))), HorizontalAlignment.Left)
                End If
            Next
            Exit Sub
ErrSub:
            ' Shows the failing method's name and the error text; columns added before the error
            ' remain.
            MessageBox.Show("Error en " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " - " & Err.Description, "Error de Sistema", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Sub

    End Class
End Namespace
