Namespace Forms
Partial Class frmLlenaTabla
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents progressbar As System.Windows.Forms.ProgressBar
    Friend WithEvents pictureboxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents labelTituloVentana As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLlenaTabla))
        Me.progressbar = New System.Windows.Forms.ProgressBar()
        Me.pictureboxLogo = New System.Windows.Forms.PictureBox()
        Me.labelTituloVentana = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'progressbar
        '
        Me.progressbar.Location = New System.Drawing.Point(32, 48)
        Me.progressbar.Name = "progressbar"
        Me.progressbar.Size = New System.Drawing.Size(368, 16)
        Me.progressbar.TabIndex = 5
        '
        'pictureboxLogo
        '
        Me.pictureboxLogo.Image = CType(resources.GetObject("pictureboxLogo.Image"), System.Drawing.Image)
        Me.pictureboxLogo.Location = New System.Drawing.Point(416, 0)
        Me.pictureboxLogo.Name = "pictureboxLogo"
        Me.pictureboxLogo.Size = New System.Drawing.Size(56, 56)
        Me.pictureboxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictureboxLogo.TabIndex = 4
        Me.pictureboxLogo.TabStop = False
        '
        'labelTituloVentana
        '
        Me.labelTituloVentana.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelTituloVentana.Location = New System.Drawing.Point(8, 24)
        Me.labelTituloVentana.Name = "labelTituloVentana"
        Me.labelTituloVentana.Size = New System.Drawing.Size(408, 24)
        Me.labelTituloVentana.TabIndex = 3
        Me.labelTituloVentana.Text = "Actualizando Arrays"
        Me.labelTituloVentana.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLlenaTabla
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(488, 96)
        Me.Controls.Add(Me.progressbar)
        Me.Controls.Add(Me.pictureboxLogo)
        Me.Controls.Add(Me.labelTituloVentana)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLlenaTabla"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLlenaTabla"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
