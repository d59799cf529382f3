Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChPass
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents P_UserPass As System.Windows.Forms.Panel
    Friend WithEvents L_OriginalPass As System.Windows.Forms.Label
    Friend WithEvents L_NewerPass As System.Windows.Forms.Label
    Friend WithEvents lblpassword As System.Windows.Forms.Label
    Friend WithEvents p_bu As System.Windows.Forms.Panel
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtNewerPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents B_Cancel As System.Windows.Forms.Button
    Friend WithEvents B_Change As System.Windows.Forms.Button
    Friend WithEvents B_Logout As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.P_UserPass = New System.Windows.Forms.Panel()
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox()
        Me.txtpassword = New System.Windows.Forms.TextBox()
        Me.txtNewerPassword = New System.Windows.Forms.TextBox()
        Me.lblpassword = New System.Windows.Forms.Label()
        Me.L_NewerPass = New System.Windows.Forms.Label()
        Me.L_OriginalPass = New System.Windows.Forms.Label()
        Me.p_bu = New System.Windows.Forms.Panel()
        Me.B_Cancel = New System.Windows.Forms.Button()
        Me.B_Change = New System.Windows.Forms.Button()
        Me.B_Logout = New System.Windows.Forms.Button()
        Me.P_UserPass.SuspendLayout()
        Me.p_bu.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_UserPass
        '
        Me.P_UserPass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.P_UserPass.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P_UserPass.Controls.Add(Me.txtConfirmPassword)
        Me.P_UserPass.Controls.Add(Me.txtpassword)
        Me.P_UserPass.Controls.Add(Me.txtNewerPassword)
        Me.P_UserPass.Controls.Add(Me.lblpassword)
        Me.P_UserPass.Controls.Add(Me.L_NewerPass)
        Me.P_UserPass.Controls.Add(Me.L_OriginalPass)
        Me.P_UserPass.Location = New System.Drawing.Point(8, 8)
        Me.P_UserPass.Name = "P_UserPass"
        Me.P_UserPass.Size = New System.Drawing.Size(270, 112)
        Me.P_UserPass.TabIndex = 0
        '
        'txtConfirmPassword
        '
        Me.txtConfirmPassword.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtConfirmPassword.Location = New System.Drawing.Point(152, 78)
        Me.txtConfirmPassword.MaxLength = 10
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        Me.txtConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtConfirmPassword.Size = New System.Drawing.Size(109, 21)
        Me.txtConfirmPassword.TabIndex = 5
        '
        'txtpassword
        '
        Me.txtpassword.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtpassword.Location = New System.Drawing.Point(152, 46)
        Me.txtpassword.MaxLength = 10
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(109, 21)
        Me.txtpassword.TabIndex = 4
        '
        'txtNewerPassword
        '
        Me.txtNewerPassword.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNewerPassword.Location = New System.Drawing.Point(152, 14)
        Me.txtNewerPassword.MaxLength = 10
        Me.txtNewerPassword.Name = "txtNewerPassword"
        Me.txtNewerPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewerPassword.Size = New System.Drawing.Size(109, 21)
        Me.txtNewerPassword.TabIndex = 3
        '
        'lblpassword
        '
        Me.lblpassword.AutoSize = True
        Me.lblpassword.Location = New System.Drawing.Point(16, 80)
        Me.lblpassword.Name = "lblpassword"
        Me.lblpassword.Size = New System.Drawing.Size(124, 15)
        Me.lblpassword.TabIndex = 2
        Me.lblpassword.Text = "Confirmar Contraseña"
        '
        'L_NewerPass
        '
        Me.L_NewerPass.AutoSize = True
        Me.L_NewerPass.Location = New System.Drawing.Point(16, 48)
        Me.L_NewerPass.Name = "L_NewerPass"
        Me.L_NewerPass.Size = New System.Drawing.Size(116, 15)
        Me.L_NewerPass.TabIndex = 1
        Me.L_NewerPass.Text = "Nueva Contraseña"
        '
        'L_OriginalPass
        '
        Me.L_OriginalPass.AutoSize = True
        Me.L_OriginalPass.Location = New System.Drawing.Point(16, 16)
        Me.L_OriginalPass.Name = "L_OriginalPass"
        Me.L_OriginalPass.Size = New System.Drawing.Size(127, 15)
        Me.L_OriginalPass.TabIndex = 0
        Me.L_OriginalPass.Text = "Contraseña Actual"
        '
        'p_bu
        '
        Me.p_bu.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.p_bu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.p_bu.Controls.Add(Me.B_Logout)
        Me.p_bu.Controls.Add(Me.B_Cancel)
        Me.p_bu.Controls.Add(Me.B_Change)
        Me.p_bu.Location = New System.Drawing.Point(8, 128)
        Me.p_bu.Name = "p_bu"
        Me.p_bu.Size = New System.Drawing.Size(270, 37)
        Me.p_bu.TabIndex = 1
        '
        'B_Cancel
        '
        Me.B_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancel.Location = New System.Drawing.Point(181, 5)
        Me.B_Cancel.Name = "B_Cancel"
        Me.B_Cancel.Size = New System.Drawing.Size(80, 24)
        Me.B_Cancel.TabIndex = 1
        Me.B_Cancel.Text = "Cancelar"
        '
        'B_Change
        '
        Me.B_Change.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Change.Location = New System.Drawing.Point(95, 5)
        Me.B_Change.Name = "B_Change"
        Me.B_Change.Size = New System.Drawing.Size(80, 24)
        Me.B_Change.TabIndex = 0
        Me.B_Change.Text = "Cambiar"
        '
        'B_Logout
        '
        Me.B_Logout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Logout.Location = New System.Drawing.Point(9, 5)
        Me.B_Logout.Name = "B_Logout"
        Me.B_Logout.Size = New System.Drawing.Size(80, 24)
        Me.B_Logout.TabIndex = 2
        Me.B_Logout.Text = "Salir"
        '
        'ChPass
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.B_Cancel
        Me.ClientSize = New System.Drawing.Size(282, 173)
        Me.ControlBox = False
        Me.Controls.Add(Me.p_bu)
        Me.Controls.Add(Me.P_UserPass)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "ChPass"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cambiar Contraseña"
        Me.P_UserPass.ResumeLayout(False)
        Me.P_UserPass.PerformLayout()
        Me.p_bu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
