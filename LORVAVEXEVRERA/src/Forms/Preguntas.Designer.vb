Imports System.ComponentModel
Namespace Forms
Partial Class Preguntas
    Inherits System.Windows.Forms.Form

    'Base class desarrolla el metodo Dispose para limpiar la lista
    'de componentes.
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

    Friend WithEvents gbBuscarPreguntas As System.Windows.Forms.GroupBox
    Friend WithEvents bListaActivaBuscarPreguntas As System.Windows.Forms.Button
    Friend WithEvents bListaTotalBuscarPreguntas As System.Windows.Forms.Button
    Friend WithEvents bNuevaPreguntaBuscarPreguntas As System.Windows.Forms.Button
    Friend WithEvents gbAccionesListaPreguntas As System.Windows.Forms.GroupBox
    Friend WithEvents dgListaPreguntas As System.Windows.Forms.DataGrid
    Friend WithEvents gbBotonesOpcionListaPre As System.Windows.Forms.GroupBox
    Friend WithEvents bListaPreguntasSalir As System.Windows.Forms.Button
    Friend WithEvents bVisualizarListaPreguntas As System.Windows.Forms.Button
    Friend WithEvents bSalirBuscarPreguntas As System.Windows.Forms.Button
    Friend WithEvents bAyudaListaPreguntas As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Preguntas))
        Me.gbBuscarPreguntas = New System.Windows.Forms.GroupBox
        Me.bAyudaListaPreguntas = New System.Windows.Forms.Button
        Me.bSalirBuscarPreguntas = New System.Windows.Forms.Button
        Me.bListaActivaBuscarPreguntas = New System.Windows.Forms.Button
        Me.bListaTotalBuscarPreguntas = New System.Windows.Forms.Button
        Me.bNuevaPreguntaBuscarPreguntas = New System.Windows.Forms.Button
        Me.gbAccionesListaPreguntas = New System.Windows.Forms.GroupBox
        Me.dgListaPreguntas = New System.Windows.Forms.DataGrid
        Me.gbBotonesOpcionListaPre = New System.Windows.Forms.GroupBox
        Me.bListaPreguntasSalir = New System.Windows.Forms.Button
        Me.bVisualizarListaPreguntas = New System.Windows.Forms.Button
        Me.gbBuscarPreguntas.SuspendLayout()
        Me.gbAccionesListaPreguntas.SuspendLayout()
        CType(Me.dgListaPreguntas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbBotonesOpcionListaPre.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbBuscarPreguntas
        '
        Me.gbBuscarPreguntas.Controls.Add(Me.bAyudaListaPreguntas)
        Me.gbBuscarPreguntas.Controls.Add(Me.bSalirBuscarPreguntas)
        Me.gbBuscarPreguntas.Controls.Add(Me.bListaActivaBuscarPreguntas)
        Me.gbBuscarPreguntas.Controls.Add(Me.bListaTotalBuscarPreguntas)
        Me.gbBuscarPreguntas.Controls.Add(Me.bNuevaPreguntaBuscarPreguntas)
        Me.gbBuscarPreguntas.Location = New System.Drawing.Point(7, 6)
        Me.gbBuscarPreguntas.Name = "gbBuscarPreguntas"
        Me.gbBuscarPreguntas.Size = New System.Drawing.Size(237, 146)
        Me.gbBuscarPreguntas.TabIndex = 0
        Me.gbBuscarPreguntas.TabStop = False
        '
        'bAyudaListaPreguntas
        '
        Me.bAyudaListaPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAyudaListaPreguntas.Location = New System.Drawing.Point(12, 88)
        Me.bAyudaListaPreguntas.Name = "bAyudaListaPreguntas"
        Me.bAyudaListaPreguntas.Size = New System.Drawing.Size(216, 24)
        Me.bAyudaListaPreguntas.TabIndex = 4
        Me.bAyudaListaPreguntas.Text = "Ayuda"
        '
        'bSalirBuscarPreguntas
        '
        Me.bSalirBuscarPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSalirBuscarPreguntas.Location = New System.Drawing.Point(12, 112)
        Me.bSalirBuscarPreguntas.Name = "bSalirBuscarPreguntas"
        Me.bSalirBuscarPreguntas.Size = New System.Drawing.Size(216, 24)
        Me.bSalirBuscarPreguntas.TabIndex = 4
        Me.bSalirBuscarPreguntas.Text = "Salir"
        '
        'bListaActivaBuscarPreguntas
        '
        Me.bListaActivaBuscarPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bListaActivaBuscarPreguntas.Location = New System.Drawing.Point(12, 64)
        Me.bListaActivaBuscarPreguntas.Name = "bListaActivaBuscarPreguntas"
        Me.bListaActivaBuscarPreguntas.Size = New System.Drawing.Size(216, 24)
        Me.bListaActivaBuscarPreguntas.TabIndex = 3
        Me.bListaActivaBuscarPreguntas.Text = "Lista Activa"
        '
        'bListaTotalBuscarPreguntas
        '
        Me.bListaTotalBuscarPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bListaTotalBuscarPreguntas.Location = New System.Drawing.Point(12, 40)
        Me.bListaTotalBuscarPreguntas.Name = "bListaTotalBuscarPreguntas"
        Me.bListaTotalBuscarPreguntas.Size = New System.Drawing.Size(216, 24)
        Me.bListaTotalBuscarPreguntas.TabIndex = 2
        Me.bListaTotalBuscarPreguntas.Text = "Lista Total"
        '
        'bNuevaPreguntaBuscarPreguntas
        '
        Me.bNuevaPreguntaBuscarPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bNuevaPreguntaBuscarPreguntas.Location = New System.Drawing.Point(12, 16)
        Me.bNuevaPreguntaBuscarPreguntas.Name = "bNuevaPreguntaBuscarPreguntas"
        Me.bNuevaPreguntaBuscarPreguntas.Size = New System.Drawing.Size(216, 24)
        Me.bNuevaPreguntaBuscarPreguntas.TabIndex = 1
        Me.bNuevaPreguntaBuscarPreguntas.Text = "Nueva Pregunta"
        '
        'gbAccionesListaPreguntas
        '
        Me.gbAccionesListaPreguntas.Controls.Add(Me.dgListaPreguntas)
        Me.gbAccionesListaPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAccionesListaPreguntas.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.gbAccionesListaPreguntas.Location = New System.Drawing.Point(8, 157)
        Me.gbAccionesListaPreguntas.Name = "gbAccionesListaPreguntas"
        Me.gbAccionesListaPreguntas.Size = New System.Drawing.Size(568, 204)
        Me.gbAccionesListaPreguntas.TabIndex = 1
        Me.gbAccionesListaPreguntas.TabStop = False
        '
        'dgListaPreguntas
        '
        Me.dgListaPreguntas.BackgroundColor = System.Drawing.Color.DarkGray
        Me.dgListaPreguntas.CaptionVisible = False
        Me.dgListaPreguntas.DataMember = ""
        Me.dgListaPreguntas.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgListaPreguntas.Location = New System.Drawing.Point(12, 17)
        Me.dgListaPreguntas.Name = "dgListaPreguntas"
        Me.dgListaPreguntas.ReadOnly = True
        Me.dgListaPreguntas.RowHeadersVisible = False
        Me.dgListaPreguntas.Size = New System.Drawing.Size(544, 176)
        Me.dgListaPreguntas.TabIndex = 1
        '
        'gbBotonesOpcionListaPre
        '
        Me.gbBotonesOpcionListaPre.Controls.Add(Me.bListaPreguntasSalir)
        Me.gbBotonesOpcionListaPre.Controls.Add(Me.bVisualizarListaPreguntas)
        Me.gbBotonesOpcionListaPre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.gbBotonesOpcionListaPre.Location = New System.Drawing.Point(376, 361)
        Me.gbBotonesOpcionListaPre.Name = "gbBotonesOpcionListaPre"
        Me.gbBotonesOpcionListaPre.Size = New System.Drawing.Size(200, 44)
        Me.gbBotonesOpcionListaPre.TabIndex = 0
        Me.gbBotonesOpcionListaPre.TabStop = False
        '
        'bListaPreguntasSalir
        '
        Me.bListaPreguntasSalir.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bListaPreguntasSalir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bListaPreguntasSalir.Location = New System.Drawing.Point(104, 12)
        Me.bListaPreguntasSalir.Name = "bListaPreguntasSalir"
        Me.bListaPreguntasSalir.Size = New System.Drawing.Size(88, 24)
        Me.bListaPreguntasSalir.TabIndex = 1
        Me.bListaPreguntasSalir.Text = "Regresar"
        '
        'bVisualizarListaPreguntas
        '
        Me.bVisualizarListaPreguntas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bVisualizarListaPreguntas.Location = New System.Drawing.Point(8, 12)
        Me.bVisualizarListaPreguntas.Name = "bVisualizarListaPreguntas"
        Me.bVisualizarListaPreguntas.Size = New System.Drawing.Size(88, 24)
        Me.bVisualizarListaPreguntas.TabIndex = 0
        Me.bVisualizarListaPreguntas.Text = "Visualizar"
        '
        'Preguntas
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 406)
        Me.Controls.Add(Me.gbAccionesListaPreguntas)
        Me.Controls.Add(Me.gbBuscarPreguntas)
        Me.Controls.Add(Me.gbBotonesOpcionListaPre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Preguntas"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preguntas"
        Me.gbBuscarPreguntas.ResumeLayout(False)
        Me.gbAccionesListaPreguntas.ResumeLayout(False)
        CType(Me.dgListaPreguntas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbBotonesOpcionListaPre.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
