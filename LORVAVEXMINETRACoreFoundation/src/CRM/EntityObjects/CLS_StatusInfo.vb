' Holds a status's id, code, name and description, with strings defaulting to empty, and FieldName
' maps each to a column, Id to num_doc.
Namespace CRM.EntityObjects
    Public Class CLS_StatusInfo
        Public Property Id As Long
        Public Property Code As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Description As String = String.Empty

        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Code As String = "Code"
            Public Const Name As String = "Name"
            Public Const Description As String = "Description"
        End Class

    End Class

End Namespace
