Namespace eBOOK
    ''' <summary>
    ''' Columnas de las vistas del catálogo de SQL Server.
    ''' </summary>
    Public Class TABLES_COLUMNS
        Public Const TABLE_NAME As String = "table_name"
    End Class
End Namespace
