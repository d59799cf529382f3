Namespace Components
    ''' <summary>
    ''' DataGrid that hands Enter to its KeyDown handlers instead of moving to the next row, so a
    ''' form can take Enter as the choice of the current row.
    ''' </summary>
    Public Class DataGridEnterEvent
        Inherits System.Windows.Forms.DataGrid

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            If msg.Msg = &H100 AndAlso keyData = Keys.Enter Then ' WM_KEYDOWN
                OnKeyDown(New KeyEventArgs(keyData))
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function
    End Class
End Namespace
