Imports System.Windows.Forms

Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CTRL_LISTVIEW_DETAILS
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

    Friend WithEvents lstvDetails As ListView
    
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstvDetails = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lstvDetails
        '
        Me.lstvDetails.AllowColumnReorder = True
        Me.lstvDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstvDetails.FullRowSelect = True
        Me.lstvDetails.Location = New System.Drawing.Point(0, 0)
        Me.lstvDetails.Name = "lstvDetails"
        Me.lstvDetails.Size = New System.Drawing.Size(264, 192)
        Me.lstvDetails.TabIndex = 0
        Me.lstvDetails.View = System.Windows.Forms.View.Details
        '
        'CTRL_LISTVIEW_DETAILS
        '
        Me.Controls.Add(Me.lstvDetails)
        Me.Name = "CTRL_LISTVIEW_DETAILS"
        Me.Size = New System.Drawing.Size(264, 192)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
