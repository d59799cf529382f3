Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the executives of each sales office.
    ''' </summary>
    Public Class CLS_SalesOfficeExecutiveBAL
        ''' <summary>
        ''' Name of the book that pairs sales offices with executives, declared here instead of in a
        ''' data layer class.
        ''' </summary>
        Public Const BookName As String = "CRM_SalesOfficeExecutive"

        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Each record holds two numeric ids of length 4: the office at TabIndex 0 and the
            ' executive at TabIndex 1. The structure declares the fields only and sets no link to
            ' other books.
            Return NewBookStructure(AssemblyName, BookName, "Ejecutivos de venta",
                                    NewField(CLS_SalesOffice_ExecutiveInfo.FieldName.SalesOfficeId, "Oficina de venta", "NUMERO", 4),
                                    NewField(CLS_SalesOffice_ExecutiveInfo.FieldName.ExecutiveId, "Ejecutivo", "NUMERO", 4))
        End Function
    End Class
End Namespace
