Namespace eBook.DataLayer.DefaultBooks
Public Class CLS_SupplierDAO
End Class
End Namespace
