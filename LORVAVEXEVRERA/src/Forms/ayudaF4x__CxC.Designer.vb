Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ayudaF4x__CxC
    Inherits System.Windows.Forms.Form

    'Descartar reemplazos de formulario para limpiar la lista de componentes.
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ayudaF4x__CxC))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn_aceptar = New System.Windows.Forms.Button()
        Me.btn_cancelar = New System.Windows.Forms.Button()
        Me.btn_ver_factura = New System.Windows.Forms.Button()
        Me.txt_campo = New System.Windows.Forms.TextBox()
        Me.lbl_Buscar = New System.Windows.Forms.Label()
        Me.sbr_altaSeg = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.Grid = New LORVAVEX.EVRERA.Components.customGrid_()
        Me.GroupBox1.SuspendLayout()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btn_aceptar)
        Me.GroupBox1.Controls.Add(Me.btn_cancelar)
        Me.GroupBox1.Controls.Add(Me.btn_ver_factura)
        Me.GroupBox1.Location = New System.Drawing.Point(261, 242)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(364, 56)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'btn_aceptar
        '
        Me.btn_aceptar.Image = Global.LORVAVEX.EVRERA.My.Resources.Resources.DevExpress_Images_16x16_Office2013_PowerPoint_accept_16x16
        Me.btn_aceptar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_aceptar.Location = New System.Drawing.Point(245, 16)
        Me.btn_aceptar.Name = "btn_aceptar"
        Me.btn_aceptar.Size = New System.Drawing.Size(112, 32)
        Me.btn_aceptar.TabIndex = 5
        Me.btn_aceptar.Text = "Ver Factura"
        Me.btn_aceptar.UseVisualStyleBackColor = True
        '
        'btn_cancelar
        '
        Me.btn_cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_cancelar.Image = CType(resources.GetObject("btn_cancelar.Image"), System.Drawing.Image)
        Me.btn_cancelar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_cancelar.Location = New System.Drawing.Point(128, 16)
        Me.btn_cancelar.Name = "btn_cancelar"
        Me.btn_cancelar.Size = New System.Drawing.Size(112, 32)
        Me.btn_cancelar.TabIndex = 4
        Me.btn_cancelar.Text = "&Cancelar"
        '
        'btn_ver_factura
        '
        Me.btn_ver_factura.Image = CType(resources.GetObject("btn_ver_factura.Image"), System.Drawing.Image)
        Me.btn_ver_factura.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_ver_factura.Location = New System.Drawing.Point(8, 16)
        Me.btn_ver_factura.Name = "btn_ver_factura"
        Me.btn_ver_factura.Size = New System.Drawing.Size(112, 32)
        Me.btn_ver_factura.TabIndex = 3
        Me.btn_ver_factura.Text = "&Aceptar"
        '
        'txt_campo
        '
        Me.txt_campo.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txt_campo.Location = New System.Drawing.Point(72, 13)
        Me.txt_campo.Name = "txt_campo"
        Me.txt_campo.Size = New System.Drawing.Size(304, 21)
        Me.txt_campo.TabIndex = 0
        '
        'lbl_Buscar
        '
        Me.lbl_Buscar.AutoSize = True
        Me.lbl_Buscar.Location = New System.Drawing.Point(16, 16)
        Me.lbl_Buscar.Name = "lbl_Buscar"
        Me.lbl_Buscar.Size = New System.Drawing.Size(44, 15)
        Me.lbl_Buscar.TabIndex = 3
        Me.lbl_Buscar.Text = "Buscar"
        '
        'sbr_altaSeg
        '
        Me.sbr_altaSeg.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sbr_altaSeg.Location = New System.Drawing.Point(0, 304)
        Me.sbr_altaSeg.Name = "sbr_altaSeg"
        Me.sbr_altaSeg.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.sbr_altaSeg.ShowPanels = True
        Me.sbr_altaSeg.Size = New System.Drawing.Size(637, 24)
        Me.sbr_altaSeg.SizingGrip = False
        Me.sbr_altaSeg.TabIndex = 4
        Me.sbr_altaSeg.Text = "DBLClick para más información"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "# de Filas"
        Me.StatusBarPanel1.Width = 99
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Text = "Listo.."
        Me.StatusBarPanel2.Width = 538
        '
        'Grid
        '
        Me.Grid.AllowNavigation = False
        Me.Grid.CaptionVisible = False
        Me.Grid.DataMember = ""
        Me.Grid.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Grid.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.Grid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.Grid.Location = New System.Drawing.Point(16, 40)
        Me.Grid.Name = "Grid"
        Me.Grid.ReadOnly = True
        Me.Grid.RowHeadersVisible = False
        Me.Grid.SelectionBackColor = System.Drawing.Color.IndianRed
        Me.Grid.Size = New System.Drawing.Size(609, 200)
        Me.Grid.TabIndex = 1
        '
        'ayudaF4x__CxC
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btn_cancelar
        Me.ClientSize = New System.Drawing.Size(637, 328)
        Me.Controls.Add(Me.sbr_altaSeg)
        Me.Controls.Add(Me.lbl_Buscar)
        Me.Controls.Add(Me.txt_campo)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ayudaF4x__CxC"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ayuda"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_ver_factura As System.Windows.Forms.Button
    Friend WithEvents btn_aceptar As System.Windows.Forms.Button
    Friend WithEvents btn_cancelar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Grid As LORVAVEX.EVRERA.Components.customGrid_
    Friend WithEvents lbl_Buscar As System.Windows.Forms.Label
    Friend WithEvents txt_campo As System.Windows.Forms.TextBox
    Friend WithEvents sbr_altaSeg As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
End Class

End Namespace
