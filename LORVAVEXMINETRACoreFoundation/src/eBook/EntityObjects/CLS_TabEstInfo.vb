' Carries one table-entry record as plain properties: an id, a code, a description, a table name,
' six paired field and header slots, two related ids and a status. The nested FieldName class
' gives a string key for every property. The constructor fixes the status a new instance starts
' with.
Namespace eBook.EntityObjects
Public Class CLS_TabEstInfo
    ''' <summary>
    ''' Sets Status to Active because the enum's default value, 0, is Inactive. Without this line, a
    ''' new instance would start as Inactive.
    ''' </summary>
    Public Sub New()
        Status = eStatus.Active
    End Sub
    Public Property Id As Int32
    Public Property Code As String
    Public Property Description As String
    Public Property TableName As String
    Public Property Field1 As String
    Public Property Field2 As String
    Public Property Field3 As String
    Public Property Field4 As String
    Public Property Field5 As String
    Public Property Field6 As String
    Public Property Header1 As String
    Public Property Header2 As String
    Public Property Header3 As String
    Public Property Header4 As String
    Public Property Header5 As String
    Public Property Header6 As String
    Public Property MultipleBookId As Int32
    Public Property FilterId As Int32
    Public Property Status As eStatus

    ''' <summary>
    ''' No explicit values are given, so Inactive is 0 and Active is 1. Reordering the members would
    ''' change both the numbers behind each status and the meaning of the default.
    ''' </summary>
    Enum eStatus
        Inactive
        Active
    End Enum
    Public Class FieldName
        Public Const Id As String = "Tab_id"
        Public Const Code As String = "Clave"
        Public Const Description As String = "Descrip"
        Public Const TableName As String = "TabNom"
        Public Const Field1 As String = "Campo1"
        Public Const Field2 As String = "Campo2"
        Public Const Field3 As String = "Campo3"
        Public Const Field4 As String = "Campo4"
        Public Const Field5 As String = "Campo5"
        Public Const Field6 As String = "Campo6"
        Public Const Header1 As String = "Header1"
        Public Const Header2 As String = "Header2"
        Public Const Header3 As String = "Header3"
        Public Const Header4 As String = "Header4"
        Public Const Header5 As String = "Header5"
        Public Const Header6 As String = "Header6"
        Public Const MultipleBookId As String = "BLQMulti"
        Public Const FilterId As String = "FilterId"
        Public Const Status As String = "Estatus"
    End Class
End Class
End Namespace
