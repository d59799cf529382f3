Namespace Forms
Partial Class Comment
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    Friend WithEvents LblSubTema_Codigo As System.Windows.Forms.Label
    Friend WithEvents LblSubTema_CodigoTitulo As System.Windows.Forms.Label
    Friend WithEvents LblCriterio_Codigo As System.Windows.Forms.Label
    Friend WithEvents LblCriterio_CodigoTitulo As System.Windows.Forms.Label
    Friend WithEvents LblDescrip_Codigo As System.Windows.Forms.Label
    Friend WithEvents LblDescrip_CodigoTitulo As System.Windows.Forms.Label
    Friend WithEvents LblFolio As System.Windows.Forms.Label
    Friend WithEvents LblFolioTitulo As System.Windows.Forms.Label
    Friend WithEvents lblToDO As System.Windows.Forms.Label
    Friend WithEvents lblToDOTitulo As System.Windows.Forms.Label
    Friend WithEvents lblFecha As System.Windows.Forms.Label
    Friend WithEvents lblFechaTitulo As System.Windows.Forms.Label
    Friend WithEvents TxtComentario As System.Windows.Forms.TextBox
    Friend WithEvents BtnGuardar As System.Windows.Forms.Button
    Friend WithEvents BtnCancelar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblSubTema_Codigo = New System.Windows.Forms.Label
        Me.LblSubTema_CodigoTitulo = New System.Windows.Forms.Label
        Me.LblCriterio_Codigo = New System.Windows.Forms.Label
        Me.LblCriterio_CodigoTitulo = New System.Windows.Forms.Label
        Me.LblDescrip_Codigo = New System.Windows.Forms.Label
        Me.LblDescrip_CodigoTitulo = New System.Windows.Forms.Label
        Me.LblFolio = New System.Windows.Forms.Label
        Me.LblFolioTitulo = New System.Windows.Forms.Label
        Me.lblToDO = New System.Windows.Forms.Label
        Me.lblToDOTitulo = New System.Windows.Forms.Label
        Me.lblFecha = New System.Windows.Forms.Label
        Me.lblFechaTitulo = New System.Windows.Forms.Label
        Me.TxtComentario = New System.Windows.Forms.TextBox
        Me.BtnGuardar = New System.Windows.Forms.Button
        Me.BtnCancelar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblSubTema_CodigoTitulo
        '
        Me.LblSubTema_CodigoTitulo.Location = New System.Drawing.Point(8, 8)
        Me.LblSubTema_CodigoTitulo.Name = "LblSubTema_CodigoTitulo"
        Me.LblSubTema_CodigoTitulo.Size = New System.Drawing.Size(144, 20)
        Me.LblSubTema_CodigoTitulo.Text = "Subtema:"
        '
        'LblSubTema_Codigo
        '
        Me.LblSubTema_Codigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSubTema_Codigo.Location = New System.Drawing.Point(160, 8)
        Me.LblSubTema_Codigo.Name = "LblSubTema_Codigo"
        Me.LblSubTema_Codigo.Size = New System.Drawing.Size(320, 20)
        '
        'LblCriterio_CodigoTitulo
        '
        Me.LblCriterio_CodigoTitulo.Location = New System.Drawing.Point(8, 32)
        Me.LblCriterio_CodigoTitulo.Name = "LblCriterio_CodigoTitulo"
        Me.LblCriterio_CodigoTitulo.Size = New System.Drawing.Size(144, 20)
        Me.LblCriterio_CodigoTitulo.Text = "Pregunta:"
        '
        'LblCriterio_Codigo
        '
        Me.LblCriterio_Codigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblCriterio_Codigo.Location = New System.Drawing.Point(160, 32)
        Me.LblCriterio_Codigo.Name = "LblCriterio_Codigo"
        Me.LblCriterio_Codigo.Size = New System.Drawing.Size(320, 20)
        '
        'LblDescrip_CodigoTitulo
        '
        Me.LblDescrip_CodigoTitulo.Location = New System.Drawing.Point(8, 56)
        Me.LblDescrip_CodigoTitulo.Name = "LblDescrip_CodigoTitulo"
        Me.LblDescrip_CodigoTitulo.Size = New System.Drawing.Size(144, 20)
        Me.LblDescrip_CodigoTitulo.Text = "Observación:"
        '
        'LblDescrip_Codigo
        '
        Me.LblDescrip_Codigo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDescrip_Codigo.Location = New System.Drawing.Point(160, 56)
        Me.LblDescrip_Codigo.Name = "LblDescrip_Codigo"
        Me.LblDescrip_Codigo.Size = New System.Drawing.Size(320, 20)
        '
        'LblFolioTitulo
        '
        Me.LblFolioTitulo.Location = New System.Drawing.Point(8, 80)
        Me.LblFolioTitulo.Name = "LblFolioTitulo"
        Me.LblFolioTitulo.Size = New System.Drawing.Size(144, 20)
        Me.LblFolioTitulo.Text = "Subtema de la respuesta:"
        '
        'LblFolio
        '
        Me.LblFolio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblFolio.Location = New System.Drawing.Point(160, 80)
        Me.LblFolio.Name = "LblFolio"
        Me.LblFolio.Size = New System.Drawing.Size(320, 20)
        '
        'lblToDOTitulo
        '
        Me.lblToDOTitulo.Location = New System.Drawing.Point(8, 104)
        Me.lblToDOTitulo.Name = "lblToDOTitulo"
        Me.lblToDOTitulo.Size = New System.Drawing.Size(144, 20)
        Me.lblToDOTitulo.Text = "Respuesta:"
        '
        'lblToDO
        '
        Me.lblToDO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblToDO.Location = New System.Drawing.Point(160, 104)
        Me.lblToDO.Name = "lblToDO"
        Me.lblToDO.Size = New System.Drawing.Size(320, 20)
        '
        'lblFechaTitulo
        '
        Me.lblFechaTitulo.Location = New System.Drawing.Point(8, 128)
        Me.lblFechaTitulo.Name = "lblFechaTitulo"
        Me.lblFechaTitulo.Size = New System.Drawing.Size(144, 20)
        Me.lblFechaTitulo.Text = "Comentarios:"
        '
        'lblFecha
        '
        Me.lblFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFecha.Location = New System.Drawing.Point(160, 128)
        Me.lblFecha.Name = "lblFecha"
        Me.lblFecha.Size = New System.Drawing.Size(320, 20)
        '
        'TxtComentario
        '
        Me.TxtComentario.Location = New System.Drawing.Point(8, 160)
        Me.TxtComentario.MaxLength = 500
        Me.TxtComentario.Multiline = True
        Me.TxtComentario.Name = "TxtComentario"
        Me.TxtComentario.Size = New System.Drawing.Size(472, 64)
        Me.TxtComentario.TabIndex = 0
        '
        'BtnGuardar
        '
        Me.BtnGuardar.Location = New System.Drawing.Point(304, 232)
        Me.BtnGuardar.Name = "BtnGuardar"
        Me.BtnGuardar.Size = New System.Drawing.Size(84, 24)
        Me.BtnGuardar.TabIndex = 1
        Me.BtnGuardar.Text = "&Guardar"
        '
        'BtnCancelar
        '
        Me.BtnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancelar.Location = New System.Drawing.Point(396, 232)
        Me.BtnCancelar.Name = "BtnCancelar"
        Me.BtnCancelar.Size = New System.Drawing.Size(84, 24)
        Me.BtnCancelar.TabIndex = 2
        Me.BtnCancelar.Text = "&Cancelar"
        '
        'Comment
        '
        Me.CancelButton = Me.BtnCancelar
        Me.ClientSize = New System.Drawing.Size(488, 264)
        Me.Controls.Add(Me.LblSubTema_Codigo)
        Me.Controls.Add(Me.LblSubTema_CodigoTitulo)
        Me.Controls.Add(Me.LblCriterio_Codigo)
        Me.Controls.Add(Me.LblCriterio_CodigoTitulo)
        Me.Controls.Add(Me.LblDescrip_Codigo)
        Me.Controls.Add(Me.LblDescrip_CodigoTitulo)
        Me.Controls.Add(Me.LblFolio)
        Me.Controls.Add(Me.LblFolioTitulo)
        Me.Controls.Add(Me.lblToDO)
        Me.Controls.Add(Me.lblToDOTitulo)
        Me.Controls.Add(Me.lblFecha)
        Me.Controls.Add(Me.lblFechaTitulo)
        Me.Controls.Add(Me.TxtComentario)
        Me.Controls.Add(Me.BtnGuardar)
        Me.Controls.Add(Me.BtnCancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Comment"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Comentario"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
