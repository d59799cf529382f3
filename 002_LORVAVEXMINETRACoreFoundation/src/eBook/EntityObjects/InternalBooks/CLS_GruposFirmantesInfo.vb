Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_GruposFirmantesInfo
End Class
End Namespace
