Namespace eBook
Partial Class CTRL_PNLFILTROS
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.ck Is Nothing) Then
                Me.ck.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private ck As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Public WithEvents pnlAreaTrabajo As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlAreaTrabajo = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        Me.pnlAreaTrabajo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaTrabajo.Location = New System.Drawing.Point(0, 0)
        Me.pnlAreaTrabajo.Name = "pnlAreaTrabajo"
        Me.pnlAreaTrabajo.Size = New System.Drawing.Size(232, 56)
        Me.pnlAreaTrabajo.TabIndex = 0
        Me.Controls.Add(Me.pnlAreaTrabajo)
        Me.Name = "CTRL_PNLFILTROS"
        Me.Size = New System.Drawing.Size(232, 56)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
