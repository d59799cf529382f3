Namespace eBook.DataLayer.DefaultBooks
Public Class CLS_EndUserSupplierDAL
End Class
End Namespace
