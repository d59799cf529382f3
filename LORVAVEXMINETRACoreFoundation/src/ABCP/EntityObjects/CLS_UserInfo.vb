' Holds one user account as plain properties, matching CLS_SuperUserInfo except for the Id key and
' the lack of Telefono. String fields start empty rather than Nothing. The access-window fields
' default to every day of the month and the full day.
Namespace ABCP.EntityObjects

    Public Class CLS_UserInfo
        Public Class FieldName
            Public Const Id As String = "Id"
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
        End Class

        Public Property Id As Integer
        Public Property Initials As String = String.Empty
        Public Property Name As String = String.Empty
        Public Property Login As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property PositionId As Integer
        Public Property Level As Integer
        ''' <summary>
        ''' The default range of 1 to 31 leaves no day of the month excluded.
        ''' </summary>
        Public Property InitialDay As Short = 1
        Public Property FinalDay As Short = 31
        ''' <summary>
        ''' Both defaults share one fixed date, so only the time of day differs: midnight to
        ''' 23:59:59.
        ''' </summary>
        Public Property InitialHour As DateTime = New DateTime(2010, 1, 1, 0, 0, 0)
        Public Property FinalHour As DateTime = New DateTime(2010, 1, 1, 23, 59, 59)
        ''' <summary>
        ''' Empty by default. Nothing in this class checks its contents.
        ''' </summary>
        Public Property Days As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property Code As String = String.Empty
        Public Property ChiefId As Integer
        Public Property UseMail As Boolean
        ''' <summary>
        ''' This is Nothing until assigned. Each entry is a CLS_RelGroupUserInfo link to a group.
        ''' </summary>
        Public Property MemberOf As List(Of CLS_RelGroupUserInfo)
    End Class

End Namespace
