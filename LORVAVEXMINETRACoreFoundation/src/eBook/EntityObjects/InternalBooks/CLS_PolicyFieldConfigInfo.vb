' Describes one field of a policy capture configuration, with DBFieldName giving the column names
' and Boolean flags marking the field as group, charge, credit or capture-id field.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_PolicyFieldConfigInfo
        Public Class DBFieldName
            Public Const Id As String = "Num_doc"
            ''' <summary>
            ''' ConfigurationId reads from "IdCaptura"; the flag properties also drop the "Field"
            ''' suffix of their constants, as IsGroup does for IsGroupField.
            ''' </summary>
            Public Const ConfigurationId As String = "IdCaptura"
            Public Const FieldName As String = "NombreCampo"
            Public Const FieldType As String = "TipoCampo"
            Public Const SectionType As String = "Seccion"
            Public Const IsGroupField As String = "IsGrupo"
            Public Const IsChargeField As String = "IsCargo"
            Public Const IsCreditField As String = "IsAbono"
            Public Const IsIdCaptura As String = "IsIdCaptura"
        End Class
        Public Sub New()

        End Sub
        Public Property Id As Integer
        Public Property ConfigurationId As Integer
        Public Property FieldName As String = String.Empty
        Public Property FieldType As String = String.Empty
        Public Property SectionType As String = String.Empty
        Public Property IsGroup As Boolean
        Public Property IsCharge As Boolean
        Public Property IsCredit As Boolean
        Public Property IsIdCaptura As Boolean
    End Class
End Namespace
