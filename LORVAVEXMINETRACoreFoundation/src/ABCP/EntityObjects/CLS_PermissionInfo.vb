' Holds one permission as plain properties, with FieldName giving a string key for each.
' Description starts as an empty string rather than Nothing, and the integers start at 0.
Namespace ABCP.EntityObjects

    Public Class CLS_PermissionInfo
        Public Class FieldName
            Public Const Id As String = "ID"
            Public Const Index As String = "PERMISO"
            Public Const Description As String = "DESPERMIT"
            Public Const SystemId As String = "CVESIST"
        End Class
        Public Property Id As Integer
        Public Property Index As Integer
        Public Property Description As String = String.Empty
        Public Property SystemId As Integer
    End Class

End Namespace
