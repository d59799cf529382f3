' The pieces of the eBook template that CLS_CRM builds its books with.

Namespace eBook.BusinessLayer
    Partial Public Class CLS_Template_Fields
        ''' <summary>
        ''' The field itself: CLS_CRM sets the field's browser properties through it and then adds it
        ''' to the template's collection.
        ''' </summary>
        Public ReadOnly Property Fields_For_BrowserInfo As CLS_Template_Fields
            Get
                Return Me
            End Get
        End Property
    End Class
End Namespace

Namespace eBOOK
    ''' <summary>
    ''' Kinds of the CRM book fields, as the template's field types: a key that looks up another book,
    ''' a plain text column and a number.
    ''' </summary>
    Public NotInheritable Class eBOOK_FIELD_TYPE
        Public Const LookFor As String = "CLAVE"
        Public Const DataBase As String = "TEXTO"
        Public Const Number As String = "NUMERO"
    End Class
End Namespace

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Captions of the client fields of the CRM books.
    ''' </summary>
    Public NotInheritable Class CaptMsg_Captions
        Public Const Field_Client_Code_Desc As String = "Código del cliente"
        Public Const Field_Name_Desc As String = "Nombre del cliente"
    End Class
End Namespace

Namespace eBOOK.DataLayer.DefaultBooks
    Partial Public Class Country
        ''' <summary>
        ''' Structure of the countries book for the modules that install it (CLS_CRM).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Return CRM.BusinessLayer.NewBookStructure(AssemblyName, BookName, "Países",
                                                      CRM.BusinessLayer.NewField(NameField, "Nombre del país", "TEXTO", 100),
                                                      CRM.BusinessLayer.NewField(AbbreviationField, "Sigla", "TEXTO", 10))
        End Function
    End Class

    Partial Public Class State
        ''' <summary>
        ''' Structure of the states book for the modules that install it (CLS_CRM).
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Return CRM.BusinessLayer.NewBookStructure(AssemblyName, BookName, "Estados",
                                                      CRM.BusinessLayer.NewField(NameField, "Nombre del estado", "TEXTO", 100),
                                                      CRM.BusinessLayer.NewField(AbbreviationField, "Sigla", "TEXTO", 10),
                                                      CRM.BusinessLayer.NewField(CountryIdField, "País", "NUMERO", 4))
        End Function
    End Class
End Namespace
