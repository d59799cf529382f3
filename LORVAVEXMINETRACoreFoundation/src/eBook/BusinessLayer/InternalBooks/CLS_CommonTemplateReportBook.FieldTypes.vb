Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Field types and sections of the report-header and complementary-control templates.
    ''' </summary>
    Public Module ModReportBookTemplate
        Public NotInheritable Class TemplateFieldType
            Public Const Varchar As String = "TEXTO"
            Public Const Number As String = "NUMERO"
        End Class

        Public NotInheritable Class TemplateSectionType
            Public Const EnumeratedField As Char = "E"c
            Public Const Detail As Char = "D"c
        End Class
    End Module
End Namespace
