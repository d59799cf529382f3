' On its first activation, the form counts the rows the query will return and, above 2000 rows,
' asks the user to confirm. It then reads the query row by row into a DataTable built from the
' reader's schema, stepping a progress bar once per row, and closes itself. The caller creates the
' form with a query and a connection string, shows it, and reads Tabla afterwards. Tabla stays
' Nothing if no rows come back, the user answers No, or an error occurs.
Imports System.Data.SqlClient

Namespace Forms
''' <summary>
''' Clase para rellenar la tabla que se le indique rodeando la ventana con una barra de estado que no deja usar el usuario.
''' </summary>
Public Class frmLlenaTabla
    ''' <summary>
    ''' Activated fires again each time the window regains focus, so this flag makes the load run
    ''' only once.
    ''' </summary>
    Private mPrimeraVez As Boolean
    Private mQuery As String
    Private mConnString As String
    Private mTabla As DataTable

    Public Sub New(Query As String, ConnString As String)
        MyBase.New()

        'Llamada requerida por el Diseñador.
        InitializeComponent()

        'Agregue cualquier inicialización después de la llamada a InitializeComponent()
        Me.mPrimeraVez = True
        Me.mQuery = Query
        Me.mConnString = ConnString
    End Sub

    ''' <summary>
    ''' Tabla que se ha rellenado.
    ''' </summary>
    Public ReadOnly Property Tabla() As DataTable
        Get
            Return Me.mTabla
        End Get
    End Property

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If mPrimeraVez Then
                ' The flag is cleared before loading, so a reactivation caused by DoEvents or a
                ' message box during the load does not start it again.
                Me.mPrimeraVez = False
                Me.Actualizar()
                Me.Close()
            Else
                Me.Show()
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el método: " & ex.TargetSite.Name & " de la clase: " & ex.Message, Mensajes.MensajeInformativo, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Actualizar()
        Dim cmd As SqlCommand
        Dim cn As SqlConnection = Nothing

        Try
            Cursor = Cursors.WaitCursor

            Try
                'Dar el foco a la aplicación
                AppActivate(Process.GetCurrentProcess.Id)
            Catch em As Exception
            End Try

            cn = New SqlConnection(Me.mConnString)
            ' The count query keeps the text from the first "FROM" of the trimmed, upper-cased
            ' query onward, so "select a from t where x=1" becomes "SELECT COUNT(*) FROM T WHERE
            ' X=1".
            cmd = New SqlCommand("SELECT COUNT(*) " & Mid(Me.mQuery.Trim.ToUpper, InStr(Me.mQuery.Trim.ToUpper, "FROM")) & "", cn)

            cn.Open()
            progressbar.Visible = True
            ' With the maximum set to the row count, one PerformStep per row fills the bar
            ' exactly.
            progressbar.Maximum = DirectCast(cmd.ExecuteScalar, Integer)

            Dim rst As DialogResult
            rst = DialogResult.Yes
            If progressbar.Maximum > 2000 Then
                rst = MessageBox.Show("Hay " & progressbar.Maximum & " insertos. ¿Contienen todas las filas datos nuevos?", Mensajes.MensajeInformativo, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            End If

            ' Answering No skips reading entirely, and the Finally block still hides the bar and
            ' restores the cursor.
            If rst = DialogResult.Yes Then
                Dim dr As SqlDataReader

                progressbar.Step = 1
                progressbar.Minimum = 0

                System.Windows.Forms.Application.DoEvents()

                ' The same command and open connection are reused to run the full query.
                cmd.CommandText = Me.mQuery
                cmd.CommandTimeout = 99

                dr = cmd.ExecuteReader

                While dr.Read
                    ' The table is created on the first row, with each column typed from the
                    ' schema's DataType name, such as System.Int32.
                    If Me.mTabla Is Nothing Then
                        'Añadir las columnas a la tabla
                        Me.mTabla = New DataTable("Tabla General")
                        Dim st As DataTable = dr.GetSchemaTable

                        For Each row As DataRow In st.Rows
                            Me.mTabla.Columns.Add(row("ColumnName").ToString, Type.GetType(row("DataType").ToString))
                        Next
                    End If

                    'avanzar paso.
                    progressbar.PerformStep()
                    System.Windows.Forms.Application.DoEvents()

                    Dim drNuevoIns As DataRow = Me.mTabla.NewRow
                    Dim ia() As Object
                    ' The array is sized to the column count so that GetValues fills one value per
                    ' column.
                    ReDim ia(Me.mTabla.Columns.Count - 1)

                    'Rellenar los valores de la fila.
                    dr.GetValues(ia)

                    ' Asignar el Object array al Row.
                    drNuevoIns.ItemArray = ia

                    ' Añadir el Row al DataTable.
                    Me.mTabla.Rows.Add(drNuevoIns)
                End While

                dr.Close()
                cn.Dispose()

                ' Exit Sub still runs the Finally block, which disposes the connection and resets
                ' the bar and cursor.
                Exit Sub

            End If
        Catch ex As Exception
            MessageBox.Show(Mensajes.MensajeTitulo & ex.TargetSite.Name.Trim & Mensajes.MensajeSeparador & ex.Message, Mensajes.MensajeInformativo, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cn IsNot Nothing Then cn.Dispose()
            progressbar.Visible = False
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
