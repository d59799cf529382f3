Namespace Forms
Partial Class Preguntar
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GrpBotones = New System.Windows.Forms.GroupBox()
        Me.BtnCancelar = New System.Windows.Forms.Button()
        Me.BtnEliminar = New System.Windows.Forms.Button()
        Me.BtnGuardar = New System.Windows.Forms.Button()
        Me.GrpRespuesta = New System.Windows.Forms.GroupBox()
        Me.ChkCerrada = New System.Windows.Forms.CheckBox()
        Me.LblCerrada = New System.Windows.Forms.Label()
        Me.LblSubTemaRespuestaDescripcion = New System.Windows.Forms.Label()
        Me.LblRevisorNombre = New System.Windows.Forms.Label()
        Me.TxtComentario = New System.Windows.Forms.TextBox()
        Me.TxtRespuesta = New System.Windows.Forms.TextBox()
        Me.TxtSubTemaRespuesta = New System.Windows.Forms.TextBox()
        Me.TxtIniciales = New System.Windows.Forms.TextBox()
        Me.LblComentario = New System.Windows.Forms.Label()
        Me.LblRespuesta = New System.Windows.Forms.Label()
        Me.LblIniciales = New System.Windows.Forms.Label()
        Me.LblSubTemaRespuesta = New System.Windows.Forms.Label()
        Me.TxtHora = New System.Windows.Forms.TextBox()
        Me.TxtFecha = New System.Windows.Forms.TextBox()
        Me.LblHora = New System.Windows.Forms.Label()
        Me.LblFecha = New System.Windows.Forms.Label()
        Me.GrpPregunta = New System.Windows.Forms.GroupBox()
        Me.RadioButton4N = New System.Windows.Forms.RadioButton()
        Me.RadioButton3N = New System.Windows.Forms.RadioButton()
        Me.RadioButton1N = New System.Windows.Forms.RadioButton()
        Me.RadioButton0N = New System.Windows.Forms.RadioButton()
        Me.LblSubTemaDescripcion = New System.Windows.Forms.Label()
        Me.TxtObservacion = New System.Windows.Forms.TextBox()
        Me.TxtDescripcion = New System.Windows.Forms.TextBox()
        Me.TxtSubTema = New System.Windows.Forms.TextBox()
        Me.LblObservacion = New System.Windows.Forms.Label()
        Me.LblDescripcion = New System.Windows.Forms.Label()
        Me.LblTipoRespuesta = New System.Windows.Forms.Label()
        Me.LblSubTema = New System.Windows.Forms.Label()
        Me.LblFolio = New System.Windows.Forms.Label()
        Me.TxtFolio = New System.Windows.Forms.TextBox()
        Me.LblAyuda = New System.Windows.Forms.Label()
        Me.LblUsuario = New System.Windows.Forms.Label()
        Me.LblUsuarioNombre = New System.Windows.Forms.Label()
        Me.BtnComentarios = New System.Windows.Forms.Button()
        Me.GrpBotones.SuspendLayout()
        Me.GrpRespuesta.SuspendLayout()
        Me.GrpPregunta.SuspendLayout()
        Me.SuspendLayout()
        '
        'GrpBotones
        '
        Me.GrpBotones.Controls.Add(Me.BtnCancelar)
        Me.GrpBotones.Controls.Add(Me.BtnEliminar)
        Me.GrpBotones.Controls.Add(Me.BtnGuardar)
        Me.GrpBotones.Location = New System.Drawing.Point(379, 509)
        Me.GrpBotones.Name = "GrpBotones"
        Me.GrpBotones.Size = New System.Drawing.Size(248, 44)
        Me.GrpBotones.TabIndex = 2
        Me.GrpBotones.TabStop = False
        '
        'BtnCancelar
        '
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCancelar.Location = New System.Drawing.Point(165, 12)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancelar.TabIndex = 2
        Me.BtnCancelar.Text = "Cancelar"
        '
        'BtnEliminar
        '
        Me.BtnEliminar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnEliminar.Location = New System.Drawing.Point(85, 12)
        Me.BtnEliminar.Name = "BtnEliminar"
        Me.BtnEliminar.Size = New System.Drawing.Size(80, 24)
        Me.BtnEliminar.TabIndex = 1
        Me.BtnEliminar.Text = "Eliminar"
        '
        'BtnGuardar
        '
        Me.BtnGuardar.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGuardar.Location = New System.Drawing.Point(5, 12)
        Me.BtnGuardar.Name = "BtnGuardar"
        Me.BtnGuardar.Size = New System.Drawing.Size(80, 24)
        Me.BtnGuardar.TabIndex = 0
        Me.BtnGuardar.Text = "Guardar"
        '
        'GrpRespuesta
        '
        Me.GrpRespuesta.Controls.Add(Me.ChkCerrada)
        Me.GrpRespuesta.Controls.Add(Me.LblCerrada)
        Me.GrpRespuesta.Controls.Add(Me.LblSubTemaRespuestaDescripcion)
        Me.GrpRespuesta.Controls.Add(Me.LblRevisorNombre)
        Me.GrpRespuesta.Controls.Add(Me.TxtComentario)
        Me.GrpRespuesta.Controls.Add(Me.TxtRespuesta)
        Me.GrpRespuesta.Controls.Add(Me.TxtSubTemaRespuesta)
        Me.GrpRespuesta.Controls.Add(Me.TxtIniciales)
        Me.GrpRespuesta.Controls.Add(Me.LblComentario)
        Me.GrpRespuesta.Controls.Add(Me.LblRespuesta)
        Me.GrpRespuesta.Controls.Add(Me.LblIniciales)
        Me.GrpRespuesta.Controls.Add(Me.LblSubTemaRespuesta)
        Me.GrpRespuesta.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpRespuesta.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GrpRespuesta.Location = New System.Drawing.Point(3, 270)
        Me.GrpRespuesta.Name = "GrpRespuesta"
        Me.GrpRespuesta.Size = New System.Drawing.Size(624, 240)
        Me.GrpRespuesta.TabIndex = 0
        Me.GrpRespuesta.TabStop = False
        Me.GrpRespuesta.Text = "Respuesta"
        '
        'ChkCerrada
        '
        Me.ChkCerrada.Location = New System.Drawing.Point(117, 206)
        Me.ChkCerrada.Name = "ChkCerrada"
        Me.ChkCerrada.TabIndex = 21
        '
        'LblCerrada
        '
        Me.LblCerrada.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblCerrada.Location = New System.Drawing.Point(16, 200)
        Me.LblCerrada.Name = "LblCerrada"
        Me.LblCerrada.Size = New System.Drawing.Size(92, 32)
        Me.LblCerrada.TabIndex = 20
        Me.LblCerrada.Text = "Cerrada:"
        '
        'LblSubTemaRespuestaDescripcion
        '
        Me.LblSubTemaRespuestaDescripcion.AutoSize = True
        Me.LblSubTemaRespuestaDescripcion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblSubTemaRespuestaDescripcion.Location = New System.Drawing.Point(208, 56)
        Me.LblSubTemaRespuestaDescripcion.Name = "LblSubTemaRespuestaDescripcion"
        Me.LblSubTemaRespuestaDescripcion.Size = New System.Drawing.Size(11, 17)
        Me.LblSubTemaRespuestaDescripcion.TabIndex = 19
        Me.LblSubTemaRespuestaDescripcion.Text = "-"
        '
        'LblRevisorNombre
        '
        Me.LblRevisorNombre.AutoSize = True
        Me.LblRevisorNombre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblRevisorNombre.Location = New System.Drawing.Point(208, 26)
        Me.LblRevisorNombre.Name = "LblRevisorNombre"
        Me.LblRevisorNombre.Size = New System.Drawing.Size(11, 17)
        Me.LblRevisorNombre.TabIndex = 18
        Me.LblRevisorNombre.Text = "-"
        '
        'TxtComentario
        '
        Me.TxtComentario.Location = New System.Drawing.Point(117, 111)
        Me.TxtComentario.MaxLength = 1000
        Me.TxtComentario.Multiline = True
        Me.TxtComentario.Name = "TxtComentario"
        Me.TxtComentario.Size = New System.Drawing.Size(484, 89)
        Me.TxtComentario.TabIndex = 2
        Me.TxtComentario.Text = ""
        '
        'TxtRespuesta
        '
        Me.TxtRespuesta.Location = New System.Drawing.Point(117, 81)
        Me.TxtRespuesta.Name = "TxtRespuesta"
        Me.TxtRespuesta.Size = New System.Drawing.Size(484, 21)
        Me.TxtRespuesta.TabIndex = 1
        Me.TxtRespuesta.Text = ""
        '
        'TxtSubTemaRespuesta
        '
        Me.TxtSubTemaRespuesta.Location = New System.Drawing.Point(117, 54)
        Me.TxtSubTemaRespuesta.Name = "TxtSubTemaRespuesta"
        Me.TxtSubTemaRespuesta.Size = New System.Drawing.Size(80, 21)
        Me.TxtSubTemaRespuesta.TabIndex = 0
        Me.TxtSubTemaRespuesta.Text = ""
        '
        'TxtIniciales
        '
        Me.TxtIniciales.Location = New System.Drawing.Point(117, 24)
        Me.TxtIniciales.Name = "TxtIniciales"
        Me.TxtIniciales.Size = New System.Drawing.Size(80, 21)
        Me.TxtIniciales.TabIndex = 12
        Me.TxtIniciales.Text = ""
        '
        'LblComentario
        '
        Me.LblComentario.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblComentario.Location = New System.Drawing.Point(12, 109)
        Me.LblComentario.Name = "LblComentario"
        Me.LblComentario.Size = New System.Drawing.Size(92, 20)
        Me.LblComentario.TabIndex = 7
        Me.LblComentario.Text = "Observaciones:"
        '
        'LblRespuesta
        '
        Me.LblRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblRespuesta.Location = New System.Drawing.Point(12, 81)
        Me.LblRespuesta.Name = "LblRespuesta"
        Me.LblRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.LblRespuesta.TabIndex = 6
        Me.LblRespuesta.Text = "DESCRIPCIÓN"
        '
        'LblIniciales
        '
        Me.LblIniciales.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblIniciales.Location = New System.Drawing.Point(12, 25)
        Me.LblIniciales.Name = "LblIniciales"
        Me.LblIniciales.Size = New System.Drawing.Size(91, 20)
        Me.LblIniciales.TabIndex = 5
        Me.LblIniciales.Text = "Revisó:"
        '
        'LblSubTemaRespuesta
        '
        Me.LblSubTemaRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblSubTemaRespuesta.Location = New System.Drawing.Point(12, 53)
        Me.LblSubTemaRespuesta.Name = "LblSubTemaRespuesta"
        Me.LblSubTemaRespuesta.Size = New System.Drawing.Size(92, 20)
        Me.LblSubTemaRespuesta.TabIndex = 4
        Me.LblSubTemaRespuesta.Text = "Sub Tema:"
        '
        'TxtHora
        '
        Me.TxtHora.Location = New System.Drawing.Point(543, 207)
        Me.TxtHora.Name = "TxtHora"
        Me.TxtHora.Size = New System.Drawing.Size(56, 21)
        Me.TxtHora.TabIndex = 15
        Me.TxtHora.Text = ""
        '
        'TxtFecha
        '
        Me.TxtFecha.Location = New System.Drawing.Point(407, 207)
        Me.TxtFecha.Name = "TxtFecha"
        Me.TxtFecha.Size = New System.Drawing.Size(80, 21)
        Me.TxtFecha.TabIndex = 14
        Me.TxtFecha.Text = ""
        '
        'LblHora
        '
        Me.LblHora.AutoSize = True
        Me.LblHora.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblHora.Location = New System.Drawing.Point(504, 209)
        Me.LblHora.Name = "LblHora"
        Me.LblHora.Size = New System.Drawing.Size(33, 17)
        Me.LblHora.TabIndex = 9
        Me.LblHora.Text = "Hora:"
        '
        'LblFecha
        '
        Me.LblFecha.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblFecha.Location = New System.Drawing.Point(359, 207)
        Me.LblFecha.Name = "LblFecha"
        Me.LblFecha.Size = New System.Drawing.Size(46, 20)
        Me.LblFecha.TabIndex = 8
        Me.LblFecha.Text = "Fecha:"
        '
        'GrpPregunta
        '
        Me.GrpPregunta.Controls.Add(Me.RadioButton4N)
        Me.GrpPregunta.Controls.Add(Me.RadioButton3N)
        Me.GrpPregunta.Controls.Add(Me.RadioButton1N)
        Me.GrpPregunta.Controls.Add(Me.RadioButton0N)
        Me.GrpPregunta.Controls.Add(Me.LblSubTemaDescripcion)
        Me.GrpPregunta.Controls.Add(Me.TxtObservacion)
        Me.GrpPregunta.Controls.Add(Me.TxtDescripcion)
        Me.GrpPregunta.Controls.Add(Me.TxtSubTema)
        Me.GrpPregunta.Controls.Add(Me.LblObservacion)
        Me.GrpPregunta.Controls.Add(Me.LblDescripcion)
        Me.GrpPregunta.Controls.Add(Me.LblTipoRespuesta)
        Me.GrpPregunta.Controls.Add(Me.LblSubTema)
        Me.GrpPregunta.Controls.Add(Me.LblFecha)
        Me.GrpPregunta.Controls.Add(Me.LblHora)
        Me.GrpPregunta.Controls.Add(Me.TxtHora)
        Me.GrpPregunta.Controls.Add(Me.TxtFecha)
        Me.GrpPregunta.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrpPregunta.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.GrpPregunta.Location = New System.Drawing.Point(4, 34)
        Me.GrpPregunta.Name = "GrpPregunta"
        Me.GrpPregunta.Size = New System.Drawing.Size(623, 232)
        Me.GrpPregunta.TabIndex = 2
        Me.GrpPregunta.TabStop = False
        Me.GrpPregunta.Text = "Pregunta"
        '
        'RadioButton4N
        '
        Me.RadioButton4N.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton4N.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioButton4N.Location = New System.Drawing.Point(401, 52)
        Me.RadioButton4N.Name = "RadioButton4N"
        Me.RadioButton4N.Size = New System.Drawing.Size(175, 20)
        Me.RadioButton4N.TabIndex = 5
        Me.RadioButton4N.Text = "Caja"
        '
        'RadioButton3N
        '
        Me.RadioButton3N.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton3N.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioButton3N.Location = New System.Drawing.Point(301, 52)
        Me.RadioButton3N.Name = "RadioButton3N"
        Me.RadioButton3N.Size = New System.Drawing.Size(88, 20)
        Me.RadioButton3N.TabIndex = 4
        Me.RadioButton3N.Text = "Fecha"
        '
        'RadioButton1N
        '
        Me.RadioButton1N.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1N.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioButton1N.Location = New System.Drawing.Point(204, 52)
        Me.RadioButton1N.Name = "RadioButton1N"
        Me.RadioButton1N.Size = New System.Drawing.Size(92, 20)
        Me.RadioButton1N.TabIndex = 2
        Me.RadioButton1N.Text = "Si / No"
        '
        'RadioButton0N
        '
        Me.RadioButton0N.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton0N.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadioButton0N.Location = New System.Drawing.Point(120, 52)
        Me.RadioButton0N.Name = "RadioButton0N"
        Me.RadioButton0N.Size = New System.Drawing.Size(76, 20)
        Me.RadioButton0N.TabIndex = 1
        Me.RadioButton0N.Text = "Texto"
        '
        'LblSubTemaDescripcion
        '
        Me.LblSubTemaDescripcion.AutoSize = True
        Me.LblSubTemaDescripcion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LblSubTemaDescripcion.Location = New System.Drawing.Point(208, 24)
        Me.LblSubTemaDescripcion.Name = "LblSubTemaDescripcion"
        Me.LblSubTemaDescripcion.Size = New System.Drawing.Size(11, 17)
        Me.LblSubTemaDescripcion.TabIndex = 17
        Me.LblSubTemaDescripcion.Text = "-"
        '
        'TxtObservacion
        '
        Me.TxtObservacion.Location = New System.Drawing.Point(117, 107)
        Me.TxtObservacion.MaxLength = 1000
        Me.TxtObservacion.Multiline = True
        Me.TxtObservacion.Name = "TxtObservacion"
        Me.TxtObservacion.Size = New System.Drawing.Size(484, 89)
        Me.TxtObservacion.TabIndex = 7
        Me.TxtObservacion.Text = ""
        '
        'TxtDescripcion
        '
        Me.TxtDescripcion.Location = New System.Drawing.Point(117, 79)
        Me.TxtDescripcion.Name = "TxtDescripcion"
        Me.TxtDescripcion.Size = New System.Drawing.Size(484, 21)
        Me.TxtDescripcion.TabIndex = 6
        Me.TxtDescripcion.Text = ""
        '
        'TxtSubTema
        '
        Me.TxtSubTema.Location = New System.Drawing.Point(117, 22)
        Me.TxtSubTema.Name = "TxtSubTema"
        Me.TxtSubTema.Size = New System.Drawing.Size(80, 21)
        Me.TxtSubTema.TabIndex = 0
        Me.TxtSubTema.Text = ""
        '
        'LblObservacion
        '
        Me.LblObservacion.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblObservacion.Location = New System.Drawing.Point(12, 108)
        Me.LblObservacion.Name = "LblObservacion"
        Me.LblObservacion.Size = New System.Drawing.Size(92, 20)
        Me.LblObservacion.TabIndex = 3
        Me.LblObservacion.Text = "Observaciones:"
        '
        'LblDescripcion
        '
        Me.LblDescripcion.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblDescripcion.Location = New System.Drawing.Point(12, 80)
        Me.LblDescripcion.Name = "LblDescripcion"
        Me.LblDescripcion.Size = New System.Drawing.Size(92, 20)
        Me.LblDescripcion.TabIndex = 2
        Me.LblDescripcion.Text = "DESCRIPCIÓN"
        '
        'LblTipoRespuesta
        '
        Me.LblTipoRespuesta.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblTipoRespuesta.Location = New System.Drawing.Point(12, 52)
        Me.LblTipoRespuesta.Name = "LblTipoRespuesta"
        Me.LblTipoRespuesta.Size = New System.Drawing.Size(104, 20)
        Me.LblTipoRespuesta.TabIndex = 1
        Me.LblTipoRespuesta.Text = "Tipo respuesta:"
        '
        'LblSubTema
        '
        Me.LblSubTema.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.LblSubTema.Location = New System.Drawing.Point(12, 24)
        Me.LblSubTema.Name = "LblSubTema"
        Me.LblSubTema.Size = New System.Drawing.Size(92, 20)
        Me.LblSubTema.TabIndex = 0
        Me.LblSubTema.Text = "Sub Tema:"
        '
        'LblFolio
        '
        Me.LblFolio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblFolio.Location = New System.Drawing.Point(18, 12)
        Me.LblFolio.Name = "LblFolio"
        Me.LblFolio.Size = New System.Drawing.Size(44, 20)
        Me.LblFolio.TabIndex = 3
        Me.LblFolio.Text = "Folio:"
        '
        'TxtFolio
        '
        Me.TxtFolio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFolio.Location = New System.Drawing.Point(120, 11)
        Me.TxtFolio.Name = "TxtFolio"
        Me.TxtFolio.Size = New System.Drawing.Size(80, 21)
        Me.TxtFolio.TabIndex = 11
        Me.TxtFolio.Text = ""
        '
        'LblAyuda
        '
        Me.LblAyuda.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblAyuda.Location = New System.Drawing.Point(7, 520)
        Me.LblAyuda.Name = "LblAyuda"
        Me.LblAyuda.Size = New System.Drawing.Size(263, 23)
        Me.LblAyuda.TabIndex = 12
        '
        'LblUsuario
        '
        Me.LblUsuario.AutoSize = True
        Me.LblUsuario.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUsuario.Location = New System.Drawing.Point(244, 12)
        Me.LblUsuario.Name = "LblUsuario"
        Me.LblUsuario.Size = New System.Drawing.Size(80, 17)
        Me.LblUsuario.TabIndex = 13
        Me.LblUsuario.Text = "Elaboró:"
        '
        'LblUsuarioNombre
        '
        Me.LblUsuarioNombre.AutoSize = True
        Me.LblUsuarioNombre.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblUsuarioNombre.Location = New System.Drawing.Point(328, 12)
        Me.LblUsuarioNombre.Name = "LblUsuarioNombre"
        Me.LblUsuarioNombre.Size = New System.Drawing.Size(11, 17)
        Me.LblUsuarioNombre.TabIndex = 14
        Me.LblUsuarioNombre.Text = "-"
        '
        'BtnComentarios
        '
        Me.BtnComentarios.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnComentarios.Location = New System.Drawing.Point(282, 515)
        Me.BtnComentarios.Name = "BtnComentarios"
        Me.BtnComentarios.Size = New System.Drawing.Size(94, 36)
        Me.BtnComentarios.TabIndex = 1
        Me.BtnComentarios.Text = "Comentarios"
        '
        'Preguntar
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(630, 556)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnComentarios)
        Me.Controls.Add(Me.LblUsuarioNombre)
        Me.Controls.Add(Me.LblUsuario)
        Me.Controls.Add(Me.LblAyuda)
        Me.Controls.Add(Me.LblFolio)
        Me.Controls.Add(Me.GrpRespuesta)
        Me.Controls.Add(Me.GrpBotones)
        Me.Controls.Add(Me.GrpPregunta)
        Me.Controls.Add(Me.TxtFolio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "Preguntar"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preguntar"
        Me.GrpBotones.ResumeLayout(False)
        Me.GrpRespuesta.ResumeLayout(False)
        Me.GrpPregunta.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GrpBotones As System.Windows.Forms.GroupBox
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button
    Friend WithEvents BtnEliminar As System.Windows.Forms.Button
    Friend WithEvents BtnGuardar As System.Windows.Forms.Button
    Friend WithEvents GrpRespuesta As System.Windows.Forms.GroupBox
    Friend WithEvents ChkCerrada As System.Windows.Forms.CheckBox
    Friend WithEvents LblCerrada As System.Windows.Forms.Label
    Friend WithEvents LblSubTemaRespuestaDescripcion As System.Windows.Forms.Label
    Friend WithEvents LblRevisorNombre As System.Windows.Forms.Label
    Friend WithEvents TxtComentario As System.Windows.Forms.TextBox
    Friend WithEvents TxtRespuesta As System.Windows.Forms.TextBox
    Friend WithEvents TxtSubTemaRespuesta As System.Windows.Forms.TextBox
    Friend WithEvents TxtIniciales As System.Windows.Forms.TextBox
    Friend WithEvents LblComentario As System.Windows.Forms.Label
    Friend WithEvents LblRespuesta As System.Windows.Forms.Label
    Friend WithEvents LblIniciales As System.Windows.Forms.Label
    Friend WithEvents LblSubTemaRespuesta As System.Windows.Forms.Label
    Friend WithEvents TxtHora As System.Windows.Forms.TextBox
    Friend WithEvents TxtFecha As System.Windows.Forms.TextBox
    Friend WithEvents LblHora As System.Windows.Forms.Label
    Friend WithEvents LblFecha As System.Windows.Forms.Label
    Friend WithEvents GrpPregunta As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4N As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3N As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1N As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton0N As System.Windows.Forms.RadioButton
    Friend WithEvents LblSubTemaDescripcion As System.Windows.Forms.Label
    Friend WithEvents TxtObservacion As System.Windows.Forms.TextBox
    Friend WithEvents TxtDescripcion As System.Windows.Forms.TextBox
    Friend WithEvents TxtSubTema As System.Windows.Forms.TextBox
    Friend WithEvents LblObservacion As System.Windows.Forms.Label
    Friend WithEvents LblDescripcion As System.Windows.Forms.Label
    Friend WithEvents LblTipoRespuesta As System.Windows.Forms.Label
    Friend WithEvents LblSubTema As System.Windows.Forms.Label
    Friend WithEvents LblFolio As System.Windows.Forms.Label
    Friend WithEvents TxtFolio As System.Windows.Forms.TextBox
    Friend WithEvents LblAyuda As System.Windows.Forms.Label
    Friend WithEvents LblUsuario As System.Windows.Forms.Label
    Friend WithEvents LblUsuarioNombre As System.Windows.Forms.Label
    Friend WithEvents BtnComentarios As System.Windows.Forms.Button
End Class
End Namespace
