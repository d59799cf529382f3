Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>Departments catalogue.</summary>
    Public Class CLS_DepartamentoBAL
        ''' <summary>Id of the help that lists the departments (code and description), created on first use.</summary>
        Public Function GetHelp_DepartamentoNivel8() As Integer
            Return InternalBooks.CLS_SinfCatalogBook.GetOrCreateHelp(CLS_DepartamentoDAL.BookName, "Departamentos nivel 8", CLS_DepartamentoInfo.FieldNames.CveDepartamento, "Descripcion")
        End Function
    End Class
End Namespace
