Namespace eBook.DataLayer.DefaultBooks
Public Class CLS_EndUserDAL
End Class
End Namespace
