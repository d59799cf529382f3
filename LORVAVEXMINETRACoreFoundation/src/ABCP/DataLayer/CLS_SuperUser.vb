Imports System.Text
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP

Namespace ABCP.DataLayer

    ''' <summary>
    ''' Data access for super_user rows, built as SQL text with string formatting and run through
    ''' SqlHelper. Each public method catches any error, writes it to the console and rethrows a
    ''' plain Exception. GetEntityObject words that message itself; the others format it through a
    ''' GlobalResources string. Nested calls stack these messages, so a failure inside
    ''' GetInsertScript reaches the caller wrapped first by ERROR_GET_INSERT_SCRIPT and then by
    ''' ERROR_INSERT_OPERATION.
    ''' </summary>
    Public Class CLS_SuperUser

#Region "Properties"

        ''' <summary>
        ''' Stays Nothing when the parameterless constructor finds no CONFIG_CORP, until a caller
        ''' sets it.
        ''' </summary>
        Public Property ConnectionString As String

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Takes DbMinetraConnectionString from CONFIG_CORP only when that config object exists.
        ''' </summary>
        Public Sub New()
            If ([GLOBAL].CONFIG_CORP IsNot Nothing) Then
                ConnectionString = [GLOBAL].CONFIG_CORP.DbMinetraConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Me is required here because the parameter has the same name as the property.
        ''' </summary>
        Public Sub New(ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Builds an insert over 16 columns. Id is not written. The column list and the values list
        ''' must stay in the same order across these paired AppendFormat calls, or values land in
        ''' the wrong columns. A Nothing user throws ERROR_PARAMETERS_NULL, which this method's own
        ''' catch then wraps.
        ''' </summary>
        Public Function GetInsertScript(User As CLS_SuperUserInfo) As String

            Try
                If (User IsNot Nothing) Then

                    Dim sbQuery As New System.Text.StringBuilder()

                    sbQuery.AppendFormat("insert into super_user ({0},{1},{2},", EntitySuperUser.ColumnNames.CHIEF_ID, EntitySuperUser.ColumnNames.CODE, EntitySuperUser.ColumnNames.DAYS)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.EMAIL, EntitySuperUser.ColumnNames.FINAL_DAY, EntitySuperUser.ColumnNames.FINAL_HOUR)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.INITIAL_DAY, EntitySuperUser.ColumnNames.INITIAL_HOUR, EntitySuperUser.ColumnNames.INITIALS)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.LEVEL, EntitySuperUser.ColumnNames.LOGIN, EntitySuperUser.ColumnNames.NAME)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.PASSWORD, EntitySuperUser.ColumnNames.POSITION_ID, EntitySuperUser.ColumnNames.USE_MAIL)
                    sbQuery.AppendFormat("{0}) ", EntitySuperUser.ColumnNames.TELEFONO)
                    ' Text fields go through Funciones.sqlEscape and are wrapped in single quotes.
                    ' Numeric fields such as ChiefId, FinalDay, InitialDay and Level are written
                    ' bare.
                    sbQuery.AppendFormat("values ({0},'{1}','{2}',", User.ChiefId, Funciones.sqlEscape(User.Code), Funciones.sqlEscape(User.Days))
                    ' Hours are written as yyyy-MM-dd HH:mm:ss, so the date and the time down to
                    ' the second are kept and fractions of a second are dropped.
                    sbQuery.AppendFormat("'{0}',{1},'{2}',", Funciones.sqlEscape(User.Email), User.FinalDay, Format(User.FinalHour, "yyyy-MM-dd HH:mm:ss"))
                    sbQuery.AppendFormat("{0},'{1}','{2}',", User.InitialDay, Format(User.InitialHour, "yyyy-MM-dd HH:mm:ss"), Funciones.sqlEscape(User.Initials))
                    sbQuery.AppendFormat("{0},'{1}','{2}',", User.Level, Funciones.sqlEscape(User.Login), Funciones.sqlEscape(User.Name))
                    ' Password is escaped and then passed through Codifica_, and GetEntityObject
                    ' applies Decodifica_ when reading. UseMail becomes 1 or 0 through IIf.
                    sbQuery.AppendFormat("'{0}',{1},{2},", Funciones.Codifica_(Funciones.sqlEscape(User.Password)), User.PositionId, IIf(User.UseMail, 1, 0))
                    sbQuery.AppendFormat("'{0}')", Funciones.sqlEscape(User.Telefono))

                    Return sbQuery.ToString
                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_GET_INSERT_SCRIPT, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Follows the same layout as the single-argument overload with two differences. The
        ''' position column is replaced by a status column fixed to 'A', so PositionId is not
        ''' stored. A license_serial column is added last, holding the escaped License as a quoted
        ''' string, which makes 17 columns in all.
        ''' </summary>
        Public Function GetInsertScript(User As CLS_SuperUserInfo, License As String) As String

            Try
                If (User IsNot Nothing) Then

                    Dim sbQuery As New System.Text.StringBuilder()

                    sbQuery.AppendFormat("insert into super_user ({0},{1},{2},", EntitySuperUser.ColumnNames.CHIEF_ID, EntitySuperUser.ColumnNames.CODE, EntitySuperUser.ColumnNames.DAYS)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.EMAIL, EntitySuperUser.ColumnNames.FINAL_DAY, EntitySuperUser.ColumnNames.FINAL_HOUR)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.INITIAL_DAY, EntitySuperUser.ColumnNames.INITIAL_HOUR, EntitySuperUser.ColumnNames.INITIALS)
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.LEVEL, EntitySuperUser.ColumnNames.LOGIN, EntitySuperUser.ColumnNames.NAME)
                    ' The fifth group must match the values on the fifth values line: password,
                    ' then status, then use mail.
                    sbQuery.AppendFormat("{0},{1},{2},", EntitySuperUser.ColumnNames.PASSWORD, "status", EntitySuperUser.ColumnNames.USE_MAIL)
                    sbQuery.AppendFormat("{0},license_serial) ", EntitySuperUser.ColumnNames.TELEFONO)
                    sbQuery.AppendFormat("values ({0},'{1}','{2}',", User.ChiefId, Funciones.sqlEscape(User.Code), Funciones.sqlEscape(User.Days))
                    sbQuery.AppendFormat("'{0}',{1},'{2}',", Funciones.sqlEscape(User.Email), User.FinalDay, Format(User.FinalHour, "yyyy-MM-dd HH:mm:ss"))
                    sbQuery.AppendFormat("{0},'{1}','{2}',", User.InitialDay, Format(User.InitialHour, "yyyy-MM-dd HH:mm:ss"), Funciones.sqlEscape(User.Initials))
                    sbQuery.AppendFormat("{0},'{1}','{2}',", User.Level, Funciones.sqlEscape(User.Login), Funciones.sqlEscape(User.Name))
                    ' The literal 'A' fills the status column named above in place of PositionId.
                    sbQuery.AppendFormat("'{0}','{1}',{2},", Funciones.Codifica_(Funciones.sqlEscape(User.Password)), "A", IIf(User.UseMail, 1, 0))
                    sbQuery.AppendFormat("'{0}','{1}')", Funciones.sqlEscape(User.Telefono), Funciones.sqlEscape(License))

                    Return sbQuery.ToString
                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_GET_INSERT_SCRIPT, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Has no Nothing check, so a Nothing user fails on its first field access and surfaces
        ''' through ERROR_GET_UPDATE_SCRIPT. Every listed column is overwritten. ChiefId is ignored
        ''' and set to NULL, status is forced to 'A', and PositionId is never written.
        ''' </summary>
        Public Function GetUpdateScript(ByVal User As CLS_SuperUserInfo) As String

            Dim Query As String

            Try
                Dim sbQuery As StringBuilder = New StringBuilder("update super_user set ")

                ' Formatting the text NULL into the unquoted slot gives a SQL NULL, so
                ' User.ChiefId never reaches the database.
                sbQuery.AppendFormat("{0} = {1},", EntitySuperUser.ColumnNames.CHIEF_ID, DirectCast("NULL", Object))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.CODE, Funciones.sqlEscape(User.Code))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.DAYS, Funciones.sqlEscape(User.Days))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.EMAIL, Funciones.sqlEscape(User.Email))
                sbQuery.AppendFormat("{0} = {1},", EntitySuperUser.ColumnNames.FINAL_DAY, User.FinalDay)
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.FINAL_HOUR, Format(User.FinalHour, "yyyy-MM-dd HH:mm:ss"))
                sbQuery.AppendFormat("{0} = {1},", EntitySuperUser.ColumnNames.INITIAL_DAY, User.InitialDay)
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.INITIAL_HOUR, Format(User.InitialHour, "yyyy-MM-dd HH:mm:ss"))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.INITIALS, Funciones.sqlEscape(User.Initials))
                sbQuery.AppendFormat("{0} = {1},", EntitySuperUser.ColumnNames.LEVEL, User.Level)
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.LOGIN, Funciones.sqlEscape(User.Login))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.NAME, Funciones.sqlEscape(User.Name))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.PASSWORD, Funciones.Codifica_(Funciones.sqlEscape(User.Password)))
                sbQuery.AppendFormat("{0} = {1},", "status", "'A'")
                sbQuery.AppendFormat("{0} = {1},", EntitySuperUser.ColumnNames.USE_MAIL, IIf(User.UseMail, 1, 0))
                sbQuery.AppendFormat("{0} = '{1}',", EntitySuperUser.ColumnNames.TELEFONO, Funciones.sqlEscape(User.Telefono))
                ' license_serial comes from the global CONFIG_CORP, not from the user, and is
                ' written unquoted. If CONFIG_CORP is Nothing this line throws, and the error is
                ' wrapped like any other.
                sbQuery.AppendFormat("license_serial = {0}", [GLOBAL].CONFIG_CORP.LicenseSerial)

                ' The row is chosen by Id, but the two extra conditions below can make the
                ' statement match no row.
                sbQuery.Append(" where ")
                sbQuery.AppendFormat("{0} = {1}", EntitySuperUser.ColumnNames.ID, User.Id)

                ' Rows whose status is 'I' are never updated.
                sbQuery.Append(" AND status <> 'I'")
                ' The update is skipped when any super_user row under the configured license
                ' serial, with a status other than 'D', has the same initials compared in upper
                ' case. For example, initials "ab" are blocked by an existing "AB".
                sbQuery.Append(String.Format(" AND NOT EXISTS (SELECT 1 FROM super_user U WHERE upper(U.initials)=upper('{0}') AND license_serial={1} and status <> 'D')", Funciones.sqlEscape(User.Initials), [GLOBAL].CONFIG_CORP.LicenseSerial))
                Query = sbQuery.ToString
                Return Query
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_GET_UPDATE_SCRIPT, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Places the insert script into the {0} slot of the INSERT_INTO_SUPER_USER resource text
        ''' and runs it as a scalar query. The first value the batch returns is converted with CInt
        ''' and becomes the result.
        ''' </summary>
        Public Function Insert(ByVal User As CLS_SuperUserInfo) As Integer

            Try
                If (User IsNot Nothing) Then

                    Dim Query As String = String.Format(GlobalResources.INSERT_INTO_SUPER_USER, GetInsertScript(User))

                    ' Assigning to the function name sets the value that the method returns.
                    Insert = CInt(SqlHelper.ExecuteScalar(Query, ConnectionString))
                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_INSERT_OPERATION, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Follows the same path as the single-argument Insert, but uses the License overload of
        ''' GetInsertScript.
        ''' </summary>
        Public Function Insert(ByVal User As CLS_SuperUserInfo, License As String) As Integer

            Try
                If (User IsNot Nothing) Then

                    Dim Query As String = String.Format(GlobalResources.INSERT_INTO_SUPER_USER, GetInsertScript(User, License))

                    Insert = CInt(SqlHelper.ExecuteScalar(Query, ConnectionString))
                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_INSERT_OPERATION, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Checks for Nothing before building the script, so a Nothing user is reported through
        ''' ERROR_UPDATE_OPERATION. The script fills the {0} slot of UPDATE_SUPER_USER, and the
        ''' scalar the batch returns becomes the result through CInt.
        ''' </summary>
        Public Function Update(ByVal User As CLS_SuperUserInfo) As Integer

            Try
                If (User IsNot Nothing) Then

                    Dim Query As String = String.Format(GlobalResources.UPDATE_SUPER_USER, GetUpdateScript(User))

                    Update = CInt(SqlHelper.ExecuteScalar(Query, ConnectionString))
                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_UPDATE_OPERATION, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Adds a condition only for fields that differ from a freshly built CLS_SuperUserInfo, so
        ''' a field equal to its default cannot be searched for. Text fields are compared after Trim
        ''' and ToUpper, but the condition itself uses the untrimmed, escaped value. FinalHour,
        ''' InitialHour, Telefono and UseMail are never used as filters. Returns Nothing, not an
        ''' empty list, when no row matches.
        ''' </summary>
        Public Function FindBy(ByVal User As CLS_SuperUserInfo) As List(Of CLS_SuperUserInfo)

            FindBy = Nothing

            Try
                If (User IsNot Nothing) Then
                    Dim Query As String
                    Dim Filter As New StringBuilder
                    Dim dtResults As DataTable
                    Dim UserFilter As New CLS_SuperUserInfo

                    With User
                        If Not .ChiefId = UserFilter.ChiefId Then
                            ' " AND " is added only when a condition already exists. For example,
                            ' ChiefId 4 and Level 2 give "<chief column> = 4 AND <level column> =
                            ' 2".
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.CHIEF_ID, .ChiefId))
                        End If

                        ' The default's Code must not be Nothing, because Trim is called on it
                        ' directly.
                        If Not .Code.ToString.Trim.ToUpper = UserFilter.Code.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.CODE, Funciones.sqlEscape(.Code)))
                        End If

                        If Not .Days.ToString.Trim.ToUpper = UserFilter.Days.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.DAYS, Funciones.sqlEscape(.Days)))
                        End If

                        If Not .Email.ToString.Trim.ToUpper = UserFilter.Email.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.EMAIL, Funciones.sqlEscape(.Email)))
                        End If

                        If Not .FinalDay = UserFilter.FinalDay Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.FINAL_DAY, .FinalDay))
                        End If

                        If Not .Id = UserFilter.Id Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.ID, .Id))
                        End If

                        If Not .InitialDay = UserFilter.InitialDay Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.INITIAL_DAY, .InitialDay))
                        End If

                        If Not .Initials.Trim.ToUpper = UserFilter.Initials.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.INITIALS, Funciones.sqlEscape(.Initials)))
                        End If

                        If Not .Level = UserFilter.Level Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.LEVEL, .Level))
                        End If

                        If Not .Login.Trim.ToUpper = UserFilter.Login.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.LOGIN, Funciones.sqlEscape(.Login)))
                        End If

                        If Not .Name.Trim.ToUpper = UserFilter.Name.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.NAME, Funciones.sqlEscape(.Name)))
                        End If

                        If Not .Password.Trim.ToUpper = UserFilter.Password.Trim.ToUpper Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            ' The password condition matches the stored form, because it applies
                            ' sqlEscape and then Codifica_ exactly as the insert and update
                            ' scripts do.
                            Filter.Append(String.Format("{0} = '{1}'", EntitySuperUser.ColumnNames.PASSWORD, Funciones.Codifica_(Funciones.sqlEscape(.Password))))
                        End If

                        If Not .PositionId = UserFilter.PositionId Then
                            If Filter.ToString.Trim <> String.Empty Then Filter.Append(" AND ")
                            Filter.Append(String.Format("{0} = {1}", EntitySuperUser.ColumnNames.POSITION_ID, .PositionId))
                        End If
                    End With

                    ' If every field equals its default, an empty string fills the filter slot of
                    ' GET_SUPER_USER_USING_FILTER, and the outcome depends on that resource text.
                    Query = String.Format(GlobalResources.GET_SUPER_USER_USING_FILTER, Filter.ToString)
                    dtResults = SqlHelper.ExecuteDatatable(Query, ConnectionString)

                    If dtResults IsNot Nothing AndAlso dtResults.Rows.Count > 0 Then
                        Dim Users As New List(Of CLS_SuperUserInfo)

                        ' Each row is mapped through GetEntityObject, so one row that fails to map
                        ' aborts the whole search.
                        For Each row As DataRow In dtResults.Rows
                            Users.Add(GetEntityObject(row))
                        Next

                        FindBy = Users

                    End If

                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format(GlobalResources.ERROR_FIND_BY_FUNCTION, ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

        ''' <summary>
        ''' Numeric and date columns holding DBNull are skipped and keep the defaults of a new info
        ''' object. Text columns are read through ToString.Trim, so DBNull becomes an empty string.
        ''' A missing column name throws, and the error is wrapped with this method's own literal
        ''' message rather than a resource string.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_SuperUserInfo

            Try
                If (Row IsNot Nothing) Then

                    Dim User As New CLS_SuperUserInfo

                    With User
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.CHIEF_ID)) Then .ChiefId = CInt(Row(EntitySuperUser.ColumnNames.CHIEF_ID))
                        .Code = Row(EntitySuperUser.ColumnNames.CODE).ToString.Trim
                        .Days = Row(EntitySuperUser.ColumnNames.DAYS).ToString.Trim
                        .Email = Row(EntitySuperUser.ColumnNames.EMAIL).ToString.Trim
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.FINAL_DAY)) Then .FinalDay = CShort(Row(EntitySuperUser.ColumnNames.FINAL_DAY))
                        ' The hour is taken only when IsDate accepts the value. Otherwise
                        ' FinalHour keeps its default.
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.FINAL_HOUR)) AndAlso IsDate(Row(EntitySuperUser.ColumnNames.FINAL_HOUR)) Then .FinalHour = CDate(Row(EntitySuperUser.ColumnNames.FINAL_HOUR))
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.ID)) Then .Id = CInt(Row(EntitySuperUser.ColumnNames.ID))
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.INITIAL_DAY)) Then .InitialDay = CShort(Row(EntitySuperUser.ColumnNames.INITIAL_DAY))
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.INITIAL_HOUR)) AndAlso IsDate(Row(EntitySuperUser.ColumnNames.INITIAL_HOUR)) Then .InitialHour = CDate(Row(EntitySuperUser.ColumnNames.INITIAL_HOUR))
                        .Initials = Row(EntitySuperUser.ColumnNames.INITIALS).ToString.Trim
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.LEVEL)) Then .Level = CInt(Row(EntitySuperUser.ColumnNames.LEVEL))
                        .Login = Row(EntitySuperUser.ColumnNames.LOGIN).ToString.Trim
                        .Name = Row(EntitySuperUser.ColumnNames.NAME).ToString.Trim
                        ' Decodifica_ reverses the Codifica_ applied when the password was
                        ' written.
                        .Password = Funciones.Decodifica_(Row(EntitySuperUser.ColumnNames.PASSWORD).ToString.Trim)
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.TELEFONO)) Then .Telefono = Row(EntitySuperUser.ColumnNames.TELEFONO).ToString.Trim
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.POSITION_ID)) Then .PositionId = CInt(Row(EntitySuperUser.ColumnNames.POSITION_ID))
                        ' UseMail becomes True only when the column equals 1. Any other value, or
                        ' DBNull, leaves the default in place.
                        If Not IsDBNull(Row(EntitySuperUser.ColumnNames.USE_MAIL)) AndAlso Row(EntitySuperUser.ColumnNames.USE_MAIL) = 1 Then .UseMail = True
                    End With

                    Return User

                Else
                    Throw New Exception(ERROR_PARAMETERS_NULL)
                End If
            Catch ex As Exception
                Dim message As String = String.Format("Error al generar entidad de super usuario con el siguiente mensaje: {0}", ex.Message)
                Console.WriteLine(message)
                Throw New Exception(message)
            End Try

        End Function

#End Region

    End Class

End Namespace
