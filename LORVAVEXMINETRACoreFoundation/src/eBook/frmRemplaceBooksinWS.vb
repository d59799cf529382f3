Namespace eBook
    ''' <summary>
    ''' Muestra la consulta de un reporte de área de trabajo para reemplazar en ella los libros
    ''' (tablas) antes de reconstruir la tabla (ModFunciones.ModifyQuery).
    ''' </summary>
    Public Class frmRemplaceBooksinWS
        Inherits System.Windows.Forms.Form

        Friend WithEvents lblCadena As System.Windows.Forms.Label
        Friend WithEvents txtQuery As System.Windows.Forms.TextBox
        Friend WithEvents pnlComandos As System.Windows.Forms.Panel
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancelar As System.Windows.Forms.Button

        ''' <summary>
        ''' False until Aceptar is clicked; Cancelar or closing the window leaves it False, so
        ''' callers check it before reading QueryResult.
        ''' </summary>
        Private m_SeleccionOk As Boolean
        ''' <summary>
        ''' Stays empty unless Aceptar is clicked; then it holds the edited text trimmed at both
        ''' ends, so "  SELECT 1 " becomes "SELECT 1".
        ''' </summary>
        Private m_QueryResult As String = String.Empty

        Public ReadOnly Property SeleccionOk As Boolean
            Get
                Return m_SeleccionOk
            End Get
        End Property

        ''' <summary>
        ''' Consulta con los libros reemplazados.
        ''' </summary>
        Public ReadOnly Property QueryResult As String
            Get
                Return m_QueryResult
            End Get
        End Property

        Public Sub New(ByVal ReportQuery As String, ByVal ReportChain As String, ByVal dtReport As DataTable)
            InitializeComponent()
            Me.txtQuery.Text = ReportQuery
            ' The label above the query shows the report chain exactly as given.
            Me.lblCadena.Text = ReportChain
        End Sub

        Private Sub InitializeComponent()
            Me.lblCadena = New System.Windows.Forms.Label() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 24}
            Me.txtQuery = New System.Windows.Forms.TextBox() With {.Dock = System.Windows.Forms.DockStyle.Fill, .Multiline = True, .ScrollBars = System.Windows.Forms.ScrollBars.Both}
            Me.pnlComandos = New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 36}
            Me.btnOK = New System.Windows.Forms.Button() With {.Text = "Aceptar", .Location = New System.Drawing.Point(8, 6)}
            Me.btnCancelar = New System.Windows.Forms.Button() With {.Text = "Cancelar", .Location = New System.Drawing.Point(90, 6), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
            Me.SuspendLayout()
            Me.pnlComandos.Controls.Add(Me.btnOK)
            Me.pnlComandos.Controls.Add(Me.btnCancelar)
            Me.Controls.Add(Me.txtQuery)
            Me.Controls.Add(Me.lblCadena)
            Me.Controls.Add(Me.pnlComandos)
            Me.CancelButton = Me.btnCancelar
            Me.ClientSize = New System.Drawing.Size(640, 400)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Reemplazar libros"
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' btnOK has no DialogResult, so a modal ShowDialog returns Cancel after this Close; the
        ''' caller must rely on SeleccionOk instead.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            ' Result and flag are set before Close so both can be read once the dialog returns.
            m_QueryResult = Me.txtQuery.Text.Trim
            m_SeleccionOk = True
            Me.Close()
        End Sub
    End Class
End Namespace
