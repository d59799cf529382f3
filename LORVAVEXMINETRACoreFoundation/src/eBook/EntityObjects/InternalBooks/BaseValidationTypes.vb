Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Field types (template field types) the program-parameter and project-variable books give
    ''' their fields.
    ''' </summary>
    Public NotInheritable Class BaseValidationTypes
        Public Const CADENA As String = "TEXTO"
        Public Const TEXTO As String = "TEXTO"
        Public Const ENTERO As String = "NUMERO"
        Public Const ENTERO_MEDIO As String = "NUMERO"
    End Class
End Namespace
