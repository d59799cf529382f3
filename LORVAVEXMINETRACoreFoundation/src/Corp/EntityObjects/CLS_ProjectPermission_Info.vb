' Holds a project permission keyed by ProjectKey and Iniciales, with a Permit flag, License text,
' an integer Nivel and a Replicated flag. FieldName gives each upper-case column name, with
' NUM_DOC for Id.
Namespace CORP.EntityObjects

    Public Class CLS_ProjectPermission_Info
        Class FieldName

            Public Const Id As String = "NUM_DOC"
            Public Const ProjectKey As String = "PROJECTKEY"
            Public Const Iniciales As String = "INICIALES"
            Public Const Permit As String = "PERMIT"
            Public Const License As String = "LICENSE"
            Public Const Nivel As String = "NIVEL"
            Public Const Replicated As String = "REPLICATED"

        End Class
        Public Property Id() As Int32


        Public Property ProjectKey() As String

        Public Property Iniciales() As String

        Public Property Permit() As Boolean

        Public Property License() As String

        Public Property Nivel() As Int32

        ''' <summary>
        ''' Replicated is False on a new instance until a caller sets it.
        ''' </summary>
        Public Property Replicated() As Boolean

    End Class

End Namespace
