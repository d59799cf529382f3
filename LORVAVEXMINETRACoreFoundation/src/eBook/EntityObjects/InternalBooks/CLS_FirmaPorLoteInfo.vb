Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A batch of documents signed together in one step of a signing cycle, with its documents in
''' Detalle.
''' </summary>
Public Class CLS_FirmaPorLoteInfo
    Public Property Id As Integer
    Public Property ClaveLote As String = String.Empty
    Public Property DescripcionLote As String = String.Empty
    Public Property FechaFirmado As Date = Now
    Public Property FolioLote As Integer
    Public Property CicloFirmaId As Integer
    Public Property Paso As Integer
    Public Property Detalle As New List(Of CLS_FirmasPorLoteDETInfo)
End Class
End Namespace
