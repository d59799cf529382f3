Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the client status values.
    ''' </summary>
    Public Class CLS_StatusBAL
        ''' <summary>
        ''' Name of the book of client status values, declared here and passed directly to
        ''' NewBookStructure.
        ''' </summary>
        Public Const BookName As String = "CRM_Status"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Has the same three fields, in the same order and with the same lengths (20, 100,
            ' 255), as the market-segment book.
            Return NewBookStructure(AssemblyName, BookName, "Estatus de clientes",
                                    NewField(CLS_StatusInfo.FieldName.Code, "Código", "TEXTO", 20),
                                    NewField(CLS_StatusInfo.FieldName.Name, "Nombre", "TEXTO", 100),
                                    NewField(CLS_StatusInfo.FieldName.Description, "Descripción", "TEXTO", 255))
        End Function
    End Class
End Namespace
