Namespace eBook.DataLayer.DefaultBooks
    ''' <summary>Departments catalogue (CLS_DepartamentoInfo).</summary>
    Public Class CLS_DepartamentoDAL
        Public Const BookName As String = "eDepartamento"

        ''' <summary>Binding table of the field of a departments book, as CLS_CuentaContableDAL.GetBindingCuentas.</summary>
        Public Shared Function GetBindingDepartamentos(BookName As String, FieldName As String, FieldDescription As String) As Integer
            Return New CLS_TAB_EST().GetBindingId(BookName, FieldName, FieldDescription)
        End Function
    End Class
End Namespace
