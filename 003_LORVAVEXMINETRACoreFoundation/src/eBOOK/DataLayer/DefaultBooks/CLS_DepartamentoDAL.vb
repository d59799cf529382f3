Namespace eBook.DataLayer.DefaultBooks
Public Class CLS_DepartamentoDAL
End Class
End Namespace
