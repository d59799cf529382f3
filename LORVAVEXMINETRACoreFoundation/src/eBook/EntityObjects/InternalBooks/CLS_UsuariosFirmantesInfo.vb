' Holds one record as five plain properties, with FieldName giving a string key for each; every
' key equals its property name except Id, which is keyed as NUM_DOC.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_UsuariosFirmantesInfo

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const IdUsuario As String = "IdUsuario"
        Public Const Iniciales As String = "Iniciales"
        Public Const Nombre As String = "Nombre"
        Public Const IdGrupo As String = "IdGrupo"
    End Class


    Public Property Id As Integer
    Public Property IdUsuario As Integer
    Public Property Iniciales As String
    Public Property Nombre As String
    Public Property IdGrupo As Integer

End Class
End Namespace
