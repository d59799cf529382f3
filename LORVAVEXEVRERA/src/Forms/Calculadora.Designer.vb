Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Calculadora
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Calculadora))
        Me.txtDisplay = New System.Windows.Forms.TextBox()
        Me.btnSiete = New System.Windows.Forms.Button()
        Me.btnCero = New System.Windows.Forms.Button()
        Me.btnTres = New System.Windows.Forms.Button()
        Me.btnDos = New System.Windows.Forms.Button()
        Me.btnUno = New System.Windows.Forms.Button()
        Me.btnSeis = New System.Windows.Forms.Button()
        Me.btnCinco = New System.Windows.Forms.Button()
        Me.btnCuatro = New System.Windows.Forms.Button()
        Me.btnNueve = New System.Windows.Forms.Button()
        Me.btnOcho = New System.Windows.Forms.Button()
        Me.btnC = New System.Windows.Forms.Button()
        Me.btnIgual = New System.Windows.Forms.Button()
        Me.btnSuma = New System.Windows.Forms.Button()
        Me.btnMenos = New System.Windows.Forms.Button()
        Me.btnPor = New System.Windows.Forms.Button()
        Me.btnDivido = New System.Windows.Forms.Button()
        Me.btnPunto = New System.Windows.Forms.Button()
        Me.btnSigno = New System.Windows.Forms.Button()
        Me.btnRaizCuadrada = New System.Windows.Forms.Button()
        Me.btnInverso = New System.Windows.Forms.Button()
        Me.btnLog = New System.Windows.Forms.Button()
        Me.btnBS = New System.Windows.Forms.Button()
        Me.btnErase = New System.Windows.Forms.Button()
        Me.btnAcumularM = New System.Windows.Forms.Button()
        Me.btnQuitarM = New System.Windows.Forms.Button()
        Me.btnLimpiarM = New System.Windows.Forms.Button()
        Me.btnRecuperarM = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtDisplay
        '
        Me.txtDisplay.BackColor = System.Drawing.Color.White
        Me.txtDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDisplay.Font = New System.Drawing.Font(Global.p.a(273260845), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.txtDisplay.Location = New System.Drawing.Point(8, 16)
        Me.txtDisplay.MaxLength = 25
        Me.txtDisplay.Name = Global.p.a(273258261)
        Me.txtDisplay.Size = New System.Drawing.Size(232, 22)
        Me.txtDisplay.TabIndex = 0
        Me.txtDisplay.Text = String.Empty
        Me.txtDisplay.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnSiete
        '
        Me.btnSiete.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSiete.ForeColor = System.Drawing.Color.Navy
        Me.btnSiete.Location = New System.Drawing.Point(48, 96)
        Me.btnSiete.Name = Global.p.a(273258246)
        Me.btnSiete.Size = New System.Drawing.Size(32, 32)
        Me.btnSiete.TabIndex = 1
        Me.btnSiete.Text = Global.p.a(273258249)
        '
        'btnCero
        '
        Me.btnCero.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCero.ForeColor = System.Drawing.Color.Navy
        Me.btnCero.Location = New System.Drawing.Point(48, 216)
        Me.btnCero.Name = Global.p.a(273258481)
        Me.btnCero.Size = New System.Drawing.Size(32, 32)
        Me.btnCero.TabIndex = 2
        Me.btnCero.Text = Global.p.a(273228765)
        '
        'btnTres
        '
        Me.btnTres.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTres.ForeColor = System.Drawing.Color.Navy
        Me.btnTres.Location = New System.Drawing.Point(128, 176)
        Me.btnTres.Name = Global.p.a(273258468)
        Me.btnTres.Size = New System.Drawing.Size(32, 32)
        Me.btnTres.TabIndex = 3
        Me.btnTres.Text = Global.p.a(273242730)
        '
        'btnDos
        '
        Me.btnDos.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDos.ForeColor = System.Drawing.Color.Navy
        Me.btnDos.Location = New System.Drawing.Point(88, 176)
        Me.btnDos.Name = Global.p.a(273258479)
        Me.btnDos.Size = New System.Drawing.Size(32, 32)
        Me.btnDos.TabIndex = 4
        Me.btnDos.Text = Global.p.a(273242722)
        '
        'btnUno
        '
        Me.btnUno.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUno.ForeColor = System.Drawing.Color.Navy
        Me.btnUno.Location = New System.Drawing.Point(48, 176)
        Me.btnUno.Name = Global.p.a(273258450)
        Me.btnUno.Size = New System.Drawing.Size(32, 32)
        Me.btnUno.TabIndex = 5
        Me.btnUno.Text = Global.p.a(273224043)
        '
        'btnSeis
        '
        Me.btnSeis.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSeis.ForeColor = System.Drawing.Color.Navy
        Me.btnSeis.Location = New System.Drawing.Point(128, 136)
        Me.btnSeis.Name = Global.p.a(273258437)
        Me.btnSeis.Size = New System.Drawing.Size(32, 32)
        Me.btnSeis.TabIndex = 6
        Me.btnSeis.Text = Global.p.a(273258440)
        '
        'btnCinco
        '
        Me.btnCinco.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCinco.ForeColor = System.Drawing.Color.Navy
        Me.btnCinco.Location = New System.Drawing.Point(88, 136)
        Me.btnCinco.Name = Global.p.a(273258416)
        Me.btnCinco.Size = New System.Drawing.Size(32, 32)
        Me.btnCinco.TabIndex = 7
        Me.btnCinco.Text = Global.p.a(273258427)
        '
        'btnCuatro
        '
        Me.btnCuatro.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCuatro.ForeColor = System.Drawing.Color.Navy
        Me.btnCuatro.Location = New System.Drawing.Point(48, 136)
        Me.btnCuatro.Name = Global.p.a(273258403)
        Me.btnCuatro.Size = New System.Drawing.Size(32, 32)
        Me.btnCuatro.TabIndex = 8
        Me.btnCuatro.Text = Global.p.a(273242706)
        '
        'btnNueve
        '
        Me.btnNueve.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNueve.ForeColor = System.Drawing.Color.Navy
        Me.btnNueve.Location = New System.Drawing.Point(128, 96)
        Me.btnNueve.Name = Global.p.a(273258390)
        Me.btnNueve.Size = New System.Drawing.Size(32, 32)
        Me.btnNueve.TabIndex = 9
        Me.btnNueve.Text = Global.p.a(273258393)
        '
        'btnOcho
        '
        Me.btnOcho.Font = New System.Drawing.Font(Global.p.a(273263555), 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOcho.ForeColor = System.Drawing.Color.Navy
        Me.btnOcho.Location = New System.Drawing.Point(88, 96)
        Me.btnOcho.Name = Global.p.a(273258369)
        Me.btnOcho.Size = New System.Drawing.Size(32, 32)
        Me.btnOcho.TabIndex = 10
        Me.btnOcho.Text = Global.p.a(273258100)
        '
        'btnC
        '
        Me.btnC.BackColor = System.Drawing.SystemColors.Control
        Me.btnC.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnC.ForeColor = System.Drawing.Color.DarkRed
        Me.btnC.Location = New System.Drawing.Point(168, 56)
        Me.btnC.Name = Global.p.a(273258108)
        Me.btnC.Size = New System.Drawing.Size(72, 32)
        Me.btnC.TabIndex = 11
        Me.btnC.Text = Global.p.a(273258083)
        '
        'btnIgual
        '
        Me.btnIgual.BackColor = System.Drawing.SystemColors.Control
        Me.btnIgual.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIgual.ForeColor = System.Drawing.Color.DarkRed
        Me.btnIgual.Location = New System.Drawing.Point(208, 216)
        Me.btnIgual.Name = Global.p.a(273258068)
        Me.btnIgual.Size = New System.Drawing.Size(32, 32)
        Me.btnIgual.TabIndex = 12
        Me.btnIgual.Text = Global.p.a(273234928)
        '
        'btnSuma
        '
        Me.btnSuma.BackColor = System.Drawing.SystemColors.Control
        Me.btnSuma.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSuma.ForeColor = System.Drawing.Color.DarkRed
        Me.btnSuma.Location = New System.Drawing.Point(168, 216)
        Me.btnSuma.Name = Global.p.a(273258075)
        Me.btnSuma.Size = New System.Drawing.Size(32, 32)
        Me.btnSuma.TabIndex = 13
        Me.btnSuma.Text = Global.p.a(273243100)
        '
        'btnMenos
        '
        Me.btnMenos.BackColor = System.Drawing.SystemColors.Control
        Me.btnMenos.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMenos.ForeColor = System.Drawing.Color.DarkRed
        Me.btnMenos.Location = New System.Drawing.Point(168, 176)
        Me.btnMenos.Name = Global.p.a(273258057)
        Me.btnMenos.Size = New System.Drawing.Size(32, 32)
        Me.btnMenos.TabIndex = 14
        Me.btnMenos.Text = Global.p.a(273258040)
        '
        'btnPor
        '
        Me.btnPor.BackColor = System.Drawing.SystemColors.Control
        Me.btnPor.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPor.ForeColor = System.Drawing.Color.DarkRed
        Me.btnPor.Location = New System.Drawing.Point(168, 136)
        Me.btnPor.Name = Global.p.a(273258016)
        Me.btnPor.Size = New System.Drawing.Size(32, 32)
        Me.btnPor.TabIndex = 15
        Me.btnPor.Text = Global.p.a(273221988)
        '
        'btnDivido
        '
        Me.btnDivido.BackColor = System.Drawing.SystemColors.Control
        Me.btnDivido.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDivido.ForeColor = System.Drawing.Color.DarkRed
        Me.btnDivido.Location = New System.Drawing.Point(168, 96)
        Me.btnDivido.Name = Global.p.a(273258007)
        Me.btnDivido.Size = New System.Drawing.Size(32, 32)
        Me.btnDivido.TabIndex = 16
        Me.btnDivido.Text = Global.p.a(273220016)
        '
        'btnPunto
        '
        Me.btnPunto.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPunto.ForeColor = System.Drawing.Color.Navy
        Me.btnPunto.Location = New System.Drawing.Point(128, 216)
        Me.btnPunto.Name = Global.p.a(273257988)
        Me.btnPunto.Size = New System.Drawing.Size(32, 32)
        Me.btnPunto.TabIndex = 17
        Me.btnPunto.Text = Global.p.a(273234526)
        '
        'btnSigno
        '
        Me.btnSigno.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSigno.ForeColor = System.Drawing.Color.Navy
        Me.btnSigno.Location = New System.Drawing.Point(88, 216)
        Me.btnSigno.Name = Global.p.a(273257995)
        Me.btnSigno.Size = New System.Drawing.Size(32, 32)
        Me.btnSigno.TabIndex = 18
        Me.btnSigno.Text = Global.p.a(273258213)
        '
        'btnRaizCuadrada
        '
        Me.btnRaizCuadrada.Font = New System.Drawing.Font(Global.p.a(273263555), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRaizCuadrada.ForeColor = System.Drawing.Color.Navy
        Me.btnRaizCuadrada.Location = New System.Drawing.Point(208, 96)
        Me.btnRaizCuadrada.Name = Global.p.a(273258223)
        Me.btnRaizCuadrada.Size = New System.Drawing.Size(32, 32)
        Me.btnRaizCuadrada.TabIndex = 19
        Me.btnRaizCuadrada.Text = Global.p.a(273258205)
        '
        'btnInverso
        '
        Me.btnInverso.Font = New System.Drawing.Font(Global.p.a(273263555), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInverso.ForeColor = System.Drawing.Color.Navy
        Me.btnInverso.Location = New System.Drawing.Point(208, 176)
        Me.btnInverso.Name = Global.p.a(273258176)
        Me.btnInverso.Size = New System.Drawing.Size(32, 32)
        Me.btnInverso.TabIndex = 20
        Me.btnInverso.Text = Global.p.a(273258161)
        '
        'btnLog
        '
        Me.btnLog.Font = New System.Drawing.Font(Global.p.a(273263555), 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLog.ForeColor = System.Drawing.Color.Navy
        Me.btnLog.Location = New System.Drawing.Point(208, 136)
        Me.btnLog.Name = Global.p.a(273258171)
        Me.btnLog.Size = New System.Drawing.Size(32, 32)
        Me.btnLog.TabIndex = 21
        Me.btnLog.Text = Global.p.a(273258152)
        '
        'btnBS
        '
        Me.btnBS.BackColor = System.Drawing.SystemColors.Control
        Me.btnBS.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBS.ForeColor = System.Drawing.Color.DarkRed
        Me.btnBS.Location = New System.Drawing.Point(8, 56)
        Me.btnBS.Name = Global.p.a(273258130)
        Me.btnBS.Size = New System.Drawing.Size(88, 32)
        Me.btnBS.TabIndex = 22
        Me.btnBS.Text = Global.p.a(273258113)
        '
        'btnErase
        '
        Me.btnErase.BackColor = System.Drawing.SystemColors.Control
        Me.btnErase.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnErase.ForeColor = System.Drawing.Color.DarkRed
        Me.btnErase.Location = New System.Drawing.Point(96, 56)
        Me.btnErase.Name = Global.p.a(273257841)
        Me.btnErase.Size = New System.Drawing.Size(72, 32)
        Me.btnErase.TabIndex = 23
        Me.btnErase.Text = Global.p.a(273257829)
        '
        'btnAcumularM
        '
        Me.btnAcumularM.BackColor = System.Drawing.SystemColors.Control
        Me.btnAcumularM.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAcumularM.ForeColor = System.Drawing.Color.DarkRed
        Me.btnAcumularM.Location = New System.Drawing.Point(8, 96)
        Me.btnAcumularM.Name = Global.p.a(273257839)
        Me.btnAcumularM.Size = New System.Drawing.Size(32, 32)
        Me.btnAcumularM.TabIndex = 27
        Me.btnAcumularM.Text = Global.p.a(273257820)
        '
        'btnQuitarM
        '
        Me.btnQuitarM.BackColor = System.Drawing.SystemColors.Control
        Me.btnQuitarM.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnQuitarM.ForeColor = System.Drawing.Color.DarkRed
        Me.btnQuitarM.Location = New System.Drawing.Point(8, 136)
        Me.btnQuitarM.Name = Global.p.a(273257797)
        Me.btnQuitarM.Size = New System.Drawing.Size(32, 32)
        Me.btnQuitarM.TabIndex = 26
        Me.btnQuitarM.Text = Global.p.a(273257802)
        '
        'btnLimpiarM
        '
        Me.btnLimpiarM.BackColor = System.Drawing.SystemColors.Control
        Me.btnLimpiarM.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLimpiarM.ForeColor = System.Drawing.Color.DarkRed
        Me.btnLimpiarM.Location = New System.Drawing.Point(8, 176)
        Me.btnLimpiarM.Name = Global.p.a(273257779)
        Me.btnLimpiarM.Size = New System.Drawing.Size(32, 32)
        Me.btnLimpiarM.TabIndex = 25
        Me.btnLimpiarM.Text = Global.p.a(273257767)
        '
        'btnRecuperarM
        '
        Me.btnRecuperarM.BackColor = System.Drawing.SystemColors.Control
        Me.btnRecuperarM.Font = New System.Drawing.Font(Global.p.a(273263555), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRecuperarM.ForeColor = System.Drawing.Color.DarkRed
        Me.btnRecuperarM.Location = New System.Drawing.Point(8, 216)
        Me.btnRecuperarM.Name = Global.p.a(273257768)
        Me.btnRecuperarM.Size = New System.Drawing.Size(32, 32)
        Me.btnRecuperarM.TabIndex = 24
        Me.btnRecuperarM.Text = Global.p.a(273257756)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(32, 288)
        Me.btnOK.Name = Global.p.a(273256932)
        Me.btnOK.Size = New System.Drawing.Size(88, 24)
        Me.btnOK.TabIndex = 28
        Me.btnOK.Text = Global.p.a(273256462)
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(128, 288)
        Me.btnCancel.Name = Global.p.a(273257287)
        Me.btnCancel.Size = New System.Drawing.Size(88, 24)
        Me.btnCancel.TabIndex = 29
        Me.btnCancel.Text = Global.p.a(273257733)
        '
        'Calculadora
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(248, 254)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAcumularM)
        Me.Controls.Add(Me.btnQuitarM)
        Me.Controls.Add(Me.btnLimpiarM)
        Me.Controls.Add(Me.btnRecuperarM)
        Me.Controls.Add(Me.btnErase)
        Me.Controls.Add(Me.btnBS)
        Me.Controls.Add(Me.btnLog)
        Me.Controls.Add(Me.btnInverso)
        Me.Controls.Add(Me.btnRaizCuadrada)
        Me.Controls.Add(Me.btnSigno)
        Me.Controls.Add(Me.btnPunto)
        Me.Controls.Add(Me.btnDivido)
        Me.Controls.Add(Me.btnPor)
        Me.Controls.Add(Me.btnMenos)
        Me.Controls.Add(Me.btnSuma)
        Me.Controls.Add(Me.btnIgual)
        Me.Controls.Add(Me.btnC)
        Me.Controls.Add(Me.btnOcho)
        Me.Controls.Add(Me.btnNueve)
        Me.Controls.Add(Me.btnCuatro)
        Me.Controls.Add(Me.btnCinco)
        Me.Controls.Add(Me.btnSeis)
        Me.Controls.Add(Me.btnUno)
        Me.Controls.Add(Me.btnDos)
        Me.Controls.Add(Me.btnTres)
        Me.Controls.Add(Me.btnCero)
        Me.Controls.Add(Me.btnSiete)
        Me.Controls.Add(Me.txtDisplay)
        Me.Font = New System.Drawing.Font(Global.p.a(273257737), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject(Global.p.a(273257430)), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.p.a(273257959)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Global.p.a(273257959)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDisplay As System.Windows.Forms.TextBox
    Friend WithEvents btnSiete As System.Windows.Forms.Button
    Friend WithEvents btnCero As System.Windows.Forms.Button
    Friend WithEvents btnTres As System.Windows.Forms.Button
    Friend WithEvents btnDos As System.Windows.Forms.Button
    Friend WithEvents btnUno As System.Windows.Forms.Button
    Friend WithEvents btnSeis As System.Windows.Forms.Button
    Friend WithEvents btnCinco As System.Windows.Forms.Button
    Friend WithEvents btnCuatro As System.Windows.Forms.Button
    Friend WithEvents btnNueve As System.Windows.Forms.Button
    Friend WithEvents btnOcho As System.Windows.Forms.Button
    Friend WithEvents btnC As System.Windows.Forms.Button
    Friend WithEvents btnIgual As System.Windows.Forms.Button
    Friend WithEvents btnSuma As System.Windows.Forms.Button
    Friend WithEvents btnMenos As System.Windows.Forms.Button
    Friend WithEvents btnPor As System.Windows.Forms.Button
    Friend WithEvents btnDivido As System.Windows.Forms.Button
    Friend WithEvents btnPunto As System.Windows.Forms.Button
    Friend WithEvents btnSigno As System.Windows.Forms.Button
    Friend WithEvents btnRaizCuadrada As System.Windows.Forms.Button
    Friend WithEvents btnInverso As System.Windows.Forms.Button
    Friend WithEvents btnLog As System.Windows.Forms.Button
    Friend WithEvents btnBS As System.Windows.Forms.Button
    Friend WithEvents btnErase As System.Windows.Forms.Button
    Friend WithEvents btnAcumularM As System.Windows.Forms.Button
    Friend WithEvents btnQuitarM As System.Windows.Forms.Button
    Friend WithEvents btnLimpiarM As System.Windows.Forms.Button
    Friend WithEvents btnRecuperarM As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
