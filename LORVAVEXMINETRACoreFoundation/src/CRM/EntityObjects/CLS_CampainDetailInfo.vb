' Holds one link between a campaign and a company. The FieldName constants give the columns
' num_doc, CampainId and CompanyId, which correspond to Id, CampainIdId and CompanyId.
Namespace CRM.EntityObjects

    Public Class CLS_CampainDetailInfo

        Class FieldName

            Public Const IdField As String = "num_doc"

            Public Const Campain As String = "CampainId"

            Public Const Company As String = "CompanyId"

        End Class

        Public Property Id As Integer

        Public Property CampainIdId As Integer

        Public Property CompanyId As Integer

    End Class

End Namespace
