Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the sales offices.
    ''' </summary>
    Public Class CLS_SalesOfficeBAL
        ''' <summary>
        ''' Book name of the sales offices, declared in this class and passed straight to
        ''' NewBookStructure.
        ''' </summary>
        Public Const BookName As String = "CRM_SalesOffice"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Only two text fields, Name (100) and Description (255), at TabIndex 0 and 1. Unlike
            ' segments and statuses, this book has no Code field.
            Return NewBookStructure(AssemblyName, BookName, "Oficinas de venta",
                                    NewField(CLS_SalesOfficeInfo.FieldName.Name, "Nombre", "TEXTO", 100),
                                    NewField(CLS_SalesOfficeInfo.FieldName.Description, "Descripción", "TEXTO", 255))
        End Function
    End Class
End Namespace
