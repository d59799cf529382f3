Namespace eBOOK.DataLayer.InternalBooks
    Partial Public Class CLS_FirmasPorLoteDAL
        Public NotInheritable Class Constants
            ''' <summary>
            ''' Despite its name, this is only message text: reading a batch signature needs a
            ''' record.
            ''' </summary>
            Public Const PrimaryKeyNotSupportedException As String = "No se puede leer la firma por lote sin un registro."
        End Class
    End Class
End Namespace
