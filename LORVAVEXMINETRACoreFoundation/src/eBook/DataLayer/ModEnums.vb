Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Enumeraciones y constantes comunes de la capa de datos de los libros.
    ''' </summary>
    Public Module ModEnums
        ''' <summary>
        ''' Tipo del valor de un campo (los mismos valores que CLS_Template_Fields.eFieldTypes).
        ''' </summary>
        Public Enum FieldType
            Texto = 0
            Fecha = 1
            Clave = 2
            Numero = 3
            SiNo = 4
        End Enum

        Public Enum HelpType
            Unique = 0
            Multiple = 1
        End Enum

        Public Enum eSectionType
            Header = 0
            Detail = 1
        End Enum

        Public Enum eTrueFalse
            [FALSE] = 0
            [TRUE] = 1
        End Enum

        ''' <summary>
        ''' Campos de un libro.
        ''' </summary>
        Public Enum UFC_BOOK
            HDR_ID = 0
        End Enum

        ''' <summary>
        ''' Campos comunes de los catálogos.
        ''' </summary>
        Public Class Fields
            Public Const Id As String = "Id"
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
        End Class

        Public Class FormatofDate
            Public Const YYYY_MM_DD As String = "yyyy-MM-dd"
        End Class

        ''' <summary>
        ''' Marca de borrado lógico de los registros.
        ''' </summary>
        Public Const DELETED_FIELD As String = "deleted"

        ''' <summary>
        ''' Formato de fecha y hora que se escribe en el texto de las sentencias SQL.
        ''' </summary>
        Public Const DATABASE_DATEFORMAT_FULL As String = "yyyy-MM-dd HH:mm:ss"

        ''' <summary>The company book (CLS_CompaniaBAL.BookName) that CLS_CompaniaDAO reads and writes.</summary>
        Public Const V_CompaniaInfoTableName As String = "eFact_CompanyInfo"

        ''' <summary>
        ''' Nombre de la columna de un libro que guarda el campo indicado.
        ''' </summary>
        Public Function GetFieldFromBookString(ByVal BookName As String, ByVal Field As UFC_BOOK) As String
            Select Case Field
                Case UFC_BOOK.HDR_ID
                    Return Fields.Id
            End Select
            Return String.Empty
        End Function
    End Module
End Namespace
