Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CicloDocDevueltoInfo
End Class
End Namespace
