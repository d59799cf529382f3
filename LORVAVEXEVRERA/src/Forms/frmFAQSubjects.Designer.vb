Namespace Forms
Partial Class frmFAQSubjects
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

    Friend WithEvents dgTemas As System.Windows.Forms.DataGrid
    Friend WithEvents BtnCerrar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgTemas = New System.Windows.Forms.DataGrid
        Me.BtnCerrar = New System.Windows.Forms.Button
        CType(Me.dgTemas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgTemas
        '
        Me.dgTemas.CaptionVisible = False
        Me.dgTemas.DataMember = ""
        Me.dgTemas.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgTemas.Location = New System.Drawing.Point(8, 8)
        Me.dgTemas.Name = "dgTemas"
        Me.dgTemas.ReadOnly = True
        Me.dgTemas.Size = New System.Drawing.Size(400, 240)
        Me.dgTemas.TabIndex = 0
        '
        'BtnCerrar
        '
        Me.BtnCerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCerrar.Location = New System.Drawing.Point(328, 256)
        Me.BtnCerrar.Name = "BtnCerrar"
        Me.BtnCerrar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCerrar.TabIndex = 1
        Me.BtnCerrar.Text = "&Cerrar"
        '
        'frmFAQSubjects
        '
        Me.AcceptButton = Me.BtnCerrar
        Me.CancelButton = Me.BtnCerrar
        Me.ClientSize = New System.Drawing.Size(416, 288)
        Me.Controls.Add(Me.dgTemas)
        Me.Controls.Add(Me.BtnCerrar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFAQSubjects"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Temas de las preguntas"
        CType(Me.dgTemas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
