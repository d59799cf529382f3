Namespace eBook
Partial Class CTRL_PNLBOOKPROMPTS
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PNLPROMPT As System.Windows.Forms.Panel
    Friend WithEvents PNLBOTTOM As System.Windows.Forms.Panel
    Friend WithEvents BTN_SELECT As System.Windows.Forms.Button
    Friend WithEvents BTN_NOSELECT As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PNLPROMPT = New System.Windows.Forms.Panel()
        Me.PNLBOTTOM = New System.Windows.Forms.Panel()
        Me.BTN_SELECT = New System.Windows.Forms.Button()
        Me.BTN_NOSELECT = New System.Windows.Forms.Button()
        Me.PNLPROMPT.SuspendLayout()
        Me.PNLBOTTOM.SuspendLayout()
        Me.SuspendLayout()
        '
        'PNLPROMPT
        '
        Me.PNLPROMPT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PNLPROMPT.Controls.Add(Me.PNLBOTTOM)
        Me.PNLPROMPT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PNLPROMPT.Location = New System.Drawing.Point(0, 0)
        Me.PNLPROMPT.Name = "PNLPROMPT"
        Me.PNLPROMPT.Size = New System.Drawing.Size(608, 96)
        Me.PNLPROMPT.TabIndex = 0
        '
        'PNLBOTTOM
        '
        Me.PNLBOTTOM.Controls.Add(Me.BTN_NOSELECT)
        Me.PNLBOTTOM.Controls.Add(Me.BTN_SELECT)
        Me.PNLBOTTOM.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PNLBOTTOM.Location = New System.Drawing.Point(0, 46)
        Me.PNLBOTTOM.Name = "PNLBOTTOM"
        Me.PNLBOTTOM.Size = New System.Drawing.Size(606, 48)
        Me.PNLBOTTOM.TabIndex = 0
        '
        'BTN_SELECT
        '
        Me.BTN_SELECT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_SELECT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BTN_SELECT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_SELECT.Location = New System.Drawing.Point(14, 8)
        Me.BTN_SELECT.Name = "BTN_SELECT"
        Me.BTN_SELECT.Size = New System.Drawing.Size(128, 24)
        Me.BTN_SELECT.TabIndex = 0
        Me.BTN_SELECT.Text = "SELECCIONAR"
        '
        'BTN_NOSELECT
        '
        Me.BTN_NOSELECT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTN_NOSELECT.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BTN_NOSELECT.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BTN_NOSELECT.Location = New System.Drawing.Point(152, 8)
        Me.BTN_NOSELECT.Name = "BTN_NOSELECT"
        Me.BTN_NOSELECT.Size = New System.Drawing.Size(128, 24)
        Me.BTN_NOSELECT.TabIndex = 1
        Me.BTN_NOSELECT.Text = "NO SELECCIONAR"
        '
        'CTRL_PNLBOOKPROMPTS
        '
        Me.Controls.Add(Me.PNLPROMPT)
        Me.Name = "CTRL_PNLBOOKPROMPTS"
        Me.Size = New System.Drawing.Size(608, 96)
        Me.PNLPROMPT.ResumeLayout(False)
        Me.PNLBOTTOM.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
