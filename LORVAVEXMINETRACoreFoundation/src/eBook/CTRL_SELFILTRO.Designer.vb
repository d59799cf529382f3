Namespace eBook
Partial Class CTRL_SELFILTRO
    Inherits DevExpress.XtraEditors.XtraUserControl

#Region "Componentes Designer"
    Friend WithEvents Label3 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.ComboBox
    Public WithEvents txtFiltro As System.Windows.Forms.TextBox
    Public WithEvents dtpFiltro As System.Windows.Forms.DateTimePicker
#End Region

#Region "Encapsula componentes icontainer del designer "
    Private components As System.ComponentModel.IContainer
#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        'CLEANUP CODE '
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Código generado por el Diseñador de Windows Forms"
    'OJO: el Diseñador de Windows Forms requiere el siguiente procedimiento'
    'Puede modificarse utilizando el Diseñador de Windows Forms. '
    'No lo modifique con el editor de código. '
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dtpFiltro = New System.Windows.Forms.DateTimePicker()
        Me.txtFiltro = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'dtpFiltro
        '
        Me.dtpFiltro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFiltro.Location = New System.Drawing.Point(360, 8)
        Me.dtpFiltro.Name = "dtpFiltro"
        Me.dtpFiltro.Size = New System.Drawing.Size(184, 20)
        Me.dtpFiltro.TabIndex = 2
        '
        'txtFiltro
        '
        Me.txtFiltro.Location = New System.Drawing.Point(360, 8)
        Me.txtFiltro.Name = "txtFiltro"
        Me.txtFiltro.Size = New System.Drawing.Size(184, 20)
        Me.txtFiltro.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.ReadOnly = True
        Me.Label3.Size = New System.Drawing.Size(216, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.TabStop = False
        Me.Label3.Text = "Label3"
        Me.Label3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label1.Location = New System.Drawing.Point(232, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 21)
        Me.Label1.TabIndex = 6
        '
        'CTRL_SELFILTRO
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.dtpFiltro)
        Me.Controls.Add(Me.txtFiltro)
        Me.Name = "CTRL_SELFILTRO"
        Me.Size = New System.Drawing.Size(552, 40)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
