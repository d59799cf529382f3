Namespace eBook.BusinessLayer
    Partial Public Class CLS_Book
        ' Columnas fijas de las tablas de encabezado y detalle de los libros (CLS_MAESTRA.sqlEncCreateFields/sqlDetCreateFields).
        Public Const Column_Book_Id As String = "CVE_BLOQ"
        ''' <summary>
        ''' Being Const, these values are copied into each calling assembly at compile time, so a
        ''' change needs the callers rebuilt and does not rename columns in tables that already
        ''' exist.
        ''' </summary>
        Public Const Column_BOOK_HEADER_ID As String = "CVE_ENC"
        Public Const Column_NUM_DOC As String = "NUM_DOC"
        ''' <summary>
        ''' An alias with the same value as Column_NUM_DOC, so code using either name reads and
        ''' writes the same column.
        ''' </summary>
        Public Const Column_BOOK_NUM_DOCUMENT As String = Column_NUM_DOC
        Public Const Column_BOOK_CREATION_DATE As String = "FHA_ALTA"
        Public Const Column_BOOK_CREATED_BY As String = "USUARIO"
        Public Const Column_BOOK_UPDATE_DATE As String = "FHA_CAMBIO"
        Public Const Column_BOOK_UPDATE_BY As String = "ULTIMOUSR"
        Public Const Column_BOOK_CHANGE_STATUS As String = "ACTUALIZADO"
        Public Const Column_Book_ParentBook As String = "BLQPADRE"
        Public Const Column_BOOK_QUERY_COUNT As String = "CONT_ENC"
        Public Const Column_Book_DeleteMark As String = "ELIMINADO"
        Public Const Column_BOOK_DELETE_DATE As String = "FHA_BAJA"
        Public Const Column_BOOK_DELETE_BY As String = "USR_BAJA"
    End Class
End Namespace
