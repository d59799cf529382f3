Namespace eBOOK.DataLayer
    Partial Public Class CLS_BookVirtual
        ''' <summary>
        ''' Loads nothing, so Book, KeyCols, ColConf and FieldConfigurations stay Nothing until the
        ''' caller assigns them.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Namespace
