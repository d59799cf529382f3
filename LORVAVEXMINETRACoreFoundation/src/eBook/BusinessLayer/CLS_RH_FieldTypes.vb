Namespace eBook.BusinessLayer
    ' Names under which the RH and IND book classes give the template field types, the sections
    ' and the column letters of their fields. The values are the template's own field types
    ' (CLS_Template_Fields.eFieldTypes: TEXTO, FECHA, CLAVE, NUMERO, plus DECIMAL and BOOLEAN) and
    ' its sections ("E" header, "D" detail).

    ''' <summary>Field types of the RH books.</summary>
    Public Module RH_FieldTypes
        Public Const gc_FT_Textbox_Unico As String = "TEXTO"
        Public Const gc_FT_Textbox_Opcional As String = "TEXTO"
        Public Const gc_FT_Date_Opcional As String = "FECHA"
        ''' <summary>Display format of the date fields.</summary>
        Public Const gc_FT_Element_Date_YYYYMMDD As String = "yyyyMMdd"
        Public Const DATA_TYPE_ALPHANUMERIC As String = "TEXTO"
        Public Const DATA_TYPE_MEMO As String = "TEXTO"
    End Module

    Public NotInheritable Class CLS_FieldType
        Public Const Varchar As String = "TEXTO"
        Public Const Varchar50 As String = "TEXTO"
        Public Const Numeric As String = "NUMERO"
        Public Const Float As String = "DECIMAL"
    End Class

    Public NotInheritable Class E_FIELD_TYPES
        Public Const Character As String = "TEXTO"
        Public Const Character_Extended As String = "TEXTO"
        Public Const Integer_Number As String = "NUMERO"
    End Class

    Public NotInheritable Class obe_Template_Field_Type
        Public Const [STRING] As String = "TEXTO"
        Public Const INTEGER_NUMBER As String = "NUMERO"
        Public Const CANTIDAD As String = "DECIMAL"
    End Class

    Public NotInheritable Class obe_Template_Section_Type
        Public Const Employee As Char = "E"c
    End Class

    ''' <summary>Field types of the IND books.</summary>
    Public NotInheritable Class NORMAFieldTypes
        Public Const CoreType_1 As String = "NUMERO"
        Public Const CoreType_10 As String = "TEXTO"
        Public Const CoreType_12 As String = "TEXTO"
    End Class

    ''' <summary>Column letters of the IND books' numeric fields.</summary>
    Public NotInheritable Class NORMALetter
        Public Const Letter0 As String = "A"
        Public Const Letter1 As String = "B"
        Public Const Letter2 As String = "C"
        Public Const Letter3 As String = "D"
    End Class
End Namespace
