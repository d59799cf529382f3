' Holds one user account as plain properties with the same shape as CLS_UserInfo, plus Telefono.
' Its Id key is CVE_ENC instead of Id. The defaults make a new account open for every day of the
' month and for the whole day.
Namespace ABCP.EntityObjects

    Public Class CLS_SuperUserInfo
        Public Class FieldName
            Public Const Id As String = "CVE_ENC"
            Public Const Initials As String = "INICPW"
            Public Const Name As String = "NOMBREPW"
            Public Const Login As String = "LOGIN"
            Public Const Password As String = "PASET"
            Public Const PositionId As String = "PUESTO"
            Public Const Level As String = "NIVEL"
            Public Const InitialDay As String = "DIAINI"
            Public Const FinalDay As String = "DIAFIN"
            Public Const InitialHour As String = "HORAINI"
            Public Const FinalHour As String = "HORAFIN"
            Public Const Days As String = "DIAS"
            Public Const Email As String = "EMAIL"
            Public Const Code As String = "CODIGO"
            Public Const ChiefId As String = "IDJEFE"
            Public Const UseEmail As String = "USAR_EMAIL"
            Public Const Telefono As String = "TELEFONO"
        End Class
        Public Property Id As Integer
        Public Property Initials As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Login As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property PositionId As Integer
        Public Property Level As Integer
        ''' <summary>
        ''' Days 1 through 31 by default, so no day of any month is excluded.
        ''' </summary>
        Public Property InitialDay As Short = 1
        Public Property FinalDay As Short = 31
        ''' <summary>
        ''' Both defaults share one fixed day, so only the time part differs: 00:00:00 to 23:59:59.
        ''' </summary>
        Public Property InitialHour As DateTime = New DateTime(2010, 1, 1, 0, 0, 0)
        Public Property FinalHour As DateTime = New DateTime(2010, 1, 1, 23, 59, 59)
        Public Property Days As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property Code As String = String.Empty
        Public Property ChiefId As Integer
        ''' <summary>
        ''' The FieldName key for this flag is UseEmail, while the property name is UseMail.
        ''' </summary>
        Public Property UseMail As Boolean
        ''' <summary>
        ''' There is no initializer, so this list is Nothing until a caller assigns one. Check it
        ''' before adding entries.
        ''' </summary>
        Public Property MemberOf As List(Of CLS_RelGroupUserInfo)

        Public Property Telefono As String

    End Class

End Namespace
