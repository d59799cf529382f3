Namespace eBook
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFiltros
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlInferior As System.Windows.Forms.Panel
    Friend WithEvents pnlContenedorPrincipal As System.Windows.Forms.Panel
    Friend WithEvents lblTituloTarea As System.Windows.Forms.Label
    Friend WithEvents pnlContenedorPanelSuperior As System.Windows.Forms.Panel
    Friend WithEvents gbBotonesPrincipales As System.Windows.Forms.GroupBox
    Friend WithEvents btnAceptar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents pnlNumFiltros As System.Windows.Forms.StatusBarPanel
    Friend WithEvents pnlMsgInferior As System.Windows.Forms.StatusBarPanel
    Public WithEvents pnlAreaTrabajo As System.Windows.Forms.Panel

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFiltros))
        Me.pnlInferior = New System.Windows.Forms.Panel()
        Me.pnlContenedorPanelSuperior = New System.Windows.Forms.Panel()
        Me.gbBotonesPrincipales = New System.Windows.Forms.GroupBox()
        Me.btnAceptar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pnlAreaTrabajo = New System.Windows.Forms.Panel()
        Me.pnlContenedorPrincipal = New System.Windows.Forms.Panel()
        Me.lblTituloTarea = New System.Windows.Forms.Label()
        Me.StatusBar1 = New System.Windows.Forms.StatusBar()
        Me.pnlNumFiltros = New System.Windows.Forms.StatusBarPanel()
        Me.pnlMsgInferior = New System.Windows.Forms.StatusBarPanel()
        Me.pnlInferior.SuspendLayout()
        Me.pnlContenedorPanelSuperior.SuspendLayout()
        Me.gbBotonesPrincipales.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlContenedorPrincipal.SuspendLayout()
        CType(Me.pnlNumFiltros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pnlMsgInferior, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlInferior
        '
        Me.pnlInferior.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlInferior.Controls.Add(Me.pnlContenedorPanelSuperior)
        Me.pnlInferior.Controls.Add(Me.pnlContenedorPrincipal)
        Me.pnlInferior.Location = New System.Drawing.Point(8, 8)
        Me.pnlInferior.Name = "pnlInferior"
        Me.pnlInferior.Size = New System.Drawing.Size(624, 320)
        Me.pnlInferior.TabIndex = 59
        '
        'pnlContenedorPanelSuperior
        '
        Me.pnlContenedorPanelSuperior.Controls.Add(Me.gbBotonesPrincipales)
        Me.pnlContenedorPanelSuperior.Controls.Add(Me.GroupBox1)
        Me.pnlContenedorPanelSuperior.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContenedorPanelSuperior.Location = New System.Drawing.Point(0, 32)
        Me.pnlContenedorPanelSuperior.Name = "pnlContenedorPanelSuperior"
        Me.pnlContenedorPanelSuperior.Size = New System.Drawing.Size(624, 288)
        Me.pnlContenedorPanelSuperior.TabIndex = 9
        '
        'gbBotonesPrincipales
        '
        Me.gbBotonesPrincipales.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbBotonesPrincipales.Controls.Add(Me.btnAceptar)
        Me.gbBotonesPrincipales.Controls.Add(Me.btnCancelar)
        Me.gbBotonesPrincipales.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbBotonesPrincipales.Location = New System.Drawing.Point(-136, 226)
        Me.gbBotonesPrincipales.Name = "gbBotonesPrincipales"
        Me.gbBotonesPrincipales.Size = New System.Drawing.Size(752, 56)
        Me.gbBotonesPrincipales.TabIndex = 7
        Me.gbBotonesPrincipales.TabStop = False
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAceptar.Image = CType(resources.GetObject("btnAceptar.Image"), System.Drawing.Image)
        Me.btnAceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAceptar.Location = New System.Drawing.Point(528, 16)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(104, 32)
        Me.btnAceptar.TabIndex = 2
        Me.btnAceptar.Text = "Aceptar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Image = CType(resources.GetObject("btnCancelar.Image"), System.Drawing.Image)
        Me.btnCancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancelar.Location = New System.Drawing.Point(640, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = "Cancelar"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.pnlAreaTrabajo)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(608, 224)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'pnlAreaTrabajo
        '
        Me.pnlAreaTrabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo.Location = New System.Drawing.Point(3, 16)
        Me.pnlAreaTrabajo.Name = "pnlAreaTrabajo"
        Me.pnlAreaTrabajo.Size = New System.Drawing.Size(602, 205)
        Me.pnlAreaTrabajo.TabIndex = 0
        '
        'pnlContenedorPrincipal
        '
        Me.pnlContenedorPrincipal.BackgroundImage = CType(resources.GetObject("pnlContenedorPrincipal.BackgroundImage"), System.Drawing.Image)
        Me.pnlContenedorPrincipal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlContenedorPrincipal.Controls.Add(Me.lblTituloTarea)
        Me.pnlContenedorPrincipal.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlContenedorPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlContenedorPrincipal.Name = "pnlContenedorPrincipal"
        Me.pnlContenedorPrincipal.Size = New System.Drawing.Size(624, 32)
        Me.pnlContenedorPrincipal.TabIndex = 0
        '
        'lblTituloTarea
        '
        Me.lblTituloTarea.BackColor = System.Drawing.Color.Transparent
        Me.lblTituloTarea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTituloTarea.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTituloTarea.ForeColor = System.Drawing.Color.White
        Me.lblTituloTarea.Location = New System.Drawing.Point(0, 0)
        Me.lblTituloTarea.Name = "lblTituloTarea"
        Me.lblTituloTarea.Size = New System.Drawing.Size(622, 30)
        Me.lblTituloTarea.TabIndex = 0
        Me.lblTituloTarea.Text = "Filtros"
        Me.lblTituloTarea.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StatusBar1
        '
        Me.StatusBar1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StatusBar1.Location = New System.Drawing.Point(0, 332)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.pnlNumFiltros, Me.pnlMsgInferior})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(640, 16)
        Me.StatusBar1.TabIndex = 60
        Me.StatusBar1.Text = "StatusBar1"
        '
        'pnlNumFiltros
        '
        Me.pnlNumFiltros.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.pnlNumFiltros.Text = "Filtros"
        Me.pnlNumFiltros.ToolTipText = "Número de filtros"
        Me.pnlNumFiltros.Width = 123
        '
        'pnlMsgInferior
        '
        Me.pnlMsgInferior.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.pnlMsgInferior.Width = 501
        '
        'frmFiltros
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(640, 348)
        Me.ControlBox = False
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.pnlInferior)
        Me.KeyPreview = True
        Me.Name = "frmFiltros"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filtros"
        Me.pnlInferior.ResumeLayout(False)
        Me.pnlContenedorPanelSuperior.ResumeLayout(False)
        Me.gbBotonesPrincipales.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.pnlContenedorPrincipal.ResumeLayout(False)
        CType(Me.pnlNumFiltros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pnlMsgInferior, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
