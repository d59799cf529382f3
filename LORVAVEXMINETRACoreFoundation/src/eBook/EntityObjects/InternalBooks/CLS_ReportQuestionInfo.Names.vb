Namespace eBook.EntityObjects
    ' Values the books give the questions (filters) of their reports.
    Partial Public Class CLS_ReportQuestionInfo
        ''' <summary>Comparison of a question (CompareOperator).</summary>
        Public NotInheritable Class eCompareOperator
            Public Const cEqual As String = "="
        End Class

        ''' <summary>How the question asks for its value (FieldType).</summary>
        Public NotInheritable Class eFieldType
            Public Const eList As String = "LISTA"
            Public Const eLookupText As String = "TEXTO"
        End Class
    End Class
End Namespace
