Namespace ABCP.EntityObjects

    ''' <summary>
    ''' No string property has a default, so Code, Description and WorkingPath start as Nothing.
    ''' </summary>
    Public Class CLS_SystemInfo
        Public Class FieldName
            Public Const Id As String = "ID"
            Public Const Code As String = "CVESIS99"
            Public Const Description As String = "DESSIS99"
            Public Const WorkingPath As String = "DIRTRA99"
        End Class
        Public Property Id As Integer
        Public Property Code As String
        Public Property Description As String
        Public Property WorkingPath As String
    End Class

End Namespace
