Namespace eBook
Partial Class CTRL_SELPROMPT
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents txtcontenido As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.txtcontenido = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblPrompt
        '
        Me.lblPrompt.Location = New System.Drawing.Point(8, 0)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(128, 24)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "Label1"
        Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtcontenido
        '
        Me.txtcontenido.Location = New System.Drawing.Point(0, 24)
        Me.txtcontenido.Name = "txtcontenido"
        Me.txtcontenido.Size = New System.Drawing.Size(136, 20)
        Me.txtcontenido.TabIndex = 1
        Me.txtcontenido.Text = ""
        '
        'CTRL_SELPROMPT
        '
        Me.Controls.Add(Me.txtcontenido)
        Me.Controls.Add(Me.lblPrompt)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CTRL_SELPROMPT"
        Me.Size = New System.Drawing.Size(138, 46)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
