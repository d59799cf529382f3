Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_CicloDocDescartadoBAL
        ''' <summary>
        ''' Takes its text from the entity's IdDocumento field name, so both always name the same
        ''' column.
        ''' </summary>
        Private Const STR_Id_DocumentoDesc As String = CLS_CicloDocDescartadoInfo.FieldName.IdDocumento
        Private Const STR_DescartadoPor As String = "DescartadoPor"
        ''' <summary>
        ''' The same "NUMERO" type name that the returned-documents fields use.
        ''' </summary>
        Private Const STR_Int64 As String = "NUMERO"
    End Class
End Namespace
