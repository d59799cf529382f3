Namespace Forms
    Partial Class AyudaF4
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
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

        Friend WithEvents txtFiltro As System.Windows.Forms.TextBox
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents btnAceptar As System.Windows.Forms.Button
        Friend WithEvents btnCancelar As System.Windows.Forms.Button
        Friend WithEvents DataGrid1 As LORVAVEX.EVRERA.Components.DataGridEnterEvent

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.txtFiltro = New System.Windows.Forms.TextBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.btnCancelar = New System.Windows.Forms.Button()
            Me.btnAceptar = New System.Windows.Forms.Button()
            Me.DataGrid1 = New LORVAVEX.EVRERA.Components.DataGridEnterEvent()
            Me.GroupBox1.SuspendLayout()
            CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'txtFiltro
            '
            Me.txtFiltro.Location = New System.Drawing.Point(8, 24)
            Me.txtFiltro.Name = "txtFiltro"
            Me.txtFiltro.Size = New System.Drawing.Size(120, 20)
            Me.txtFiltro.TabIndex = 0
            Me.txtFiltro.Text = ""
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 8)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(72, 16)
            Me.Label1.TabIndex = 1
            Me.Label1.Text = "Search for :"
            '
            'GroupBox1
            '
            Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.GroupBox1.Controls.Add(Me.btnCancelar)
            Me.GroupBox1.Controls.Add(Me.btnAceptar)
            Me.GroupBox1.Location = New System.Drawing.Point(8, 288)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(299, 45)
            Me.GroupBox1.TabIndex = 2
            Me.GroupBox1.TabStop = False
            '
            'btnCancelar
            '
            Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancelar.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnCancelar.Location = New System.Drawing.Point(227, 16)
            Me.btnCancelar.Name = "btnCancelar"
            Me.btnCancelar.Size = New System.Drawing.Size(64, 24)
            Me.btnCancelar.TabIndex = 1
            Me.btnCancelar.Text = "Cancel"
            '
            'btnAceptar
            '
            Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnAceptar.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.btnAceptar.Location = New System.Drawing.Point(163, 16)
            Me.btnAceptar.Name = "btnAceptar"
            Me.btnAceptar.Size = New System.Drawing.Size(64, 24)
            Me.btnAceptar.TabIndex = 0
            Me.btnAceptar.Text = "Accept"
            '
            'DataGrid1
            '
            Me.DataGrid1.AlternatingBackColor = System.Drawing.Color.GhostWhite
            Me.DataGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.DataGrid1.BackColor = System.Drawing.Color.GhostWhite
            Me.DataGrid1.BackgroundColor = System.Drawing.Color.Lavender
            Me.DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.DataGrid1.CaptionBackColor = System.Drawing.Color.RoyalBlue
            Me.DataGrid1.CaptionForeColor = System.Drawing.Color.White
            Me.DataGrid1.CaptionVisible = False
            Me.DataGrid1.DataMember = ""
            Me.DataGrid1.FlatMode = True
            Me.DataGrid1.Font = New System.Drawing.Font("Verdana", 8.0!)
            Me.DataGrid1.ForeColor = System.Drawing.Color.MidnightBlue
            Me.DataGrid1.GridLineColor = System.Drawing.Color.RoyalBlue
            Me.DataGrid1.HeaderBackColor = System.Drawing.Color.MidnightBlue
            Me.DataGrid1.HeaderFont = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Bold)
            Me.DataGrid1.HeaderForeColor = System.Drawing.Color.Lavender
            Me.DataGrid1.LinkColor = System.Drawing.Color.Teal
            Me.DataGrid1.Location = New System.Drawing.Point(8, 56)
            Me.DataGrid1.Name = "DataGrid1"
            Me.DataGrid1.ParentRowsBackColor = System.Drawing.Color.Lavender
            Me.DataGrid1.ParentRowsForeColor = System.Drawing.Color.MidnightBlue
            Me.DataGrid1.ReadOnly = True
            Me.DataGrid1.SelectionBackColor = System.Drawing.Color.Teal
            Me.DataGrid1.SelectionForeColor = System.Drawing.Color.PaleGreen
            Me.DataGrid1.Size = New System.Drawing.Size(296, 224)
            Me.DataGrid1.TabIndex = 1
            '
            'AyudaF4
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.CancelButton = Me.btnCancelar
            Me.ClientSize = New System.Drawing.Size(312, 336)
            Me.Controls.Add(Me.DataGrid1)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.txtFiltro)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "AyudaF4"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "AyudaF4"
            Me.GroupBox1.ResumeLayout(False)
            CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    End Class
End Namespace
