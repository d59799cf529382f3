Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xLogin
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xLogin))
        Me.bpgLogin = New DevExpress.XtraEditors.PanelControl()
        Me.mlbTitulo = New DevExpress.XtraEditors.LabelControl()
        Me.txtLogin = New DevExpress.XtraEditors.TextEdit()
        Me.lblLogin = New DevExpress.XtraEditors.LabelControl()
        Me.lblPasswd = New DevExpress.XtraEditors.LabelControl()
        Me.txtPasswd = New DevExpress.XtraEditors.TextEdit()
        Me.bbtnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.bbtnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        CType(Me.bpgLogin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.bpgLogin.SuspendLayout()
        CType(Me.txtLogin.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtPasswd.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'bpgLogin
        '
        Me.bpgLogin.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bpgLogin.Appearance.Options.UseBackColor = True
        Me.bpgLogin.Controls.Add(Me.mlbTitulo)
        Me.bpgLogin.Dock = System.Windows.Forms.DockStyle.Top
        Me.bpgLogin.Location = New System.Drawing.Point(0, 0)
        Me.bpgLogin.Name = "bpgLogin"
        Me.bpgLogin.Size = New System.Drawing.Size(336, 34)
        Me.bpgLogin.TabIndex = 0
        '
        'mlbTitulo
        '
        Me.mlbTitulo.Appearance.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mlbTitulo.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.mlbTitulo.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.mlbTitulo.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.mlbTitulo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.mlbTitulo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mlbTitulo.Location = New System.Drawing.Point(2, 2)
        Me.mlbTitulo.Name = "mlbTitulo"
        Me.mlbTitulo.Size = New System.Drawing.Size(332, 30)
        Me.mlbTitulo.TabIndex = 0
        Me.mlbTitulo.Text = "ValidaciÓn de Usuario"
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(177, 70)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLogin.Properties.Appearance.Options.UseFont = True
        Me.txtLogin.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLogin.Properties.MaxLength = 10
        Me.txtLogin.Size = New System.Drawing.Size(138, 22)
        Me.txtLogin.TabIndex = 2
        '
        'lblLogin
        '
        Me.lblLogin.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogin.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblLogin.Location = New System.Drawing.Point(113, 73)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(56, 16)
        Me.lblLogin.TabIndex = 3
        Me.lblLogin.Text = "USUARIO:"
        '
        'lblPasswd
        '
        Me.lblPasswd.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPasswd.Appearance.ForeColor = System.Drawing.Color.Red
        Me.lblPasswd.Location = New System.Drawing.Point(91, 103)
        Me.lblPasswd.Name = "lblPasswd"
        Me.lblPasswd.Size = New System.Drawing.Size(80, 16)
        Me.lblPasswd.TabIndex = 4
        Me.lblPasswd.Text = "CONTRASEÑA:"
        '
        'txtPasswd
        '
        Me.txtPasswd.Location = New System.Drawing.Point(177, 100)
        Me.txtPasswd.Name = "txtPasswd"
        Me.txtPasswd.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPasswd.Properties.Appearance.Options.UseFont = True
        Me.txtPasswd.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPasswd.Properties.MaxLength = 10
        Me.txtPasswd.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswd.Size = New System.Drawing.Size(138, 22)
        Me.txtPasswd.TabIndex = 5
        '
        'bbtnOk
        '
        Me.bbtnOk.Image = Global.LORVAVEX.EVRERA.My.Resources.Resources.AcceptOrder_16x16
        Me.bbtnOk.Location = New System.Drawing.Point(123, 135)
        Me.bbtnOk.Name = "bbtnOk"
        Me.bbtnOk.Size = New System.Drawing.Size(92, 26)
        Me.bbtnOk.TabIndex = 6
        Me.bbtnOk.Text = "&Entrar"
        '
        'bbtnCancelar
        '
        Me.bbtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bbtnCancelar.Image = Global.LORVAVEX.EVRERA.My.Resources.Resources.DeclineOrder_16x16
        Me.bbtnCancelar.Location = New System.Drawing.Point(221, 135)
        Me.bbtnCancelar.Name = "bbtnCancelar"
        Me.bbtnCancelar.Size = New System.Drawing.Size(94, 26)
        Me.bbtnCancelar.TabIndex = 7
        Me.bbtnCancelar.Text = "&Cancelar"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = Global.LORVAVEX.EVRERA.My.Resources.Resources.privacy_small
        Me.PictureBox1.Location = New System.Drawing.Point(12, 28)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(62, 62)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.RoyalBlue
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl1.Location = New System.Drawing.Point(80, 35)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(207, 13)
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Ambiente"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(290, 35)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(46, 13)
        Me.LinkLabel1.TabIndex = 9
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Ingresar"
        Me.LinkLabel1.Visible = False
        '
        'xLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bbtnCancelar
        Me.ClientSize = New System.Drawing.Size(336, 174)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.bbtnCancelar)
        Me.Controls.Add(Me.bbtnOk)
        Me.Controls.Add(Me.txtPasswd)
        Me.Controls.Add(Me.lblPasswd)
        Me.Controls.Add(Me.lblLogin)
        Me.Controls.Add(Me.txtLogin)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.bpgLogin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.LookAndFeel.SkinName = "Seven Classic"
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "xLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sistema de Compras - EVRERA"
        CType(Me.bpgLogin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.bpgLogin.ResumeLayout(False)
        CType(Me.txtLogin.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtPasswd.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bpgLogin As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtLogin As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLogin As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblPasswd As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtPasswd As DevExpress.XtraEditors.TextEdit
    Friend WithEvents bbtnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bbtnCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents mlbTitulo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
End Namespace
