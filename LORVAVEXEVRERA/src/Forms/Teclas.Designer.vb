Namespace Forms
Partial Class Teclas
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

    Friend WithEvents LvTeclas As System.Windows.Forms.ListView
    Friend WithEvents ColTecla As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColDescripcion As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnCerrar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LvTeclas = New System.Windows.Forms.ListView
        Me.ColTecla = New System.Windows.Forms.ColumnHeader
        Me.ColDescripcion = New System.Windows.Forms.ColumnHeader
        Me.BtnCerrar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LvTeclas
        '
        Me.LvTeclas.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColTecla, Me.ColDescripcion})
        Me.LvTeclas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LvTeclas.FullRowSelect = True
        Me.LvTeclas.GridLines = True
        Me.LvTeclas.Location = New System.Drawing.Point(8, 8)
        Me.LvTeclas.MultiSelect = False
        Me.LvTeclas.Name = "LvTeclas"
        Me.LvTeclas.Size = New System.Drawing.Size(360, 200)
        Me.LvTeclas.TabIndex = 1
        Me.LvTeclas.View = System.Windows.Forms.View.Details
        '
        'ColTecla
        '
        Me.ColTecla.Text = "Tecla"
        Me.ColTecla.Width = 100
        '
        'ColDescripcion
        '
        Me.ColDescripcion.Text = "Descripción"
        Me.ColDescripcion.Width = 250
        '
        'BtnCerrar
        '
        Me.BtnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCerrar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCerrar.Location = New System.Drawing.Point(288, 216)
        Me.BtnCerrar.Name = "BtnCerrar"
        Me.BtnCerrar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCerrar.TabIndex = 0
        Me.BtnCerrar.Text = "&Cerrar"
        '
        'Teclas
        '
        Me.AcceptButton = Me.BtnCerrar
        Me.CancelButton = Me.BtnCerrar
        Me.ClientSize = New System.Drawing.Size(376, 248)
        Me.Controls.Add(Me.BtnCerrar)
        Me.Controls.Add(Me.LvTeclas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Teclas"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Teclas rápidas"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
