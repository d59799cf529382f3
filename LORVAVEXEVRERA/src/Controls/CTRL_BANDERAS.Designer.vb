Namespace Controls
Partial Class CTRL_BANDERAS
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pPrincipal = New System.Windows.Forms.Panel()
        Me.pMemo = New System.Windows.Forms.Panel()
        Me.btnFirstRecord = New System.Windows.Forms.Button()
        Me.btnPrevRecord = New System.Windows.Forms.Button()
        Me.pSub01 = New System.Windows.Forms.Panel()
        Me.btnSalir = New System.Windows.Forms.Button()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.btnEditar = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnGrabar = New System.Windows.Forms.Button()
        Me.pSub02 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nMin = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nHor = New System.Windows.Forms.NumericUpDown()
        Me.txtNombreOrigen = New System.Windows.Forms.TextBox()
        Me.txtDestinoClave = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtLinea1 = New System.Windows.Forms.TextBox()
        Me.cbxPrioridad = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpFechaInicio = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLinea3 = New System.Windows.Forms.TextBox()
        Me.lblLinea3 = New System.Windows.Forms.Label()
        Me.txtLinea2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pPrincipal.SuspendLayout()
        Me.pMemo.SuspendLayout()
        Me.pSub01.SuspendLayout()
        Me.pSub02.SuspendLayout()
        CType(Me.nMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nHor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pPrincipal
        '
        Me.pPrincipal.Controls.Add(Me.pMemo)
        Me.pPrincipal.Controls.Add(Me.pSub01)
        Me.pPrincipal.Controls.Add(Me.pSub02)
        Me.pPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pPrincipal.Name = "pPrincipal"
        Me.pPrincipal.Size = New System.Drawing.Size(640, 272)
        Me.pPrincipal.TabIndex = 0
        '
        'pMemo
        '
        Me.pMemo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pMemo.Controls.Add(Me.btnFirstRecord)
        Me.pMemo.Controls.Add(Me.btnPrevRecord)
        Me.pMemo.Location = New System.Drawing.Point(9, 232)
        Me.pMemo.Name = "pMemo"
        Me.pMemo.Size = New System.Drawing.Size(200, 40)
        Me.pMemo.TabIndex = 2
        Me.pMemo.Visible = False
        '
        'btnFirstRecord
        '
        Me.btnFirstRecord.Location = New System.Drawing.Point(104, 8)
        Me.btnFirstRecord.Name = "btnFirstRecord"
        Me.btnFirstRecord.Size = New System.Drawing.Size(80, 24)
        Me.btnFirstRecord.TabIndex = 3
        Me.btnFirstRecord.Text = "btnFirstRecord"
        '
        'btnPrevRecord
        '
        Me.btnPrevRecord.Location = New System.Drawing.Point(14, 8)
        Me.btnPrevRecord.Name = "btnPrevRecord"
        Me.btnPrevRecord.Size = New System.Drawing.Size(80, 24)
        Me.btnPrevRecord.TabIndex = 2
        Me.btnPrevRecord.Text = "btnPrevRecord"
        '
        'pSub01
        '
        Me.pSub01.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pSub01.Controls.Add(Me.btnSalir)
        Me.pSub01.Controls.Add(Me.btnBuscar)
        Me.pSub01.Controls.Add(Me.btnEditar)
        Me.pSub01.Controls.Add(Me.btnEliminar)
        Me.pSub01.Controls.Add(Me.btnGrabar)
        Me.pSub01.Location = New System.Drawing.Point(224, 232)
        Me.pSub01.Name = "pSub01"
        Me.pSub01.Size = New System.Drawing.Size(416, 40)
        Me.pSub01.TabIndex = 0
        '
        'btnSalir
        '
        Me.btnSalir.Location = New System.Drawing.Point(328, 7)
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(80, 24)
        Me.btnSalir.TabIndex = 0
        Me.btnSalir.Text = "btnSalir"
        '
        'btnBuscar
        '
        Me.btnBuscar.Location = New System.Drawing.Point(248, 7)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(80, 24)
        Me.btnBuscar.TabIndex = 4
        Me.btnBuscar.Text = "btnBuscar"
        '
        'btnEditar
        '
        Me.btnEditar.Location = New System.Drawing.Point(168, 7)
        Me.btnEditar.Name = "btnEditar"
        Me.btnEditar.Size = New System.Drawing.Size(80, 24)
        Me.btnEditar.TabIndex = 3
        Me.btnEditar.Text = "btnEditar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Location = New System.Drawing.Point(88, 7)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(80, 24)
        Me.btnEliminar.TabIndex = 2
        Me.btnEliminar.Text = "btnEliminar"
        '
        'btnGrabar
        '
        Me.btnGrabar.Location = New System.Drawing.Point(7, 7)
        Me.btnGrabar.Name = "btnGrabar"
        Me.btnGrabar.Size = New System.Drawing.Size(80, 24)
        Me.btnGrabar.TabIndex = 1
        Me.btnGrabar.Text = "btnGrabar"
        '
        'pSub02
        '
        Me.pSub02.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pSub02.Controls.Add(Me.Label6)
        Me.pSub02.Controls.Add(Me.nMin)
        Me.pSub02.Controls.Add(Me.Label4)
        Me.pSub02.Controls.Add(Me.nHor)
        Me.pSub02.Controls.Add(Me.txtNombreOrigen)
        Me.pSub02.Controls.Add(Me.txtDestinoClave)
        Me.pSub02.Controls.Add(Me.Label5)
        Me.pSub02.Controls.Add(Me.txtLinea1)
        Me.pSub02.Controls.Add(Me.cbxPrioridad)
        Me.pSub02.Controls.Add(Me.Label1)
        Me.pSub02.Controls.Add(Me.dtpFechaInicio)
        Me.pSub02.Controls.Add(Me.Label2)
        Me.pSub02.Controls.Add(Me.txtLinea3)
        Me.pSub02.Controls.Add(Me.lblLinea3)
        Me.pSub02.Controls.Add(Me.txtLinea2)
        Me.pSub02.Controls.Add(Me.Label3)
        Me.pSub02.Dock = System.Windows.Forms.DockStyle.Top
        Me.pSub02.Location = New System.Drawing.Point(0, 0)
        Me.pSub02.Name = "pSub02"
        Me.pSub02.Size = New System.Drawing.Size(640, 224)
        Me.pSub02.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(305, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Label6"
        '
        'nMin
        '
        Me.nMin.Location = New System.Drawing.Point(364, 102)
        Me.nMin.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nMin.Name = "nMin"
        Me.nMin.Size = New System.Drawing.Size(42, 21)
        Me.nMin.TabIndex = 6
        Me.nMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(212, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 17)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Label4"
        '
        'nHor
        '
        Me.nHor.Location = New System.Drawing.Point(253, 102)
        Me.nHor.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.nHor.Name = "nHor"
        Me.nHor.Size = New System.Drawing.Size(42, 21)
        Me.nHor.TabIndex = 5
        Me.nHor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtNombreOrigen
        '
        Me.txtNombreOrigen.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNombreOrigen.Location = New System.Drawing.Point(168, 6)
        Me.txtNombreOrigen.Name = "txtNombreOrigen"
        Me.txtNombreOrigen.Size = New System.Drawing.Size(216, 21)
        Me.txtNombreOrigen.TabIndex = 1
        Me.txtNombreOrigen.Text = ""
        '
        'txtDestinoClave
        '
        Me.txtDestinoClave.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtDestinoClave.Location = New System.Drawing.Point(104, 6)
        Me.txtDestinoClave.Name = "txtDestinoClave"
        Me.txtDestinoClave.Size = New System.Drawing.Size(56, 21)
        Me.txtDestinoClave.TabIndex = 0
        Me.txtDestinoClave.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 17)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Label5"
        '
        'txtLinea1
        '
        Me.txtLinea1.Location = New System.Drawing.Point(16, 136)
        Me.txtLinea1.MaxLength = 500
        Me.txtLinea1.Multiline = True
        Me.txtLinea1.Name = "txtLinea1"
        Me.txtLinea1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLinea1.Size = New System.Drawing.Size(608, 80)
        Me.txtLinea1.TabIndex = 8
        Me.txtLinea1.Text = ""
        '
        'cbxPrioridad
        '
        Me.cbxPrioridad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPrioridad.Items.AddRange(New Object() {"Ninguna", "5 Minutos antes", "media hora antes", "una hora antes", "un dia antes", ""})
        Me.cbxPrioridad.Location = New System.Drawing.Point(520, 101)
        Me.cbxPrioridad.Name = "cbxPrioridad"
        Me.cbxPrioridad.Size = New System.Drawing.Size(104, 23)
        Me.cbxPrioridad.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(464, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 17)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Label1"
        '
        'dtpFechaInicio
        '
        Me.dtpFechaInicio.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpFechaInicio.Location = New System.Drawing.Point(104, 101)
        Me.dtpFechaInicio.Name = "dtpFechaInicio"
        Me.dtpFechaInicio.Size = New System.Drawing.Size(96, 21)
        Me.dtpFechaInicio.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Label2"
        '
        'txtLinea3
        '
        Me.txtLinea3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLinea3.Location = New System.Drawing.Point(104, 69)
        Me.txtLinea3.Name = "txtLinea3"
        Me.txtLinea3.Size = New System.Drawing.Size(328, 21)
        Me.txtLinea3.TabIndex = 3
        Me.txtLinea3.Text = ""
        '
        'lblLinea3
        '
        Me.lblLinea3.AutoSize = True
        Me.lblLinea3.Location = New System.Drawing.Point(16, 72)
        Me.lblLinea3.Name = "lblLinea3"
        Me.lblLinea3.Size = New System.Drawing.Size(71, 17)
        Me.lblLinea3.TabIndex = 2
        Me.lblLinea3.Text = "lblLinea3"
        '
        'txtLinea2
        '
        Me.txtLinea2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtLinea2.Location = New System.Drawing.Point(104, 37)
        Me.txtLinea2.Name = "txtLinea2"
        Me.txtLinea2.Size = New System.Drawing.Size(520, 21)
        Me.txtLinea2.TabIndex = 2
        Me.txtLinea2.Text = ""
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Label3"
        '
        'CTRL_BANDERAS
        '
        Me.Controls.Add(Me.pPrincipal)
        Me.Font = New System.Drawing.Font(Me.Font.FontFamily, 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CTRL_BANDERAS"
        Me.Size = New System.Drawing.Size(640, 272)
        Me.pPrincipal.ResumeLayout(False)
        Me.pMemo.ResumeLayout(False)
        Me.pSub01.ResumeLayout(False)
        Me.pSub02.ResumeLayout(False)
        CType(Me.nMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nHor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pPrincipal As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents pSub02 As Panel
    Friend WithEvents pSub01 As Panel
    Friend WithEvents txtLinea2 As TextBox
    Friend WithEvents lblLinea3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents btnBuscar As Button
    Friend WithEvents btnEditar As Button
    Friend WithEvents btnEliminar As Button
    Friend WithEvents btnGrabar As Button
    Friend WithEvents cbxPrioridad As ComboBox
    Friend WithEvents btnSalir As Button
    Friend WithEvents txtLinea1 As TextBox
    Friend WithEvents txtLinea3 As TextBox
    Friend WithEvents dtpFechaInicio As DateTimePicker
    Friend WithEvents Label5 As Label
    Friend WithEvents txtDestinoClave As TextBox
    Friend WithEvents txtNombreOrigen As TextBox
    Friend WithEvents nHor As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents nMin As NumericUpDown
    Friend WithEvents Label6 As Label
    Friend WithEvents btnPrevRecord As Button
    Friend WithEvents btnFirstRecord As Button
    Friend WithEvents pMemo As Panel
End Class
End Namespace
