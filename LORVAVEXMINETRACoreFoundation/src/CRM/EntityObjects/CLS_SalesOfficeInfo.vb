' Holds a sales office's id, name and description, and FieldName gives the columns they map to,
' with Id read from num_doc.
Namespace CRM.EntityObjects
    Public Class CLS_SalesOfficeInfo
        Public Property Id As Long
        Public Property Name As String = String.Empty
        Public Property Description As String = String.Empty

        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
        End Class

    End Class

End Namespace
