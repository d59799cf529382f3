' Holds one core business entry. The Field_ constants give its column names, with num_doc for Id.
Namespace CRM.EntityObjects
    Public Class CLS_CoreBusiness_Info
        Public Const Field_Id = "num_doc"
        Public Const Field_CoreBusiness = "CoreBusiness"

        Public Property Id As Integer
        Public Property CoreBusiness As String = String.Empty
    End Class
End Namespace
