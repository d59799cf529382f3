Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xFrmSimpleLookUpSelector
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFrmSimpleLookUpSelector))
        Me.LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.cmdCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.cmdAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.LookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookUpEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl
        '
        Me.LabelControl.Appearance.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl.Appearance.Options.UseFont = True
        Me.LabelControl.Location = New System.Drawing.Point(20, 85)
        Me.LabelControl.Name = "LabelControl"
        Me.LabelControl.Size = New System.Drawing.Size(78, 19)
        Me.LabelControl.TabIndex = 19
        Me.LabelControl.Text = "Elemento:"
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionsLabelControl.Appearance.Options.UseFont = True
        Me.InstructionsLabelControl.Appearance.Options.UseTextOptions = True
        Me.InstructionsLabelControl.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(283, 61)
        Me.InstructionsLabelControl.TabIndex = 16
        Me.InstructionsLabelControl.Text = "Instrucciones para seleccionar elemento."
        '
        'cmdCancelar
        '
        Me.cmdCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancelar.ImageIndex = 1
        Me.cmdCancelar.ImageList = Me.ImageCollection1
        Me.cmdCancelar.Location = New System.Drawing.Point(200, 124)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(86, 28)
        Me.cmdCancelar.TabIndex = 18
        Me.cmdCancelar.Text = "Cancelar"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Aceptar-icon")
        Me.ImageCollection1.Images.SetKeyName(1, "delete-icon")
        '
        'cmdAceptar
        '
        Me.cmdAceptar.ImageIndex = 0
        Me.cmdAceptar.ImageList = Me.ImageCollection1
        Me.cmdAceptar.Location = New System.Drawing.Point(108, 124)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(86, 28)
        Me.cmdAceptar.TabIndex = 17
        Me.cmdAceptar.Text = "Aceptar"
        '
        'LookUpEdit
        '
        Me.LookUpEdit.Location = New System.Drawing.Point(104, 84)
        Me.LookUpEdit.Name = "LookUpEdit"
        Me.LookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookUpEdit.Properties.NullText = "* Nombre de elemento"
        Me.LookUpEdit.Size = New System.Drawing.Size(182, 20)
        Me.LookUpEdit.TabIndex = 20
        '
        'xFrmSimpleLookUpSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 170)
        Me.Controls.Add(Me.LookUpEdit)
        Me.Controls.Add(Me.LabelControl)
        Me.Controls.Add(Me.InstructionsLabelControl)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdAceptar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFrmSimpleLookUpSelector"
        Me.Text = "xFrmSimpleLookUpSelector"
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookUpEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdAceptar As DevExpress.XtraEditors.SimpleButton
    Public WithEvents LabelControl As DevExpress.XtraEditors.LabelControl
    Public WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Public WithEvents LookUpEdit As DevExpress.XtraEditors.LookUpEdit
End Class
End Namespace
