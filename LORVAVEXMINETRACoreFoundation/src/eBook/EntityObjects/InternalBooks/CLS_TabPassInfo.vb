Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A user of the passwords table (TabPass).
''' </summary>
Public Class CLS_TabPassInfo
    ''' <summary>
    ''' Column names of TabPass. Each constant's text equals its own name and the name of the
    ''' property it fills, so a renamed column needs only a new constant value while the property
    ''' names stay.
    ''' </summary>
    Public Class FieldNames
        Public Const TabPass_Id As String = "TabPass_Id"
        Public Const Login As String = "Login"
        Public Const Codigo As String = "Codigo"
        Public Const NombrePw As String = "NombrePw"
        Public Const InicPw As String = "InicPw"
        Public Const Email As String = "Email"
        Public Const Usar_Email As String = "Usar_Email"
        Public Const IdJefe As String = "IdJefe"
        Public Const Nivel As String = "Nivel"
        Public Const Puesto As String = "Puesto"
    End Class

    ''' <summary>
    ''' Every value of the user is kept as text, including the ids, IdJefe, Nivel and the Usar_Email
    ''' flag. Whoever needs one as a number or a boolean must parse it, and an unread column stays
    ''' String.Empty rather than Nothing.
    ''' </summary>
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
