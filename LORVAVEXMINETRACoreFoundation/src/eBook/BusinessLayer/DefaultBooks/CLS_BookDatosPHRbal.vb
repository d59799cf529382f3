Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Yearly financial-statement books of a company, over the template of the sinfEF_financiera book.
    ''' </summary>
    Public Class CLS_BookDatosPHRbal

        ''' <summary>
        ''' Structure of the book of the given kind, company and year (named sinfEF_kind_company_year)
        ''' with the template whose id is TemplateId.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String, ByVal TemplateId As String, ByVal Kind As String, ByVal ClaveEmpresa As String, ByVal Anio As String) As CLS_BookStructure
            Dim Name As String = String.Format("sinfEF_{0}_{1}_{2}", Kind, ClaveEmpresa, Anio)
            Dim Book As New CLS_BookInfo With {.Name = Name, .Description = Name, .HeaderTableName = Name, .ActualFolio = 1, .InitialFolio = 1}
            Return New CLS_BookStructure(AssemblyName, Book, Name, New CLS_Template(CInt(TemplateId)))
        End Function

    End Class
End Namespace
