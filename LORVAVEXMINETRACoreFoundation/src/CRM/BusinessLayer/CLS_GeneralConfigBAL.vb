Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.BusinessLayer
    ''' <summary>
    ''' Book of the CRM general settings (next client code, replication to the front office).
    ''' </summary>
    Public Class CLS_GeneralConfigBAL
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return NewBookStructure(AssemblyName, DataLayer.CLS_GeneralConfigDAL.BookName, "Configuración general del CRM",
                                    NewField(DataLayer.CLS_CodeConfigDAL.FieldClientNextCode, "Siguiente código de cliente", "TEXTO", 20),
                                    NewField(DataLayer.CLS_CodeConfigDAL.FieldAllowFrontReplicate, "Replicar al Front", "NUMERO", 4))
        End Function
    End Class
End Namespace
