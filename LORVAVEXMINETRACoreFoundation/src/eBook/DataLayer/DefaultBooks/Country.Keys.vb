Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    Partial Public Class Country
        ''' <summary>Book of the countries.</summary>
        Public Const TableName As String = BookName
        ''' <summary>Field of a client or worker template that holds the country's key (the country help's field).</summary>
        Public Const TablePrimaryKey As String = CLS_ClientInfo.FieldName.IdPais
        ''' <summary>Field of the worker template that shows the country's name.</summary>
        Public Const ForeignKeyField As String = CLS_ClientInfo.FieldName.Pais
        ''' <summary>Column by which a page of the worker's integrator relates its rows.</summary>
        Public Const ForeignKeyName As String = CLS_ClientInfo.FieldName.Clave
        ''' <summary>Letter of the country option fields.</summary>
        Public Const ForeignKeyKey As String = "A"
    End Class
End Namespace
