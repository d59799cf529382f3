Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the campaigns.
    ''' </summary>
    Public Class CLS_CampainBAL
        ''' <summary>
        ''' Passed as the book name to NewBookStructure, so this value names the campaigns book.
        ''' </summary>
        Public Const BookName As String = "CRM_Campain"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Field types are written as literals matching eBOOK_FIELD_TYPE.DataBase, so a change
            ' to that constant does not reach this book.
            Return NewBookStructure(AssemblyName, BookName, "Gestión de campañas",
                                    NewField(CLS_CampainInfo.FieldName.Name, "Nombre", "TEXTO", 100),
                                    NewField(CLS_CampainInfo.FieldName.Description, "Descripción", "TEXTO", 255))
        End Function
    End Class
End Namespace
