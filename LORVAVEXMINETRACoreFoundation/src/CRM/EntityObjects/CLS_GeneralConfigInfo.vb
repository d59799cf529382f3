' Holds general configuration: the next client code as text and a front-replication flag. Their
' columns are ClientNextCode and FrontReplication, with num_doc for Id.
Namespace CRM.EntityObjects
    Public Class CLS_GeneralConfigInfo
        Public Const Field_Id = "num_doc"
        Public Const Field_AllowFrontReplication = "FrontReplication"
        Public Const Field_ClientNextCode = "ClientNextCode"

        Public Property Id As Integer
        Public Property ClientNextCode As String = String.Empty
        Public Property AllowFrontReplication As Boolean
    End Class
End Namespace
