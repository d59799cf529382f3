' Carries a campaign record. Id is a Long keyed by the num_doc column, and Name and Description
' start as empty strings rather than Nothing.
Namespace CRM.EntityObjects

    Public Class CLS_CampainInfo

        Class FieldName

            Public Const Id As String = "num_doc"

            Public Const Name As String = "Name"

            Public Const Description As String = "Description"

        End Class

        Public Property Id As Long

        Public Property Name As String = String.Empty

        Public Property Description As String = String.Empty

    End Class

End Namespace
