' Holds one detail row of CLS_iCicloFirmaAnticipoInfo, whose Detalle list carries these rows;
' FieldNames gives each property's string key, with Id keyed as Num_Doc.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_iCicloFirmaAnticipoDETInfo
    'Campos 
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Cancelado As String = "Cancelado"
        Public Const IdDocto As String = "IdDocto"
        Public Const BookNumId As String = "BookNumId"
        Public Const FolioSerieAnticipo As String = "FolioSerieAnticipo"
        Public Const Procesado As String = "Procesado"
    End Class
    'Datos Generales
    Public Property Id As Integer
    ''' <summary>
    ''' Cancelado and Procesado are plain Integers, not Booleans, so no value range is enforced
    ''' here.
    ''' </summary>
    Public Property Cancelado As Integer
    Public Property IdDocto As Double
    Public Property BookNumId As Double
    Public Property FolioSerieAnticipo As Double
    Public Property Procesado As Integer
End Class
End Namespace
