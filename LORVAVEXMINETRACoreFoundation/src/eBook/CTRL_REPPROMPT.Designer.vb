Namespace eBook
Partial Class CTRL_REPPROMPT
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grp_prompt As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnl_area_prompt As System.Windows.Forms.Panel
    Friend WithEvents lbl_nombre As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grp_prompt = New System.Windows.Forms.GroupBox
        Me.pnl_area_prompt = New System.Windows.Forms.Panel
        Me.lbl_nombre = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.grp_prompt.SuspendLayout()
        Me.SuspendLayout()
        '
        'grp_prompt
        '
        Me.grp_prompt.Controls.Add(Me.pnl_area_prompt)
        Me.grp_prompt.Controls.Add(Me.lbl_nombre)
        Me.grp_prompt.Controls.Add(Me.Label1)
        Me.grp_prompt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grp_prompt.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grp_prompt.Location = New System.Drawing.Point(0, 0)
        Me.grp_prompt.Name = "grp_prompt"
        Me.grp_prompt.Size = New System.Drawing.Size(784, 72)
        Me.grp_prompt.TabIndex = 0
        Me.grp_prompt.TabStop = False
        '
        'pnl_area_prompt
        '
        Me.pnl_area_prompt.AutoScroll = True
        Me.pnl_area_prompt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_area_prompt.Location = New System.Drawing.Point(115, 16)
        Me.pnl_area_prompt.Name = "pnl_area_prompt"
        Me.pnl_area_prompt.Size = New System.Drawing.Size(666, 53)
        Me.pnl_area_prompt.TabIndex = 1
        '
        'lbl_nombre
        '
        Me.lbl_nombre.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbl_nombre.Location = New System.Drawing.Point(3, 16)
        Me.lbl_nombre.Name = "lbl_nombre"
        Me.lbl_nombre.Size = New System.Drawing.Size(112, 53)
        Me.lbl_nombre.TabIndex = 2
        Me.lbl_nombre.Text = "Etiqueta1"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Etiqueta1"
        '
        'CTRL_REPPROMPT
        '
        Me.Controls.Add(Me.grp_prompt)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CTRL_REPPROMPT"
        Me.Size = New System.Drawing.Size(784, 72)
        Me.grp_prompt.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
