Namespace eBook.DataLayer.InternalBooks
Public Class CLS_SubConjuntosIntegradorDAL
End Class
End Namespace
