Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A note (observation) written on a document during its signing cycle.
''' </summary>
Public Class CLS_iCicloFirmaDocNotasInfo
    Public Class FieldNames
        Public Const Id As String = "CVE_ENC"
        Public Const Observaciones As String = "Observaciones"
        Public Const Fecha As String = "Fecha"
        Public Const CicloId As String = "CicloFirmaCuentaId"
        Public Const DocId As String = "iCicloFirmaDocId"
        Public Const Regional As String = "iCicloFirmaDocRegional"
        Public Const EsADM As String = "iCicloFirmaDocEsADM"
        ''' <summary>Delete mark of the book's records (cancelled notes).</summary>
        Public Const Cancelada As String = "ELIMINADO"
    End Class

    Public Property Id As Integer
    Public Property Observaciones As String = String.Empty
    Public Property Fecha As String = String.Empty
    Public Property CicloId As Integer
    Public Property DocId As Integer
    Public Property Regional As Integer
    Public Property EsADM As String = String.Empty
End Class
End Namespace
