Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class xFrmSimpleComboSelector
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xFrmSimpleComboSelector))
        Me.LabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.btnAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.ComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl
        '
        Me.LabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl.Appearance.Options.UseFont = True
        Me.LabelControl.Location = New System.Drawing.Point(20, 85)
        Me.LabelControl.Name = "LabelControl"
        Me.LabelControl.Size = New System.Drawing.Size(78, 19)
        Me.LabelControl.TabIndex = 19
        Me.LabelControl.Text = "Ingrese Id"
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InstructionsLabelControl.Appearance.Options.UseFont = True
        Me.InstructionsLabelControl.Appearance.Options.UseTextOptions = True
        Me.InstructionsLabelControl.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.InstructionsLabelControl.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(12, 12)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(283, 61)
        Me.InstructionsLabelControl.TabIndex = 16
        Me.InstructionsLabelControl.Text = "Please enter the Id that you want to call."
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.ImageIndex = 1
        Me.btnCancelar.ImageList = Me.ImageCollection1
        Me.btnCancelar.Location = New System.Drawing.Point(200, 124)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(86, 28)
        Me.btnCancelar.TabIndex = 18
        Me.btnCancelar.Text = "Cancelar"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Check_24x24.png")
        Me.ImageCollection1.Images.SetKeyName(1, "Remove_24x24.gif")
        '
        'btnAceptar
        '
        Me.btnAceptar.ImageIndex = 0
        Me.btnAceptar.ImageList = Me.ImageCollection1
        Me.btnAceptar.Location = New System.Drawing.Point(108, 124)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(86, 28)
        Me.btnAceptar.TabIndex = 17
        Me.btnAceptar.Text = "Aceptar"
        '
        'ComboBoxEdit
        '
        Me.ComboBoxEdit.Location = New System.Drawing.Point(108, 87)
        Me.ComboBoxEdit.Name = "ComboBoxEdit"
        Me.ComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit.Size = New System.Drawing.Size(178, 20)
        Me.ComboBoxEdit.TabIndex = 20
        '
        'xFrmSimpleComboSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 170)
        Me.Controls.Add(Me.ComboBoxEdit)
        Me.Controls.Add(Me.LabelControl)
        Me.Controls.Add(Me.InstructionsLabelControl)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnAceptar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "xFrmSimpleComboSelector"
        Me.Text = "Please enter the selection"
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAceptar As DevExpress.XtraEditors.SimpleButton
    Public WithEvents LabelControl As DevExpress.XtraEditors.LabelControl
    Public WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Public WithEvents ComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit
End Class
End Namespace
