' Links one user to one group as plain properties. FieldName gives keys for every property except
' ClaveGroup and Iniciales.
Namespace ABCP.EntityObjects

    Public Class CLS_RelGroupUserInfo
        ''' <summary>
        ''' Active is 0, so a new link is Active by default.
        ''' </summary>
        Public Enum eStatus
            Active = 0
            Inactive = 1
        End Enum
        Public Class FieldName
            Public Const Id As String = "Id"
            Public Const GroupId As String = "Group_Id"
            Public Const UserId As String = "User_Id"
            Public Const Status As String = "Status"
            Public Const CreateDate As String = "Create_Date"
            Public Const CreateUser As String = "Create_User"
        End Class

        ''' <summary>
        ''' Id is a Long, wider than the Integer ids of the other entities here.
        ''' </summary>
        Public Property Id As Long
        Public Property GroupId As Integer
        Public Property UserId As Integer
        Public Property Status As eStatus
        Public Property CreateDate As Date
        Public Property CreateUser As Integer
        Public Property ClaveGroup As String
        Public Property Iniciales As String

    End Class

End Namespace
