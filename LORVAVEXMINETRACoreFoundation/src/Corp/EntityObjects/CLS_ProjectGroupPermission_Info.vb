' Holds one project permission entry: a project code and a group code paired with a Permit flag
' and License text. FieldName gives the upper-case column names, with NUM_DOC for Id.
Namespace CORP.EntityObjects

    Public Class CLS_ProjectGroupPermission_Info
        Class FieldName

            Public Const Id As String = "NUM_DOC"

            Public Const ProjectCode As String = "PROJECT_CODE"

            Public Const GroupCode As String = "GROUP_CODE"

            Public Const Permit As String = "PERMIT"

            Public Const License As String = "LICENSE"

        End Class
        Public Property Id() As Int32


        Public Property ProjectCode() As String

        Public Property GroupCode() As String

        Public Property Permit() As Boolean

        Public Property License() As String

    End Class

End Namespace
