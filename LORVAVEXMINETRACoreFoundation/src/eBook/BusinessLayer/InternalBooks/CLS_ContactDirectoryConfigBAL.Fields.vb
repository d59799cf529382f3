Namespace eBook.BusinessLayer.InternalBooks
    ' Fields of the contact-directory template: the columns CLS_ContactDirectoryConfigDAL reads.
    Partial Public Class CLS_ContactDirectoryConfigBAL
        Private NotInheritable Class TemplateBase
            Public NotInheritable Class Fields
                ''' <summary>
                ''' Base-field numbers for GetTemplateFieldStruct: only DescripcionCorta (1) and
                ''' Nombre (2) are distinct, and the other three all share 0.
                ''' </summary>
                Public Const DescripcionCorta As Integer = 1
                Public Const Nombre As Integer = 2
                Public Const Descripcion As Integer = 0
                Public Const ConfTablasCodigo As Integer = 0
                Public Const Acronimo As Integer = 0
            End Class
            Public NotInheritable Class FieldNames
                ''' <summary>
                ''' The stored column name differs from the constant name, so this field is saved as
                ''' "Codigo".
                ''' </summary>
                Public Const DescripcionCorta As String = "Codigo"
                Public Const Nombre As String = "Nombre"
                Public Const Descripcion As String = "Descripcion"
                ''' <summary>
                ''' ConfTablasCodigo and Acronimo are stored as "Libro_Id" and "ES_Publico", the
                ''' columns the data layer reads.
                ''' </summary>
                Public Const ConfTablasCodigo As String = "Libro_Id"
                Public Const Acronimo As String = "ES_Publico"
            End Class
            Public NotInheritable Class Descriptions
                Public Const DescripcionCorta As String = "Código"
                Public Const Nombre As String = "Nombre"
                ''' <summary>
                ''' Here the long description is DescripcionLarga, while FieldNames calls the same
                ''' field Descripcion; GetTemplateFieldStruct pairs the two.
                ''' </summary>
                Public Const DescripcionLarga As String = "Descripción"
                Public Const ConfTablasCodigo As String = "Libro de los contactos"
                Public Const Acronimo As String = "Es público"
            End Class
            Public NotInheritable Class FieldTypes
                Public Const Caracter As String = "TEXTO"
                ''' <summary>
                ''' "NUMERO" is the type of Libro_Id and ES_Publico; the other three fields are
                ''' "TEXTO".
                ''' </summary>
                Public Const EnteroSimple As String = "NUMERO"
            End Class
            Public NotInheritable Class Letters
                ''' <summary>
                ''' "A" is set on the Libro_Id field and "B" on ES_Publico, and the other fields get
                ''' an empty letter.
                ''' </summary>
                Public Const cModTablasHijas As String = "A"
                Public Const NroEstandarDocumento As String = "B"
            End Class
        End Class
    End Class
End Namespace
