Namespace eBook
    Partial Class CLS_CamposReservadosxx
        Inherits System.Windows.Forms.UserControl

        'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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

        Public WithEvents lstCamposReservados As ListBox

        'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
        'Se puede modificar usando el Diseñador de Windows Forms.  
        'No lo modifique con el editor de código.
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            lstCamposReservados = New ListBox()
            SuspendLayout()
            ' 
            ' lstCamposReservados
            ' 
            lstCamposReservados.Items.AddRange(New Object() {n.a(1458602261), n.a(1458602251), n.a(1458602296), n.a(1458602286), n.a(1458602463), n.a(1458602516), n.a(1458602446), n.a(1458602494), n.a(1458602472), n.a(1458602394), n.a(1458602424), n.a(1458625759), n.a(1458602379), n.a(1458602412)})
            lstCamposReservados.Location = New Point(8, 8)
            lstCamposReservados.Name = n.a(1458625737)
            lstCamposReservados.Size = New Size(56, 17)
            lstCamposReservados.TabIndex = 49
            ' 
            ' CLS_CamposReservadosxx
            ' 
            Controls.Add(lstCamposReservados)
            Name = n.a(1458625779)
            Size = New Size(72, 32)
            ResumeLayout(False)
        End Sub
    End Class
End Namespace
