Namespace Corp.DataLayer
    ''' <summary>
    ''' SQL of the corporate users (DbMinetra USERS, and USERS_DETAIL for the user's groups), in the
    ''' shape that EVRERA's CLS_USUARIO reads.
    ''' </summary>
    Public Class SqlUser
        ''' <summary>
        ''' Column of USERS_DETAIL that holds the initials of a group's user.
        ''' </summary>
        Public Const DATA_COLUMNA As String = "UsersDetailBossInitials"

        Public Class Login
            Public Const SelectFromDBMinetra As String = "SELECT * FROM USERS ORDER BY Iniciales"
            Public Const FieldsPass As String = "SELECT * FROM USERS"

            Public Class DbMinetra
                Public Const LOGIN As String = "Login"
                Public Const INICIALES As String = "Iniciales"
            End Class
        End Class

        Public Class UserGroup
            ''' <summary>
            ''' {0}: the group code.
            ''' </summary>
            Public Const SelectFromDBMinetra As String = "SELECT UsersDetailBossInitials FROM USERS_DETAIL WHERE GroupDetailCode = '{0}'"
        End Class
    End Class

    ''' <summary>
    ''' SQL of the corporate groups (DbMinetra grupos), in the shape that EVRERA's CLS_GROUP reads.
    ''' </summary>
    Public Class GroupSql
        ''' <summary>
        ''' {0}: the group code.
        ''' </summary>
        Public Const SelectWhereCode As String = "SELECT * FROM grupos WHERE Clave = '{0}'"
    End Class
End Namespace
