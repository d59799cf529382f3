Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_SubConjuntosIntegradorBAL
        ''' <summary>
        ''' Uses the same type codes that CLS_SinfCatalogBook.BookFields writes into FieldType.
        ''' </summary>
        Private Const C_FIELD_NUMERIC As String = "NUMERO"
        Private Const C_FIELD_STRING As String = "TEXTO"
    End Class
End Namespace
