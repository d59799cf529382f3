Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' The signature a signer group put on a document in one step of a signing cycle.
''' </summary>
Public Class CLS_FirmaDelDocumentoInfo
    Public Property Id As Integer
    Public Property Ciclo As Integer
    Public Property DocId As Integer
    Public Property DocumentoBookId As Integer
    Public Property GrupoFirmante As Integer
    Public Property GrupoOrden As Integer
    Public Property Iniciales As String = String.Empty
    Public Property FirmaEncriptada As String = String.Empty
    Public Property FechaFirmado As Date
    Public Property Devuelto As Boolean
    Public Property FechaDevolucion As Date
    Public Property Cancelada As Integer
    Public Property FechaCancelacion As Date
End Class
End Namespace
