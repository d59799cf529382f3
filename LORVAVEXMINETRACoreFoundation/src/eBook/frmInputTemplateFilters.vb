Namespace eBook
    ''' <summary>
    ''' Captura de los valores de los filtros de plantilla que se preguntan al usuario
    ''' (CLS_TEMPLATEFILTERS agrega un CTRL_SELFILTRO por filtro en pnlFiltros).
    ''' </summary>
    Public Class frmInputTemplateFilters
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Public so that code outside the form, such as CLS_TEMPLATEFILTERS, can add a
        ''' CTRL_SELFILTRO per filter to pnlFiltros and reach StaBar.
        ''' </summary>
        Public WithEvents pnlFiltros As System.Windows.Forms.Panel
        Public WithEvents StaBar As System.Windows.Forms.StatusBar
        Friend WithEvents pnlComandos As System.Windows.Forms.Panel
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancelar As System.Windows.Forms.Button

        ''' <summary>
        ''' Unlike the other dialogs here, both buttons set DialogResult, so the caller reads the
        ''' choice from ShowDialog's return value. No check runs before OK closes the form.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.pnlFiltros = New System.Windows.Forms.Panel()
            Me.StaBar = New System.Windows.Forms.StatusBar()
            Me.pnlComandos = New System.Windows.Forms.Panel()
            Me.btnOK = New System.Windows.Forms.Button()
            Me.btnCancelar = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            Me.pnlFiltros.Dock = System.Windows.Forms.DockStyle.Fill
            Me.pnlFiltros.AutoScroll = True
            Me.StaBar.ShowPanels = True
            Me.StaBar.Panels.Add(New System.Windows.Forms.StatusBarPanel() With {.Width = 120})
            Me.StaBar.Panels.Add(New System.Windows.Forms.StatusBarPanel() With {.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring})
            Me.pnlComandos.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlComandos.Height = 36
            Me.btnOK.Text = "Aceptar"
            Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.btnOK.Location = New System.Drawing.Point(8, 6)
            Me.btnCancelar.Text = "Cancelar"
            Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancelar.Location = New System.Drawing.Point(90, 6)
            Me.pnlComandos.Controls.Add(Me.btnOK)
            Me.pnlComandos.Controls.Add(Me.btnCancelar)
            Me.Controls.Add(Me.pnlFiltros)
            Me.Controls.Add(Me.pnlComandos)
            Me.Controls.Add(Me.StaBar)
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancelar
            Me.ClientSize = New System.Drawing.Size(520, 200)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Filtros"
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
