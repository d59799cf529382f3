Namespace Forms
Partial Class Agenda
    Inherits System.Windows.Forms.Form

    'Descartar invalidaciones del formulario para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents lblAgenda As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtTelefonos_Ciudad As System.Windows.Forms.TextBox
    Friend WithEvents TxtFax_Ciudad As System.Windows.Forms.TextBox
    Friend WithEvents TxtCodigo_Pais As System.Windows.Forms.TextBox
    Friend WithEvents TxtCodigo_Departamento As System.Windows.Forms.TextBox
    Friend WithEvents TxtNombre_Ciudad As System.Windows.Forms.TextBox
    Friend WithEvents TxtCodigo_Ciudad As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CmdCancelar As System.Windows.Forms.Button
    Friend WithEvents CmdEliminar As System.Windows.Forms.Button
    Friend WithEvents CmdAceptar As System.Windows.Forms.Button
    Friend WithEvents SBP1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SBP2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Barra As System.Windows.Forms.StatusBar
    Friend WithEvents txtObservacion As System.Windows.Forms.TextBox
    Friend WithEvents lblreferencia As System.Windows.Forms.Label
    Friend WithEvents TxtCodigoRDBMS_Ciudad As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Agenda))
        Me.Panel = New System.Windows.Forms.Panel()
        Me.txtObservacion = New System.Windows.Forms.TextBox()
        Me.TxtCodigo_Ciudad = New System.Windows.Forms.TextBox()
        Me.TxtNombre_Ciudad = New System.Windows.Forms.TextBox()
        Me.TxtCodigo_Departamento = New System.Windows.Forms.TextBox()
        Me.TxtCodigo_Pais = New System.Windows.Forms.TextBox()
        Me.TxtFax_Ciudad = New System.Windows.Forms.TextBox()
        Me.TxtTelefonos_Ciudad = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAgenda = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CmdCancelar = New System.Windows.Forms.Button()
        Me.CmdEliminar = New System.Windows.Forms.Button()
        Me.CmdAceptar = New System.Windows.Forms.Button()
        Me.Barra = New System.Windows.Forms.StatusBar()
        Me.SBP1 = New System.Windows.Forms.StatusBarPanel()
        Me.SBP2 = New System.Windows.Forms.StatusBarPanel()
        Me.TxtCodigoRDBMS_Ciudad = New System.Windows.Forms.TextBox()
        Me.lblreferencia = New System.Windows.Forms.Label()
        Me.Panel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SBP1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SBP2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel
        '
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.TxtCodigoRDBMS_Ciudad)
        Me.Panel.Controls.Add(Me.lblreferencia)
        Me.Panel.Controls.Add(Me.txtObservacion)
        Me.Panel.Controls.Add(Me.TxtCodigo_Ciudad)
        Me.Panel.Controls.Add(Me.TxtNombre_Ciudad)
        Me.Panel.Controls.Add(Me.TxtCodigo_Departamento)
        Me.Panel.Controls.Add(Me.TxtCodigo_Pais)
        Me.Panel.Controls.Add(Me.TxtFax_Ciudad)
        Me.Panel.Controls.Add(Me.TxtTelefonos_Ciudad)
        Me.Panel.Controls.Add(Me.Label6)
        Me.Panel.Controls.Add(Me.Label5)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.Label2)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.lblAgenda)
        Me.Panel.Location = New System.Drawing.Point(8, 8)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(488, 280)
        Me.Panel.TabIndex = 0
        '
        'txtObservacion
        '
        Me.txtObservacion.AcceptsReturn = True
        Me.txtObservacion.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtObservacion.Location = New System.Drawing.Point(16, 208)
        Me.txtObservacion.MaxLength = 500
        Me.txtObservacion.Multiline = True
        Me.txtObservacion.Name = "txtObservacion"
        Me.txtObservacion.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservacion.Size = New System.Drawing.Size(456, 56)
        Me.txtObservacion.TabIndex = 7
        Me.txtObservacion.Text = ""
        '
        'TxtCodigo_Ciudad
        '
        Me.TxtCodigo_Ciudad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtCodigo_Ciudad.Location = New System.Drawing.Point(112, 136)
        Me.TxtCodigo_Ciudad.MaxLength = 13
        Me.TxtCodigo_Ciudad.Name = "TxtCodigo_Ciudad"
        Me.TxtCodigo_Ciudad.Size = New System.Drawing.Size(96, 21)
        Me.TxtCodigo_Ciudad.TabIndex = 5
        Me.TxtCodigo_Ciudad.Text = ""
        '
        'TxtNombre_Ciudad
        '
        Me.TxtNombre_Ciudad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtNombre_Ciudad.Location = New System.Drawing.Point(112, 112)
        Me.TxtNombre_Ciudad.MaxLength = 13
        Me.TxtNombre_Ciudad.Name = "TxtNombre_Ciudad"
        Me.TxtNombre_Ciudad.Size = New System.Drawing.Size(96, 21)
        Me.TxtNombre_Ciudad.TabIndex = 4
        Me.TxtNombre_Ciudad.Text = ""
        '
        'TxtCodigo_Departamento
        '
        Me.TxtCodigo_Departamento.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtCodigo_Departamento.Location = New System.Drawing.Point(112, 88)
        Me.TxtCodigo_Departamento.MaxLength = 13
        Me.TxtCodigo_Departamento.Name = "TxtCodigo_Departamento"
        Me.TxtCodigo_Departamento.Size = New System.Drawing.Size(96, 21)
        Me.TxtCodigo_Departamento.TabIndex = 3
        Me.TxtCodigo_Departamento.Text = ""
        '
        'TxtCodigo_Pais
        '
        Me.TxtCodigo_Pais.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtCodigo_Pais.Location = New System.Drawing.Point(112, 64)
        Me.TxtCodigo_Pais.MaxLength = 25
        Me.TxtCodigo_Pais.Name = "TxtCodigo_Pais"
        Me.TxtCodigo_Pais.Size = New System.Drawing.Size(192, 21)
        Me.TxtCodigo_Pais.TabIndex = 2
        Me.TxtCodigo_Pais.Text = ""
        '
        'TxtFax_Ciudad
        '
        Me.TxtFax_Ciudad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtFax_Ciudad.Location = New System.Drawing.Point(112, 40)
        Me.TxtFax_Ciudad.MaxLength = 50
        Me.TxtFax_Ciudad.Name = "TxtFax_Ciudad"
        Me.TxtFax_Ciudad.Size = New System.Drawing.Size(328, 21)
        Me.TxtFax_Ciudad.TabIndex = 1
        Me.TxtFax_Ciudad.Text = ""
        '
        'TxtTelefonos_Ciudad
        '
        Me.TxtTelefonos_Ciudad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtTelefonos_Ciudad.Location = New System.Drawing.Point(112, 16)
        Me.TxtTelefonos_Ciudad.MaxLength = 50
        Me.TxtTelefonos_Ciudad.Name = "TxtTelefonos_Ciudad"
        Me.TxtTelefonos_Ciudad.Size = New System.Drawing.Size(328, 21)
        Me.TxtTelefonos_Ciudad.TabIndex = 0
        Me.TxtTelefonos_Ciudad.Text = ""
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 136)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Telef"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 187)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Observación"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(16, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Nombre"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Depto"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Pais"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Telefonos"
        '
        'lblAgenda
        '
        Me.lblAgenda.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAgenda.Location = New System.Drawing.Point(16, 16)
        Me.lblAgenda.Name = "lblAgenda"
        Me.lblAgenda.Size = New System.Drawing.Size(72, 16)
        Me.lblAgenda.TabIndex = 0
        Me.lblAgenda.Text = "Telefono"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.CmdCancelar)
        Me.Panel2.Controls.Add(Me.CmdEliminar)
        Me.Panel2.Controls.Add(Me.CmdAceptar)
        Me.Panel2.Location = New System.Drawing.Point(224, 296)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(272, 40)
        Me.Panel2.TabIndex = 1
        '
        'CmdCancelar
        '
        Me.CmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancelar.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdCancelar.Location = New System.Drawing.Point(185, 8)
        Me.CmdCancelar.Name = "CmdCancelar"
        Me.CmdCancelar.Size = New System.Drawing.Size(80, 24)
        Me.CmdCancelar.TabIndex = 2
        Me.CmdCancelar.Text = "Regresar"
        '
        'CmdEliminar
        '
        Me.CmdEliminar.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEliminar.Location = New System.Drawing.Point(99, 8)
        Me.CmdEliminar.Name = "CmdEliminar"
        Me.CmdEliminar.Size = New System.Drawing.Size(80, 24)
        Me.CmdEliminar.TabIndex = 1
        Me.CmdEliminar.Text = "Eliminar"
        '
        'CmdAceptar
        '
        Me.CmdAceptar.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdAceptar.Location = New System.Drawing.Point(11, 8)
        Me.CmdAceptar.Name = "CmdAceptar"
        Me.CmdAceptar.Size = New System.Drawing.Size(80, 24)
        Me.CmdAceptar.TabIndex = 0
        Me.CmdAceptar.Text = "Crear"
        '
        'Barra
        '
        Me.Barra.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Barra.Location = New System.Drawing.Point(0, 342)
        Me.Barra.Name = "Barra"
        Me.Barra.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.SBP1, Me.SBP2})
        Me.Barra.ShowPanels = True
        Me.Barra.Size = New System.Drawing.Size(504, 24)
        Me.Barra.SizingGrip = False
        Me.Barra.TabIndex = 2
        '
        'SBP1
        '
        Me.SBP1.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SBP1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SBP1.Text = "Mensaje de E/S"
        Me.SBP1.Width = 142
        '
        'SBP2
        '
        Me.SBP2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.SBP2.Width = 362
        '
        'TxtCodigoRDBMS_Ciudad
        '
        Me.TxtCodigoRDBMS_Ciudad.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtCodigoRDBMS_Ciudad.Location = New System.Drawing.Point(111, 160)
        Me.TxtCodigoRDBMS_Ciudad.MaxLength = 200
        Me.TxtCodigoRDBMS_Ciudad.Name = "TxtCodigoRDBMS_Ciudad"
        Me.TxtCodigoRDBMS_Ciudad.Size = New System.Drawing.Size(328, 21)
        Me.TxtCodigoRDBMS_Ciudad.TabIndex = 6
        Me.TxtCodigoRDBMS_Ciudad.Text = ""
        '
        'lblreferencia
        '
        Me.lblreferencia.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblreferencia.Location = New System.Drawing.Point(16, 162)
        Me.lblreferencia.Name = "lblreferencia"
        Me.lblreferencia.Size = New System.Drawing.Size(72, 16)
        Me.lblreferencia.TabIndex = 7
        Me.lblreferencia.Text = "Referencia"
        '
        'Agenda
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.CancelButton = Me.CmdCancelar
        Me.ClientSize = New System.Drawing.Size(504, 366)
        Me.Controls.Add(Me.Barra)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Agenda"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Maestra de Agenda"
        Me.Panel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.SBP1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SBP2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
