Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the daily reports of the company replication to each hotel.
    ''' </summary>
    Public Class CLS_ReplicationReportBAL
        ''' <summary>
        ''' Uses the same BookName constant that CLS_ReplicationReportDAL.FindBy queries, so the
        ''' structure built here and that query name the same book.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' ProcessDate is a date field of length 8 at TabIndex 0. HasError is stored as a
            ' number, and FindBy reads it as true only when it equals 1.
            Return NewBookStructure(AssemblyName, DataLayer.CLS_ReplicationReportDAL.BookName, "Reporte de replicación a hoteles",
                                    NewField(CLS_ReplicationReportInfo.Field_ProcessDate, "Fecha de proceso", "FECHA", 8),
                                    NewField(CLS_ReplicationReportInfo.Field_HotelId, "Hotel", "NUMERO", 4),
                                    NewField(CLS_ReplicationReportInfo.Field_Comment, "Comentario", "TEXTO", 500),
                                    NewField(CLS_ReplicationReportInfo.Field_HasError, "Con error", "NUMERO", 4))
        End Function
    End Class
End Namespace
