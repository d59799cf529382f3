' Stores four values, two field-name strings, a section type and documentation text, behind plain
' get/set properties with no validation or other logic. The three strings start as empty strings
' rather than Nothing, so callers can call Trim or compare them before any assignment without a
' null check.
Option Strict On
Option Explicit On
Namespace eBOOK.DataLayer
    Public Class CLS_AppExtAssemblyBookField
        Private _AssemblyField As String = String.Empty
        Private _BookField As String = String.Empty
        ''' <summary>
        ''' This field has no initializer, so it holds the enum's zero value until SectionType is
        ''' assigned.
        ''' </summary>
        Private _SectionType As ModEnums.eSectionType
        Private _FieldDocumentation As String = String.Empty

        Public Property AssemblyField() As String
            Get
                Return _AssemblyField
            End Get
            Set(ByVal Value As String)
                _AssemblyField = Value
            End Set
        End Property

        Public Property BookField() As String
            Get
                Return _BookField
            End Get
            Set(ByVal Value As String)
                _BookField = Value
            End Set
        End Property

        Public Property SectionType() As ModEnums.eSectionType
            Get
                Return _SectionType
            End Get
            Set(ByVal Value As ModEnums.eSectionType)
                _SectionType = Value
            End Set
        End Property

        Public Property FieldDocumentation() As String
            Get
                Return _FieldDocumentation
            End Get
            Set(ByVal Value As String)
                _FieldDocumentation = Value
            End Set
        End Property

    End Class
End Namespace
