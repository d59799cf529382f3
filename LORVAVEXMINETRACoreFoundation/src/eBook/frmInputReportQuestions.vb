Namespace eBook
    ''' <summary>
    ''' Preguntas de un reporte antes de generar su área de trabajo (CLS_WORKSPACE.ModifyTables):
    ''' en PNL_SUPERIOR los libros de las preguntas (CTRL_PNLBOOKPROMPTS) y abajo los filtros
    ''' (CTRL_PNLFILTROS, uno por variable del reporte).
    ''' </summary>
    Public Class frmInputReportQuestions
        Inherits System.Windows.Forms.Form

        Public WithEvents PNL_SUPERIOR As System.Windows.Forms.Panel
        Public WithEvents pnlFiltros As System.Windows.Forms.Panel
        Public WithEvents StaBar As System.Windows.Forms.StatusBar
        Friend WithEvents pnlComandos As System.Windows.Forms.Panel
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancelar As System.Windows.Forms.Button

        ''' <summary>
        ''' Both panel controls are built in the constructor, so they exist before Load calls their
        ''' addControl.
        ''' </summary>
        Public CTRL_PNLBOOKPROMPTS As CTRL_PNLBOOKPROMPTS
        Public CTRL_FILTERS As CTRL_PNLFILTROS
        Public CTRL_PNLBOOKINFO As CTRL_REPORTBOOKSINFO

        Public Property SessionId As String = String.Empty
        Public Property arg1 As String = String.Empty
        Public Property arg2 As String = String.Empty
        ''' <summary>
        ''' Consulta del reporte; al aceptar, con los libros que el usuario reemplazó.
        ''' </summary>
        Public Property REPORTQUERY As String = String.Empty

        Private m_SeleccionOk As Boolean
        ''' <summary>
        ''' Kept only so the Load handler can decide whether the filter panel gets its controls.
        ''' </summary>
        Private m_Variables As DataTable

        Public ReadOnly Property SELECCIONOK As Boolean
            Get
                Return m_SeleccionOk
            End Get
        End Property

        ''' <summary>
        ''' Barra de estado que CTRL_PNLFILTROS toma de la forma que lo contiene.
        ''' </summary>
        Public ReadOnly Property StatusBar As System.Windows.Forms.StatusBar
            Get
                ' Exposes StaBar under the name StatusBar for CTRL_PNLFILTROS.
                Return Me.StaBar
            End Get
        End Property

        ''' <summary>
        ''' InitializeComponent must run first, because PNL_SUPERIOR and pnlFiltros are passed to
        ''' the panel controls and are Nothing before it.
        ''' </summary>
        Public Sub New(ByVal Reporte As CLS_Reportes, ByVal Variables As DataTable)
            InitializeComponent()
            m_Variables = Variables
            ' REPORTQUERY starts as the report's SQL and is handed to CTRL_PNLBOOKPROMPTS. It is
            ' replaced only when the user accepts.
            REPORTQUERY = Reporte.SentenciaSql
            ' Empty books table with columns MIIID (Integer), MIIDESCR (String) and DTBBLOQ
            ' (Object). No rows are added here before it goes to CTRL_PNLBOOKPROMPTS.
            Dim dtBooks As New DataTable("Books")
            dtBooks.Columns.Add("MIIID", GetType(Integer))
            dtBooks.Columns.Add("MIIDESCR", GetType(String))
            dtBooks.Columns.Add("DTBBLOQ", GetType(Object))
            CTRL_PNLBOOKPROMPTS = New CTRL_PNLBOOKPROMPTS(dtBooks, Me.PNL_SUPERIOR, Reporte.Id, REPORTQUERY)
            ' The filter control receives Variables even when it is Nothing or has no rows. Only
            ' the Load handler guards that case.
            CTRL_FILTERS = New CTRL_PNLFILTROS(Variables, Me.pnlFiltros)
        End Sub

        Private Sub InitializeComponent()
            Me.PNL_SUPERIOR = New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Top, .Height = 150, .AutoScroll = True}
            Me.pnlFiltros = New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Fill, .AutoScroll = True}
            Me.StaBar = New System.Windows.Forms.StatusBar() With {.ShowPanels = True}
            Me.StaBar.Panels.Add(New System.Windows.Forms.StatusBarPanel() With {.Width = 120})
            Me.StaBar.Panels.Add(New System.Windows.Forms.StatusBarPanel() With {.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring})
            Me.pnlComandos = New System.Windows.Forms.Panel() With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 36}
            Me.btnOK = New System.Windows.Forms.Button() With {.Text = "Aceptar", .Location = New System.Drawing.Point(8, 6)}
            Me.btnCancelar = New System.Windows.Forms.Button() With {.Text = "Cancelar", .Location = New System.Drawing.Point(90, 6), .DialogResult = System.Windows.Forms.DialogResult.Cancel, .CausesValidation = False}
            Me.SuspendLayout()
            Me.pnlComandos.Controls.Add(Me.btnOK)
            Me.pnlComandos.Controls.Add(Me.btnCancelar)
            Me.Controls.Add(Me.pnlFiltros)
            Me.Controls.Add(Me.PNL_SUPERIOR)
            Me.Controls.Add(Me.pnlComandos)
            Me.Controls.Add(Me.StaBar)
            Me.CancelButton = Me.btnCancelar
            Me.ClientSize = New System.Drawing.Size(640, 480)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Preguntas del reporte"
            Me.ResumeLayout(False)
        End Sub

        Private Sub frmInputReportQuestions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            CTRL_PNLBOOKPROMPTS.addControl()
            ' With Variables Nothing or at zero rows, the filter panel stays empty, yet
            ' btnOK_Click still calls ValidaFiltros.
            If m_Variables IsNot Nothing AndAlso m_Variables.Rows.Count > 0 Then CTRL_FILTERS.addControl()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            ' Validation comes first: while any filter lacks a value, the form stays open and
            ' REPORTQUERY keeps its old text.
            If Not CTRL_FILTERS.ValidaFiltros() Then
                MessageBox.Show("Capture el valor de todos los filtros.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Only on accept does REPORTQUERY take MODIFYQUERY, the query with the books the user
            ' replaced. Cancelling leaves the report's original SQL.
            REPORTQUERY = CTRL_PNLBOOKPROMPTS.MODIFYQUERY
            m_SeleccionOk = True
            ' btnOK has no DialogResult, so this Close returns Cancel from ShowDialog. Acceptance
            ' is reported only through SELECCIONOK.
            Me.Close()
        End Sub
    End Class
End Namespace
