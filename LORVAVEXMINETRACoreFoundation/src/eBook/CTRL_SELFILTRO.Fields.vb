Namespace eBook
    Partial Public Class CTRL_SELFILTRO
        ''' <summary>
        ''' Caja con la descripción del campo filtrado.
        ''' </summary>
        Public Function ObtenerCampo() As System.Windows.Forms.TextBox
            Return Me.Label3
        End Function

        ''' <summary>
        ''' Lista con el operador de comparación del filtro.
        ''' </summary>
        Public Function ObtenerCondicion() As System.Windows.Forms.ComboBox
            Return Me.Label1
        End Function
    End Class
End Namespace
