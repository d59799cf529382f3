Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ActiveUsersEntity

    ''' <summary>
    ''' Clase con los nombres de los campos y base de datos y tabla.
    ''' </summary>
    Public Class DataBaseFieldNames
        ''' <summary>
        ''' The key column is written NUM_DOC here, in upper case unlike the other entities.
        ''' </summary>
        Public Const Id As String = "NUM_DOC"
        Public Const UsuarioActivo As String = "UsuarioActivo"
        Public Const FechaDeInicio As String = "FechaDeInicio"
        Public Const Seccion As String = "Seccion"
        Public Const IdCaptura As String = "IdCaptura"
    End Class

    Public Property Id As Integer
    Public Property UsuarioActivo As String
    Public Property FechaDeInicio As Date
    Public Property Seccion As String
    ''' <summary>
    ''' IdCaptura is a Double, unlike the Integer ids elsewhere in these entities.
    ''' </summary>
    Public Property IdCaptura As Double
End Class
End Namespace
