Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_MENSAJES
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents pnlPrincipal As System.Windows.Forms.Panel
    Friend WithEvents pnlNavegador As System.Windows.Forms.Panel
    Friend WithEvents picIcono As System.Windows.Forms.PictureBox
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents pnlBotones As System.Windows.Forms.Panel
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdTransfer As System.Windows.Forms.Button
    Friend WithEvents cmdBorrar As System.Windows.Forms.Button
    Friend WithEvents cmdEscribir As System.Windows.Forms.Button
    Friend WithEvents cmdRegresar As System.Windows.Forms.Button
    Friend WithEvents pnlMensaje As System.Windows.Forms.Panel
    Friend WithEvents chkConfirmation As System.Windows.Forms.CheckBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents TxtOrigen As System.Windows.Forms.TextBox
    Friend WithEvents lblOrigen As System.Windows.Forms.Label
    Friend WithEvents TxtDe As System.Windows.Forms.TextBox
    Friend WithEvents lblPara As System.Windows.Forms.Label
    Friend WithEvents txtBuscar As System.Windows.Forms.TextBox
    Friend WithEvents txtPara As System.Windows.Forms.TextBox
    Friend WithEvents lblDe As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents chkSend As System.Windows.Forms.CheckBox
    Friend WithEvents lblAyuda As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlPrincipal = New System.Windows.Forms.Panel()
        Me.lblAyuda = New System.Windows.Forms.Label()
        Me.pnlNavegador = New System.Windows.Forms.Panel()
        Me.picIcono = New System.Windows.Forms.PictureBox()
        Me.cmdAnterior = New System.Windows.Forms.Button()
        Me.cmdSiguiente = New System.Windows.Forms.Button()
        Me.pnlBotones = New System.Windows.Forms.Panel()
        Me.cmdNuevo = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdTransfer = New System.Windows.Forms.Button()
        Me.cmdBorrar = New System.Windows.Forms.Button()
        Me.cmdEscribir = New System.Windows.Forms.Button()
        Me.cmdRegresar = New System.Windows.Forms.Button()
        Me.pnlMensaje = New System.Windows.Forms.Panel()
        Me.chkSend = New System.Windows.Forms.CheckBox()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.chkConfirmation = New System.Windows.Forms.CheckBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.TxtOrigen = New System.Windows.Forms.TextBox()
        Me.lblOrigen = New System.Windows.Forms.Label()
        Me.TxtDe = New System.Windows.Forms.TextBox()
        Me.lblPara = New System.Windows.Forms.Label()
        Me.txtBuscar = New System.Windows.Forms.TextBox()
        Me.txtPara = New System.Windows.Forms.TextBox()
        Me.lblDe = New System.Windows.Forms.Label()
        Me.pnlPrincipal.SuspendLayout()
        Me.pnlNavegador.SuspendLayout()
        Me.pnlBotones.SuspendLayout()
        Me.pnlMensaje.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPrincipal
        '
        Me.pnlPrincipal.Controls.Add(Me.lblAyuda)
        Me.pnlPrincipal.Controls.Add(Me.pnlNavegador)
        Me.pnlPrincipal.Controls.Add(Me.pnlBotones)
        Me.pnlPrincipal.Controls.Add(Me.pnlMensaje)
        Me.pnlPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrincipal.Location = New System.Drawing.Point(0, 0)
        Me.pnlPrincipal.Name = "KHJMGOHGDX567e454dfwe45yjhjfrhtr"
        Me.pnlPrincipal.Size = New System.Drawing.Size(640, 300)
        Me.pnlPrincipal.TabIndex = 0
        '
        'lblAyuda
        '
        Me.lblAyuda.Location = New System.Drawing.Point(88, 279)
        Me.lblAyuda.Name = "KHJMGOHGDX567e454dfwe45yjhrth"
        Me.lblAyuda.Size = New System.Drawing.Size(464, 16)
        Me.lblAyuda.TabIndex = 9
        Me.lblAyuda.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlNavegador
        '
        Me.pnlNavegador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlNavegador.Controls.Add(Me.picIcono)
        Me.pnlNavegador.Controls.Add(Me.cmdAnterior)
        Me.pnlNavegador.Controls.Add(Me.cmdSiguiente)
        Me.pnlNavegador.Location = New System.Drawing.Point(0, 232)
        Me.pnlNavegador.Name = "KHJMGOHGDX567e454dfwe45yjhresrtgred"
        Me.pnlNavegador.Size = New System.Drawing.Size(136, 40)
        Me.pnlNavegador.TabIndex = 8
        '
        'picIcono
        '
        Me.picIcono.Location = New System.Drawing.Point(5, 3)
        Me.picIcono.Name = "KHJMGOHGDX567e454dfwe45wsgftrjy"
        Me.picIcono.Size = New System.Drawing.Size(32, 32)
        Me.picIcono.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picIcono.TabIndex = 2
        Me.picIcono.TabStop = False
        '
        'cmdAnterior
        '
        Me.cmdAnterior.Location = New System.Drawing.Point(40, 8)
        Me.cmdAnterior.Name = "KHJMGOHGDX567e454dfwe45ytjujyt"
        Me.cmdAnterior.Size = New System.Drawing.Size(40, 24)
        Me.cmdAnterior.TabIndex = 1
        Me.cmdAnterior.Text = "F4"
        '
        'cmdSiguiente
        '
        Me.cmdSiguiente.Location = New System.Drawing.Point(88, 8)
        Me.cmdSiguiente.Name = "KHJMGOHGDX567e454dfwe45wsrhftg"
        Me.cmdSiguiente.Size = New System.Drawing.Size(40, 24)
        Me.cmdSiguiente.TabIndex = 0
        Me.cmdSiguiente.Text = "Send"
        '
        'pnlBotones
        '
        Me.pnlBotones.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBotones.Controls.Add(Me.cmdNuevo)
        Me.pnlBotones.Controls.Add(Me.cmdCancelar)
        Me.pnlBotones.Controls.Add(Me.cmdTransfer)
        Me.pnlBotones.Controls.Add(Me.cmdBorrar)
        Me.pnlBotones.Controls.Add(Me.cmdEscribir)
        Me.pnlBotones.Controls.Add(Me.cmdRegresar)
        Me.pnlBotones.Location = New System.Drawing.Point(144, 232)
        Me.pnlBotones.Name = "KHJMGOHGDX567e454dfwe45ytjg56hdgdfs"
        Me.pnlBotones.Size = New System.Drawing.Size(496, 40)
        Me.pnlBotones.TabIndex = 7
        '
        'cmdNuevo
        '
        Me.cmdNuevo.Location = New System.Drawing.Point(408, 8)
        Me.cmdNuevo.Name = "KHJMGOHGDX567e454dfwe45wsfgdfg"
        Me.cmdNuevo.Size = New System.Drawing.Size(80, 24)
        Me.cmdNuevo.TabIndex = 16
        Me.cmdNuevo.Text = "Nuevo"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Location = New System.Drawing.Point(328, 8)
        Me.cmdCancelar.Name = "KHJMGOHGDX567e454dfwe45wsfadgds"
        Me.cmdCancelar.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancelar.TabIndex = 15
        Me.cmdCancelar.Text = "Borrar"
        '
        'cmdTransfer
        '
        Me.cmdTransfer.Location = New System.Drawing.Point(248, 8)
        Me.cmdTransfer.Name = "KHJMGOHGDX567e454dfwe45wsfdsfws"
        Me.cmdTransfer.Size = New System.Drawing.Size(80, 24)
        Me.cmdTransfer.TabIndex = 14
        Me.cmdTransfer.Text = "Siguiente"
        '
        'cmdBorrar
        '
        Me.cmdBorrar.Location = New System.Drawing.Point(168, 8)
        Me.cmdBorrar.Name = "KHJMGOHGDX567e454dfwe45ksgwsgs"
        Me.cmdBorrar.Size = New System.Drawing.Size(80, 24)
        Me.cmdBorrar.TabIndex = 13
        Me.cmdBorrar.Text = "Anterior"
        '
        'cmdEscribir
        '
        Me.cmdEscribir.Location = New System.Drawing.Point(88, 8)
        Me.cmdEscribir.Name = "KHJMGOHGDX567e454dfwe45ksdgsh"
        Me.cmdEscribir.Size = New System.Drawing.Size(80, 24)
        Me.cmdEscribir.TabIndex = 12
        Me.cmdEscribir.Text = "Escribir"
        '
        'cmdRegresar
        '
        Me.cmdRegresar.Location = New System.Drawing.Point(8, 8)
        Me.cmdRegresar.Name = "KHJMGOHGDX567e454dfwe45ytjjjyth"
        Me.cmdRegresar.Size = New System.Drawing.Size(80, 24)
        Me.cmdRegresar.TabIndex = 11
        Me.cmdRegresar.Text = "Regresar"
        '
        'pnlMensaje
        '
        Me.pnlMensaje.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMensaje.Controls.Add(Me.chkSend)
        Me.pnlMensaje.Controls.Add(Me.txtBody)
        Me.pnlMensaje.Controls.Add(Me.chkConfirmation)
        Me.pnlMensaje.Controls.Add(Me.lblDate)
        Me.pnlMensaje.Controls.Add(Me.TxtOrigen)
        Me.pnlMensaje.Controls.Add(Me.lblOrigen)
        Me.pnlMensaje.Controls.Add(Me.TxtDe)
        Me.pnlMensaje.Controls.Add(Me.lblPara)
        Me.pnlMensaje.Controls.Add(Me.txtBuscar)
        Me.pnlMensaje.Controls.Add(Me.txtPara)
        Me.pnlMensaje.Controls.Add(Me.lblDe)
        Me.pnlMensaje.Location = New System.Drawing.Point(0, 0)
        Me.pnlMensaje.Name = "KHJMGOHGDX567e454dfwe45ksefses"
        Me.pnlMensaje.Size = New System.Drawing.Size(640, 224)
        Me.pnlMensaje.TabIndex = 6
        '
        'chkSend
        '
        Me.chkSend.Location = New System.Drawing.Point(400, 60)
        Me.chkSend.Name = "KHJMGOHGDX567e454dfwe45wsertf"
        Me.chkSend.Size = New System.Drawing.Size(216, 16)
        Me.chkSend.TabIndex = 6
        Me.chkSend.Text = "Enviar correo en base a preferencias"
        '
        'txtBody
        '
        Me.txtBody.AcceptsReturn = True
        Me.txtBody.Location = New System.Drawing.Point(16, 104)
        Me.txtBody.MaxLength = 500
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "KHJMGOHGDX567e454dfwe45ksgergs"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(608, 112)
        Me.txtBody.TabIndex = 7
        Me.txtBody.Text = ""
        '
        'chkConfirmation
        '
        Me.chkConfirmation.Location = New System.Drawing.Point(400, 38)
        Me.chkConfirmation.Name = "KHJMGOHGDX567e454dfwe45yjhtyjnftfg"
        Me.chkConfirmation.Size = New System.Drawing.Size(224, 16)
        Me.chkConfirmation.TabIndex = 5
        Me.chkConfirmation.Text = "Es necesario una confirmacion de lectura"
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(100, 82)
        Me.lblDate.Name = "KHJMGOHGDX567e454dfwe45dsfhfdgdgf"
        Me.lblDate.Size = New System.Drawing.Size(224, 16)
        Me.lblDate.TabIndex = 12
        Me.lblDate.Text = "Lunes 18 de Noviembre del 2008"
        '
        'TxtOrigen
        '
        Me.TxtOrigen.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtOrigen.Location = New System.Drawing.Point(100, 54)
        Me.TxtOrigen.Name = "KHJMGOHGDX567e454dfwe45mfgsfgdfgfdgsfgh"
        Me.TxtOrigen.Size = New System.Drawing.Size(248, 21)
        Me.TxtOrigen.TabIndex = 4
        Me.TxtOrigen.TabStop = False
        Me.TxtOrigen.Text = ""
        '
        'lblOrigen
        '
        Me.lblOrigen.AutoSize = True
        Me.lblOrigen.Location = New System.Drawing.Point(34, 56)
        Me.lblOrigen.Name = "KHJMGOHGDX567e454dfwe45dgdgbds"
        Me.lblOrigen.Size = New System.Drawing.Size(59, 17)
        Me.lblOrigen.TabIndex = 5
        Me.lblOrigen.Text = "Origen :"
        '
        'TxtDe
        '
        Me.TxtDe.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TxtDe.Location = New System.Drawing.Point(400, 2)
        Me.TxtDe.Name = "KHJMGOHGDX567e454dfwe45fdgsfgd"
        Me.TxtDe.Size = New System.Drawing.Size(224, 21)
        Me.TxtDe.TabIndex = 3
        Me.TxtDe.Text = ""
        '
        'lblPara
        '
        Me.lblPara.AutoSize = True
        Me.lblPara.Location = New System.Drawing.Point(368, 2)
        Me.lblPara.Name = "KHJMGOHGDX567e454dfwe45khjkghfs"
        Me.lblPara.Size = New System.Drawing.Size(28, 17)
        Me.lblPara.TabIndex = 3
        Me.lblPara.Text = "Para"
        '
        'txtBuscar
        '
        Me.txtBuscar.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtBuscar.Location = New System.Drawing.Point(40, 24)
        Me.txtBuscar.Name = "KHJMGOHGDX567e454dfwe45ksgjsdfs"
        Me.txtBuscar.Size = New System.Drawing.Size(308, 21)
        Me.txtBuscar.TabIndex = 2
        Me.txtBuscar.Text = ""
        '
        'txtPara
        '
        Me.txtPara.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtPara.Location = New System.Drawing.Point(40, 1)
        Me.txtPara.Name = "KHJMGOHGDX567e454dfwe45jfshrthr"
        Me.txtPara.Size = New System.Drawing.Size(308, 21)
        Me.txtPara.TabIndex = 1
        Me.txtPara.Text = ""
        '
        'lblDe
        '
        Me.lblDe.AutoSize = True
        Me.lblDe.Location = New System.Drawing.Point(16, 3)
        Me.lblDe.Name = "KHJMGOHGDX567e454dfwe45dfhdthf"
        Me.lblDe.Size = New System.Drawing.Size(21, 17)
        Me.lblDe.TabIndex = 0
        Me.lblDe.Text = "De"
        '
        'CTRL_MENSAJES
        '
        Me.Controls.Add(Me.pnlPrincipal)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "KHJMGOHGDX567e454dfwe45ytjhrrh"
        Me.Size = New System.Drawing.Size(640, 300)
        Me.pnlPrincipal.ResumeLayout(False)
        Me.pnlNavegador.ResumeLayout(False)
        Me.pnlBotones.ResumeLayout(False)
        Me.pnlMensaje.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
