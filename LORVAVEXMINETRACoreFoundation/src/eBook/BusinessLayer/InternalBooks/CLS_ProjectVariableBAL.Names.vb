Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_ProjectVariableBAL
        ''' <summary>Program and variable under which the accounting month of a book is kept.</summary>
        Private Const STR_ACCOUNTING_PROGRAM_NAME As String = "Contabilidad"
        Private Const STR_CONFIG_MONTHYEAR As String = "CONFIG_MONTH"
    End Class
End Namespace
