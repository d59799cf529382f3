Namespace Forms
Partial Class ayuda
    Inherits System.Windows.Forms.Form

    'Form remplaza a Dispose para limpiar la lista de componentes.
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

    'Nota: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnSeleccionar = New System.Windows.Forms.Button()
        Me.grdAyuda = New Global.LORVAVEX.EVRERA.Components.customGrid_()
        Me.grpBotones.SuspendLayout()
        CType(Me.grdAyuda, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnCancelar)
        Me.grpBotones.Controls.Add(Me.btnSeleccionar)
        Me.grpBotones.Location = New System.Drawing.Point(168, 216)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(216, 48)
        Me.grpBotones.TabIndex = 1
        Me.grpBotones.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(112, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(96, 24)
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "CANCELAR"
        '
        'btnSeleccionar
        '
        Me.btnSeleccionar.Location = New System.Drawing.Point(8, 16)
        Me.btnSeleccionar.Name = "btnSeleccionar"
        Me.btnSeleccionar.Size = New System.Drawing.Size(96, 24)
        Me.btnSeleccionar.TabIndex = 0
        Me.btnSeleccionar.Text = "SELECCIONAR"
        '
        'grdAyuda
        '
        Me.grdAyuda.AllowNavigation = False
        Me.grdAyuda.CaptionVisible = False
        Me.grdAyuda.DataMember = ""
        Me.grdAyuda.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdAyuda.GridLineStyle = System.Windows.Forms.DataGridLineStyle.None
        Me.grdAyuda.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.grdAyuda.Location = New System.Drawing.Point(18, 16)
        Me.grdAyuda.Name = "grdAyuda"
        Me.grdAyuda.ReadOnly = True
        Me.grdAyuda.RowHeadersVisible = False
        Me.grdAyuda.SelectionBackColor = System.Drawing.Color.IndianRed
        Me.grdAyuda.Size = New System.Drawing.Size(366, 200)
        Me.grdAyuda.TabIndex = 0
        '
        'ayuda
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(394, 272)
        Me.Controls.Add(Me.grdAyuda)
        Me.Controls.Add(Me.grpBotones)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ayuda"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AYUDA"
        Me.grpBotones.ResumeLayout(False)
        CType(Me.grdAyuda, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpBotones As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents grdAyuda As Global.LORVAVEX.EVRERA.Components.customGrid_
    Friend WithEvents btnSeleccionar As System.Windows.Forms.Button
End Class
End Namespace
