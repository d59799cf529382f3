Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_iCicloFirmaDocNotasBAL
        ''' <summary>
        ''' Each constant copies a name from CLS_iCicloFirmaDocNotasInfo.FieldNames, so the business
        ''' code and the entity use one spelling of every column.
        ''' </summary>
        Private Const c_iCicloFirmaDocNotasObservaciones As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.Observaciones
        Private Const c_iCicloFirmaDocNotasFecha As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.Fecha
        ''' <summary>
        ''' The constant name mentions an account, but it holds the CicloId field name and nothing
        ''' else.
        ''' </summary>
        Private Const c_CicloFirmaCuentaId As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.CicloId
        Private Const c_iCicloFirmaDocId As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.DocId
        Private Const c_iCicloFirmaDocRegional As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.Regional
        Private Const c_iCicloFirmaDocEsADM As String = CLS_iCicloFirmaDocNotasInfo.FieldNames.EsADM
    End Class
End Namespace
