Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Field types and base fields the internal books give their template fields.
    ''' </summary>
    Public Module ModTemplateFieldTypes
        Public NotInheritable Class AVAILABLE_FIELD_TYPE
            Public Const x_Char As String = "TEXTO"
            Public Const x_Byte As String = "NUMERO"
            Public Const x_Decimals As String = "DECIMAL"
        End Class

        ''' <summary>Base fields (BaseField): the book's code, short and long descriptions.</summary>
        Public Enum CamposBase
            Ninguno = 0
            Codigo = 1
            Descripcioncorta = 2
            Descripcionlarga = 3
        End Enum
    End Module
End Namespace
