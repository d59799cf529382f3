Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Classes

Namespace Corp.DataLayer
    Public Class CLS_User_DAL

        ' Se devuelve como DataTable porque esta función la usa MantoLORVAVEX y este provecto no referencia a Procnasa
        Public Shared Function GetAllUsers() As DataTable
            Const FUNCTION_NAME As String = "Public Shared Function GetAllUsers() As DataTable"
            Dim sentences As String
            Dim result As DataTable

            Try
                sentences = SqlUser.Login.SelectFromDBMinetra
                ' The table is returned exactly as SqlHelper.ExecuteDatatable produces it, run
                ' against the DbMinetra connection string from the Procnasa configuration.
                result = SqlHelper.ExecuteDatatable(sentences, Procnasa.GLOBAL.CONFIG_CORP.DbMinetraConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format(FUNCTION_NAME & ".GetAllUsers(): {0}", ex.Message))
            End Try

            Return result
        End Function

        Public Shared Function GetUserByLogin(ByVal cLOGIN As String) As CLS_USUARIO
            Const FUNCTION_NAME As String = "Public Shared Function GetUserByLogin(cLOGIN As String) As CLS_USUARIO"
            Dim sentences As String
            Dim result As CLS_USUARIO = Nothing

            Try
                ' The query is SqlUser.Login.FieldsPass followed by a WHERE on the LOGIN column,
                ' with single quotes in cLOGIN doubled, so a login of o'neil is matched as
                ' 'o''neil'.
                sentences = String.Format(SqlUser.Login.FieldsPass & " WHERE " & _
                                          SqlUser.Login.DbMinetra.LOGIN & " = '{0}'", _
                                          Replace(cLOGIN, "'", "''"))

                ' Whatever CLS_USUARIO.GetUsuarioDbMinetra_ yields for the query is returned
                ' unchanged.
                result = CLS_USUARIO.GetUsuarioDbMinetra_(sentences)

            Catch ex As Exception
                Throw New Exception(String.Format(FUNCTION_NAME & ".GetUserByLogin(): {0}", ex.Message))
            End Try

            Return result
        End Function


        Public Shared Function GetUserByInitials(ByVal Initials As String) As CLS_USUARIO
            Const FUNCTION_NAME As String = "Public Shared Function GetUserByInitials(Initials As String) As CLS_USUARIO"
            Dim sentences As String
            Dim result As CLS_USUARIO

            Try
                ' This is the same query shape as GetUserByLogin, filtered on the INICIALES column
                ' instead of LOGIN.
                sentences = String.Format(SqlUser.Login.FieldsPass & " WHERE " & _
                                          SqlUser.Login.DbMinetra.INICIALES & " = '{0}'", _
                                          Replace(Initials, "'", "''"))

                result = CLS_USUARIO.GetUsuarioDbMinetra_(sentences)

            Catch ex As Exception
                Throw New Exception(String.Format(FUNCTION_NAME & ".GetUserByLogin(): {0}", ex.Message))
            End Try

            Return result
        End Function

        ''' <summary>
        ''' One query reads the group's rows, then each row triggers a further GetUserByInitials
        ''' query, so a group of N rows costs N + 1 database round trips.
        ''' </summary>
        Public Shared Function GetUsersByGroup(ByVal GroupCode As String) As List(Of CLS_USUARIO)
            Const FUNCTION_NAME As String = "Public Shared UsersByGroup(GroupCode As String) As List(Of CLS_USUARIO)"
            Dim sentences As Object
            Dim list_result As List(Of LORVAVEX.EVRERA.Classes.CLS_USUARIO)
            Dim dt As DataTable
            Dim user As CLS_USUARIO

            Try
                list_result = New List(Of CLS_USUARIO)

                ' Single quotes in GroupCode are doubled before the code is formatted into
                ' SqlUser.UserGroup.SelectFromDBMinetra.
                sentences = String.Format(SqlUser.UserGroup.SelectFromDBMinetra, Replace(GroupCode, "'", "''"))
                dt = SqlHelper.ExecuteDatatable(CStr(sentences), Procnasa.GLOBAL.CONFIG_CORP.DbMinetraConnectionString)

                ' A missing table or a table with zero rows yields Nothing rather than an empty
                ' list, so callers must check for Nothing.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each Row As DataRow In dt.Rows
                        ' The DATA_COLUMNA value of each row is used as the user's initials, and
                        ' rows whose lookup returns Nothing are skipped.
                        user = GetUserByInitials(Row(SqlUser.DATA_COLUMNA).ToString)
                        If user IsNot Nothing Then
                            list_result.Add(user)
                        End If
                    Next

                    ' This list can still be empty when no row's initials resolve to a user.
                    Return list_result
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' Errors raised inside GetUserByInitials arrive already wrapped, so their message
                ' carries both function prefixes.
                Throw New Exception(String.Format(FUNCTION_NAME & ".GetUsersByGroup(String): {0}", ex.Message))
            End Try
        End Function

    End Class
End Namespace
