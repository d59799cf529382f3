' Holds one alert configuration record with its id, process id, active flag, title, value and
' instructions. The constants in DataBaseFieldNames give the string key for each property, and
' Id's key is "Num_Doc".
Namespace eBook.EntityObjects.InternalBooks

Public Class CLS_AlertasConfigInfo

    Public Class DataBaseFieldNames

        Public Const Id As String = "Num_Doc"
        Public Const Titulo As String = "Titulo"
        Public Const Valor As String = "Valor"
        Public Const Instrucciones As String = "Instrucciones"
        Public Const Activo As String = "Activo"
        Public Const IdProceso As String = "IdProceso"
    End Class

    Public Property Id As Integer
    Public Property IdProceso As Integer
    Public Property Activo As Integer
    Public Property Instrucciones As String
    Public Property Valor As String
    Public Property Titulo As String

End Class
End Namespace
