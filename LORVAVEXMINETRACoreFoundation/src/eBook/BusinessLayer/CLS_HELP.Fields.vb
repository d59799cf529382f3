Namespace eBook.BusinessLayer
    Partial Public Class CLS_HELP
        ''' <summary>
        ''' Columna del encabezado con el usuario que creó el documento.
        ''' </summary>
        Public Const COLUMN_TABEST_CREATED_BY As String = CLS_Book.Column_BOOK_CREATED_BY
        ''' <summary>
        ''' Tipo de los campos clave que se relacionan con otra tabla por medio de una ayuda.
        ''' </summary>
        Public Const FIELD_TYPE_RELATION As String = "CLAVE"
        ' Columnas de la tabla de propiedades de un documento.
        Public Const Field_Property As String = "Property"
        Public Const Field_Value As String = "Value"
    End Class
End Namespace
