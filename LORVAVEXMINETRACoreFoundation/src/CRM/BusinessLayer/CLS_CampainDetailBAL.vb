Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the companies of each campaign.
    ''' </summary>
    Public Class CLS_CampainDetailBAL
        ''' <summary>
        ''' GetBookStructure builds the campaign companies book under this name.
        ''' </summary>
        Public Const BookName As String = "CRM_CampainDetail"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Campaign and company are NUMERO fields of size 4, the same type and size the states
            ' book gives its country field, rather than TEXTO names.
            Return NewBookStructure(AssemblyName, BookName, "Empresas de las campañas",
                                    NewField(CLS_CampainDetailInfo.FieldName.Campain, "Campaña", "NUMERO", 4),
                                    NewField(CLS_CampainDetailInfo.FieldName.Company, "Empresa", "NUMERO", 4))
        End Function
    End Class
End Namespace
