Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class EndUserSupplier
        ''' <summary>Template field types of the contacts book's fields.</summary>
        Private NotInheritable Class eFieldType
            Public Const E_TEXT_FIELD As String = "TEXTO"
            ''' <summary>Fields filled from a help (their Letter names it).</summary>
            Public Const E_OTHER As String = "TEXTO"
            Public Const E_AUTOINCREMENTABLE_FIELD As String = "NUMERO"
        End Class
    End Class
End Namespace
