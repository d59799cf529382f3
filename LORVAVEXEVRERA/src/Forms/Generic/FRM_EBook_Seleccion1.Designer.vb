Namespace Forms.Generic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FRM_EBook_Seleccion1
    Inherits System.Windows.Forms.Form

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

    Protected WithEvents lblTitulo As System.Windows.Forms.Label
    Protected WithEvents lsbOpciones As System.Windows.Forms.ListBox
    Protected WithEvents grpBotones As System.Windows.Forms.GroupBox
    Protected WithEvents btnCancelar As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.lsbOpciones = New System.Windows.Forms.ListBox()
        Me.grpBotones = New System.Windows.Forms.GroupBox()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.grpBotones.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(0, 0)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(774, 32)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lsbOpciones
        '
        Me.lsbOpciones.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsbOpciones.Location = New System.Drawing.Point(0, 32)
        Me.lsbOpciones.Name = "lsbOpciones"
        Me.lsbOpciones.Size = New System.Drawing.Size(774, 456)
        Me.lsbOpciones.TabIndex = 1
        '
        'grpBotones
        '
        Me.grpBotones.Controls.Add(Me.btnCancelar)
        Me.grpBotones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpBotones.Location = New System.Drawing.Point(0, 488)
        Me.grpBotones.Name = "grpBotones"
        Me.grpBotones.Size = New System.Drawing.Size(774, 56)
        Me.grpBotones.TabIndex = 2
        Me.grpBotones.TabStop = False
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelar.Location = New System.Drawing.Point(648, 16)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(104, 32)
        Me.btnCancelar.TabIndex = 0
        Me.btnCancelar.Text = "Cancelar"
        '
        'FRM_EBook_Seleccion1
        '
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.lsbOpciones)
        Me.Controls.Add(Me.grpBotones)
        Me.Controls.Add(Me.lblTitulo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_EBook_Seleccion1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.grpBotones.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
