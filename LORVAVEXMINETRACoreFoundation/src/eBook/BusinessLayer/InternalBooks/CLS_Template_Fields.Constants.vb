Namespace eBook.BusinessLayer
    ' Names the books use for the sections, field types, base fields and letters of
    ' CLS_Template_Fields.
    Partial Public Class CLS_Template_Fields

        ''' <summary>
        ''' Sections of a template field. SectionType is a Char: "E" header, "D" detail.
        ''' </summary>
        Public Structure eSectionType
            Public Const Encabezado As Char = "E"c
            Public Const Header As Char = "E"c
            Public Const E_CONTACT As Char = "E"c
            Public Const EnumeratedField As Char = "E"c
            Public Const Detail As Char = "D"c
            Private m_Value As Char
            Public Shared Widening Operator CType(ByVal Value As Char) As eSectionType
                Return New eSectionType With {.m_Value = Value}
            End Operator
            Public Shared Widening Operator CType(ByVal Value As eSectionType) As Char
                Return Value.m_Value
            End Operator
            Public Shared Operator =(ByVal Left As eSectionType, ByVal Right As eSectionType) As Boolean
                Return Left.m_Value = Right.m_Value
            End Operator
            Public Shared Operator <>(ByVal Left As eSectionType, ByVal Right As eSectionType) As Boolean
                Return Left.m_Value <> Right.m_Value
            End Operator
        End Structure

        Public Const FIELD_TYPE_TEXT As String = "TEXTO"
        Public Const FIELD_TYPE_STRING As String = "TEXTO"
        Public Const FIELD_TYPE_INTEGER As String = "NUMERO"

        ''' <summary>Base fields (BaseField) of a book: 1 its code, 2 its detail, 3 its parent.</summary>
        Public Const Id_Base_Codigo As Integer = 1
        Public Const Id_Base_Detalle As Integer = 2
        Public Const Id_Base_Padre As Integer = 3

        Public Enum BaseFields
            NoEsBase = 0
            Base_1 = 1
            Base_2 = 2
        End Enum

        Public Enum eBaseFields
            NoSeleccionado = 0
            BaseFolio = 1
            BaseSolicitud = 2
            BaseDescripcion = 3
            BaseCreadoPor = 4
        End Enum

        ''' <summary>Letters of the fields that are no numeric columns.</summary>
        Public NotInheritable Class eLetters
            Public Const Undefined As String = ""
            Public Const String_Numbers As String = "N"
        End Class

        Public Const Const_Letter_List As String = "L"
        Public Const Const_Letter_Autonumber As String = "AN"
    End Class
End Namespace
