Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the additional pages shown with a client (internal book).
    ''' </summary>
    Public Class CLS_CustomerAdditionalBAL
        ''' <summary>
        ''' Builds the structure of the client additional-pages book. The book name comes from the
        ''' BookName constant of CLS_CustomerAdditionalDAL rather than from a constant declared in
        ''' this class.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' NewBookStructure gives the six fields TabIndex 0 to 5 in the order written here.
            ' BookId, RelationType and ViewId are numeric with length 4; PageName and
            ' RelationFieldName are text of 100, and PageDescription is text of 255.
            Return NewBookStructure(AssemblyName, DataLayer.CLS_CustomerAdditionalDAL.BookName, "Información adicional de clientes",
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.BookId, "Libro", "NUMERO", 4),
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.PageName, "Página", "TEXTO", 100),
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.PageDescription, "Descripción de la página", "TEXTO", 255),
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.RelationType, "Tipo de relación", "NUMERO", 4),
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.RelationFieldName, "Campo de relación", "TEXTO", 100),
                                    NewField(CLS_CustomerAdditionalInfo.FieldName.ViewId, "Vista", "NUMERO", 4))
        End Function
    End Class
End Namespace
