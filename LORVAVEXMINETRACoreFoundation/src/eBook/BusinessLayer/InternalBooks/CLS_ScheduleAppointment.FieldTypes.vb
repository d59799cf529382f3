Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_ScheduleAppointment
        ''' <summary>
        ''' Maps type names to the stored codes. INTEGER maps to "NUMERO" and CURRENCY maps to
        ''' "DECIMAL", the same codes CLS_SinfCatalogBook.BookFields writes.
        ''' </summary>
        Private NotInheritable Class TEMPLATE_FIELD_TYPE
            Public Const [STRING] As String = "TEXTO"
            Public Const [INTEGER] As String = "NUMERO"
            Public Const [DATE] As String = "FECHA"
            Public Const [BOOLEAN] As String = "BOOLEAN"
            Public Const CURRENCY As String = "DECIMAL"
        End Class
    End Class
End Namespace
