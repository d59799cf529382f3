Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' One document of a signed batch.
''' </summary>
Public Class CLS_FirmasPorLoteDETInfo
    Public Property IdLote As Integer
    Public Property IdDocumento As Integer
    Public Property Devuelto As Boolean
End Class
End Namespace
