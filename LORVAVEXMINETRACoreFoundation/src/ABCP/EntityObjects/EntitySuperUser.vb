Namespace ABCP.EntityObjects
    ''' <summary>
    ''' Columns of the super_user table (DbMinetra), read and written by the super-user data layer.
    ''' </summary>
    Public Class EntitySuperUser
        ''' <summary>
        ''' Each constant is the column name in lower case with underscores and must match the
        ''' stored name exactly; the compiler cannot check that, so a mismatch shows up only when
        ''' the table is queried.
        ''' </summary>
        Public Class ColumnNames
            ''' <summary>
            ''' As Public Const values these strings are compiled into the code that uses them, so
            ''' other assemblies see a changed value only after they are rebuilt.
            ''' </summary>
            Public Const ID As String = "id"
            Public Const INITIALS As String = "initials"
            Public Const NAME As String = "name"
            Public Const LOGIN As String = "login"
            Public Const PASSWORD As String = "password"
            Public Const POSITION_ID As String = "position_id"
            Public Const LEVEL As String = "level"
            Public Const INITIAL_DAY As String = "initial_day"
            Public Const FINAL_DAY As String = "final_day"
            Public Const INITIAL_HOUR As String = "initial_hour"
            Public Const FINAL_HOUR As String = "final_hour"
            Public Const DAYS As String = "days"
            Public Const EMAIL As String = "email"
            Public Const CODE As String = "code"
            Public Const CHIEF_ID As String = "chief_id"
            Public Const USE_MAIL As String = "use_mail"
            Public Const TELEFONO As String = "telefono"
        End Class
    End Class
End Namespace
