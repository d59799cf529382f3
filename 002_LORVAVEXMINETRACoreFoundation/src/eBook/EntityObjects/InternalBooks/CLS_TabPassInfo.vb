Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A user of the passwords table (TabPass).
''' </summary>
Public Class CLS_TabPassInfo
    Public Property TabPass_Id As String = String.Empty
    Public Property Login As String = String.Empty
    Public Property Codigo As String = String.Empty
    Public Property NombrePw As String = String.Empty
    Public Property InicPw As String = String.Empty
    Public Property Email As String = String.Empty
    Public Property Usar_Email As String = String.Empty
    Public Property IdJefe As String = String.Empty
    Public Property Nivel As String = String.Empty
    Public Property Puesto As String = String.Empty
End Class
End Namespace
