Namespace Forms
Partial Class AyudaF1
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

    Friend WithEvents Txt_Ayuda As System.Windows.Forms.TextBox
    Friend WithEvents BtnCerrar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Txt_Ayuda = New System.Windows.Forms.TextBox
        Me.BtnCerrar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Txt_Ayuda
        '
        Me.Txt_Ayuda.BackColor = System.Drawing.Color.LightYellow
        Me.Txt_Ayuda.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_Ayuda.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Ayuda.Location = New System.Drawing.Point(0, 0)
        Me.Txt_Ayuda.Multiline = True
        Me.Txt_Ayuda.Name = "Txt_Ayuda"
        Me.Txt_Ayuda.ReadOnly = True
        Me.Txt_Ayuda.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Txt_Ayuda.Size = New System.Drawing.Size(320, 136)
        Me.Txt_Ayuda.TabIndex = 1
        '
        'BtnCerrar
        '
        Me.BtnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCerrar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCerrar.Location = New System.Drawing.Point(232, 144)
        Me.BtnCerrar.Name = "BtnCerrar"
        Me.BtnCerrar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCerrar.TabIndex = 0
        Me.BtnCerrar.Text = "&Cerrar"
        '
        'AyudaF1
        '
        Me.AcceptButton = Me.BtnCerrar
        Me.CancelButton = Me.BtnCerrar
        Me.ClientSize = New System.Drawing.Size(320, 176)
        Me.Controls.Add(Me.BtnCerrar)
        Me.Controls.Add(Me.Txt_Ayuda)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "AyudaF1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Ayuda"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
