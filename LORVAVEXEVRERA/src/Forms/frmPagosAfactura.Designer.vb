Namespace Forms
Partial Class frmPagosAfactura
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

    Friend WithEvents LblCuenta As System.Windows.Forms.Label
    Friend WithEvents LblReferencia As System.Windows.Forms.Label
    Friend WithEvents LblSaldo As System.Windows.Forms.Label
    Friend WithEvents LblCorte As System.Windows.Forms.Label
    Friend WithEvents BtnCerrar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblCuenta = New System.Windows.Forms.Label
        Me.LblReferencia = New System.Windows.Forms.Label
        Me.LblSaldo = New System.Windows.Forms.Label
        Me.LblCorte = New System.Windows.Forms.Label
        Me.BtnCerrar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblCuenta
        '
        Me.LblCuenta.Location = New System.Drawing.Point(8, 8)
        Me.LblCuenta.Name = "LblCuenta"
        Me.LblCuenta.Size = New System.Drawing.Size(360, 20)
        Me.LblCuenta.TabIndex = 0
        '
        'LblReferencia
        '
        Me.LblReferencia.Location = New System.Drawing.Point(8, 32)
        Me.LblReferencia.Name = "LblReferencia"
        Me.LblReferencia.Size = New System.Drawing.Size(360, 20)
        Me.LblReferencia.TabIndex = 1
        '
        'LblSaldo
        '
        Me.LblSaldo.Location = New System.Drawing.Point(8, 56)
        Me.LblSaldo.Name = "LblSaldo"
        Me.LblSaldo.Size = New System.Drawing.Size(360, 20)
        Me.LblSaldo.TabIndex = 2
        '
        'LblCorte
        '
        Me.LblCorte.Location = New System.Drawing.Point(8, 80)
        Me.LblCorte.Name = "LblCorte"
        Me.LblCorte.Size = New System.Drawing.Size(360, 20)
        Me.LblCorte.TabIndex = 3
        '
        'BtnCerrar
        '
        Me.BtnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCerrar.Location = New System.Drawing.Point(288, 112)
        Me.BtnCerrar.Name = "BtnCerrar"
        Me.BtnCerrar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCerrar.TabIndex = 4
        Me.BtnCerrar.Text = "&Cerrar"
        '
        'frmPagosAfactura
        '
        Me.AcceptButton = Me.BtnCerrar
        Me.CancelButton = Me.BtnCerrar
        Me.ClientSize = New System.Drawing.Size(376, 144)
        Me.Controls.Add(Me.LblCuenta)
        Me.Controls.Add(Me.LblReferencia)
        Me.Controls.Add(Me.LblSaldo)
        Me.Controls.Add(Me.LblCorte)
        Me.Controls.Add(Me.BtnCerrar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPagosAfactura"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pagos a facturas"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
