' Holds one header record with its detail rows in Detalle, a list of
' CLS_iCicloFirmaAnticipoDETInfo; FieldNames gives the string key of each scalar property, with Id
' keyed as Num_Doc, cased unlike the NUM_DOC of the eLayout and user classes, and Detalle has no
' key.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_iCicloFirmaAnticipoInfo
    'Campos 
    Public Class FieldNames
        Public Const Id As String = "Num_Doc"
        Public Const Iniciales As String = "Iniciales"
        Public Const MotivoAnticipo As String = "MotivoAnticipo"
        Public Const FechaAnticipo As String = "FechaAnticipo"
        Public Const CicloId As String = "CicloId"
        Public Const GrupoFirmanteId As String = "GrupoFirmanteId"
        Public Const OrdenPasoOrigen As String = "OrdenPasoOrigen"
        Public Const OrdenPasoDestino As String = "OrdenPasoDestino"
        Public Const ClaveSerie As String = "ClaveSerie"
        Public Const FolioSerie As String = "FolioSerie"
        Public Const DescripcionAnticipo As String = "DescripcionAnticipo"
    End Class
    'Datos Generales
    Public Property Id As Integer
    Public Property Iniciales As String
    Public Property MotivoAnticipo As String
    Public Property FechaAnticipo As Date
    Public Property CicloId As Double
    Public Property GrupoFirmanteId As Double
    Public Property OrdenPasoOrigen As Double
    Public Property OrdenPasoDestino As Double
    Public Property ClaveSerie As String
    Public Property FolioSerie As Double
    Public Property DescripcionAnticipo As String
    'Detalles
    Public Property Detalle As List(Of CLS_iCicloFirmaAnticipoDETInfo)

End Class
End Namespace
