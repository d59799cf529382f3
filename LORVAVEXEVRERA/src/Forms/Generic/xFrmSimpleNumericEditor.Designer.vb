Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class xFrmSimpleNumericEditor
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CancelButtonSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OKButtonSimpleButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents LabelControl As DevExpress.XtraEditors.LabelControl
    Public WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Public WithEvents EditorSpinEdit As DevExpress.XtraEditors.SpinEdit

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFrmSimpleNumericEditor))
        Me.LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.CancelButtonSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection()
        Me.OKButtonSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.EditorSpinEdit = New DevExpress.XtraEditors.SpinEdit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EditorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl
        '
        Me.LabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl.Location = New System.Drawing.Point(20, 85)
        Me.LabelControl.Name = "LabelControl"
        Me.LabelControl.Size = New System.Drawing.Size(78, 19)
        Me.LabelControl.TabIndex = 19
        Me.LabelControl.Text = "Parametro"
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionsLabelControl.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(283, 61)
        Me.InstructionsLabelControl.TabIndex = 16
        Me.InstructionsLabelControl.Text = "Instrucciones"
        '
        'CancelButtonSimpleButton
        '
        Me.CancelButtonSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButtonSimpleButton.ImageIndex = 1
        Me.CancelButtonSimpleButton.ImageList = Me.ImageCollection1
        Me.CancelButtonSimpleButton.Location = New System.Drawing.Point(200, 124)
        Me.CancelButtonSimpleButton.Name = "CancelButtonSimpleButton"
        Me.CancelButtonSimpleButton.Size = New System.Drawing.Size(86, 28)
        Me.CancelButtonSimpleButton.TabIndex = 18
        Me.CancelButtonSimpleButton.Text = "Cancelar"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Apply_16x16.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Cancel_16x16.png")
        '
        'OKButtonSimpleButton
        '
        Me.OKButtonSimpleButton.ImageIndex = 0
        Me.OKButtonSimpleButton.ImageList = Me.ImageCollection1
        Me.OKButtonSimpleButton.Location = New System.Drawing.Point(108, 124)
        Me.OKButtonSimpleButton.Name = "OKButtonSimpleButton"
        Me.OKButtonSimpleButton.Size = New System.Drawing.Size(86, 28)
        Me.OKButtonSimpleButton.TabIndex = 17
        Me.OKButtonSimpleButton.Text = "Aceptar"
        '
        'EditorSpinEdit
        '
        Me.EditorSpinEdit.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.EditorSpinEdit.Location = New System.Drawing.Point(108, 85)
        Me.EditorSpinEdit.Name = "EditorSpinEdit"
        Me.EditorSpinEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.EditorSpinEdit.Size = New System.Drawing.Size(178, 20)
        Me.EditorSpinEdit.TabIndex = 20
        '
        'xFrmSimpleNumericEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 170)
        Me.Controls.Add(Me.EditorSpinEdit)
        Me.Controls.Add(Me.LabelControl)
        Me.Controls.Add(Me.InstructionsLabelControl)
        Me.Controls.Add(Me.CancelButtonSimpleButton)
        Me.Controls.Add(Me.OKButtonSimpleButton)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFrmSimpleNumericEditor"
        Me.Text = "Parámetro entrada"
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EditorSpinEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
