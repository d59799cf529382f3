Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports System.Text

Namespace ABCP.DataLayer
''' <summary>
''' Data-access class for user records: it reads rows into CLS_UserInfo objects and builds, runs and
''' returns SQL text through SqlHelper. Every public method catches any exception, writes a
''' formatted message to the console and throws a new Exception whose message embeds ex.Message. The
''' original exception is not attached, so callers see only that text.
''' </summary>
Public Class CLS_User
    ''' <summary>
    ''' Every query method passes this value to SqlHelper. It is set once by a constructor and read
    ''' on each call.
    ''' </summary>
    Public Property ConnectionString As String
    Public Sub New()
        ' The value is copied only when [GLOBAL].CONFIG exists; otherwise ConnectionString stays
        ' Nothing until the property is assigned.
        If [GLOBAL].CONFIG IsNot Nothing Then Me.ConnectionString = [GLOBAL].CONFIG.PassConnectionString
    End Sub
    Public Sub New(ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub


    ''' <summary>
    ''' Looks a user up by numeric Id and returns Nothing when the query yields no table or no rows.
    ''' </summary>
    Public Function GetEntityObject(Id As Integer) As CLS_UserInfo

        Dim mensaje As String
        Dim obj_Usuario As CLS_UserInfo = Nothing
        Try
            ' The integer Id is formatted straight into the query text; no escaping is needed for
            ' an Integer.
            Dim sqlQuery = String.Format(Global.p.a(112636385), Id)
            Dim dt_data As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
            If dt_data IsNot Nothing AndAlso dt_data.Rows.Count > 0 Then
                ' Only the first row is mapped, even when the query returns several. Mapping goes
                ' through the DataRow overload, so its rules for nulls and trimming apply here
                ' too.
                obj_Usuario = Me.GetEntityObject(dt_data.Rows.Item(0))
            End If

        Catch ex As Exception
            ' A failure raised inside the DataRow overload arrives here already wrapped, so its
            ' message is formatted a second time with the same format.
            mensaje = String.Format(Global.p.a(112636872), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
        Return obj_Usuario
    End Function

    ''' <summary>
    ''' Looks a user up by name, using the same column key that the DataRow overload reads into
    ''' Login. It returns Nothing when nothing matches.
    ''' </summary>
    Public Function GetEntityObject(UserName As String) As CLS_UserInfo

        Dim mensaje As String
        Dim obj_Usuario As CLS_UserInfo = Nothing
        Try
            ' The user name goes through Funciones.sqlEscape before it is placed in the text,
            ' unlike the Integer Id in the other overload.
            Dim sqlQuery = String.Format(Global.p.a(112636308), Global.p.a(112639823), Funciones.sqlEscape(UserName))
            Dim dt_data As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)
            If dt_data IsNot Nothing AndAlso dt_data.Rows.Count > 0 Then
                obj_Usuario = Me.GetEntityObject(dt_data.Rows.Item(0))
            End If

        Catch ex As Exception
            mensaje = String.Format(Global.p.a(112636872), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
        Return obj_Usuario
    End Function

    ''' <summary>
    ''' Maps one row into a new CLS_UserInfo. Text columns are converted with ToString and Trim, so
    ''' a DBNull there becomes an empty string rather than Nothing. Numeric and date columns are
    ''' assigned only when not DBNull, otherwise the property keeps the CLS_UserInfo default.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_UserInfo

        Dim mensaje As String

        Try

            ' A Nothing row throws inside the Try, so it is caught by this method's own Catch and
            ' rewrapped before leaving.
            If Row IsNot Nothing Then
                Dim obj_Usuario As New CLS_UserInfo
                With obj_Usuario

                    ' CInt and CShort on a value of another type throw, and that error is wrapped
                    ' by the Catch below like any other.
                    If Not IsDBNull(Row(Global.p.a(112639541))) Then
                        .ChiefId = CInt(Row(Global.p.a(112639541)))
                    End If

                    .Code = Row(Global.p.a(112639544)).ToString().Trim

                    .Days = Row(Global.p.a(112639947)).ToString().Trim

                    .Email = Row(Global.p.a(112639978)).ToString().Trim

                    If Not IsDBNull(Row(Global.p.a(112639998))) Then
                        .FinalDay = CShort(Row(Global.p.a(112639998)))
                    End If

                    ' Both hour columns need a non-null value that IsDate accepts. Anything else
                    ' leaves FinalHour and InitialHour at their defaults instead of failing.
                    If Not IsDBNull(Row(Global.p.a(112639873))) AndAlso IsDate(Row(Global.p.a(112639873))) Then
                        .FinalHour = CDate(Row(Global.p.a(112639873)))
                    End If

                    If Not IsDBNull(Row(Global.p.a(112638117))) Then
                        .Id = CInt(Row(Global.p.a(112638117)))
                    End If

                    If Not IsDBNull(Row(Global.p.a(112639891))) Then
                        .InitialDay = CShort(Row(Global.p.a(112639891)))
                    End If

                    If Not IsDBNull(Row(Global.p.a(112639910))) AndAlso IsDate(Row(Global.p.a(112639910))) Then
                        .InitialHour = CDate(Row(Global.p.a(112639910)))
                    End If

                    .Initials = Row(Global.p.a(112639912)).ToString().Trim

                    If Not IsDBNull(Row(Global.p.a(112639931))) Then
                        .Level = CInt(Row(Global.p.a(112639931)))
                    End If

                    .Login = Row(Global.p.a(112639823)).ToString.Trim
                    .Name = Row(Global.p.a(112639827)).ToString().Trim
                    ' The stored password goes through Decodifica_ before it reaches the object.
                    ' The insert and update scripts apply Funciones.Codifica_ on the way back, so
                    ' a round trip depends on the two matching.
                    .Password = Decodifica_(Row(Global.p.a(112639844)).ToString().Trim)

                    If Not IsDBNull(Row(Global.p.a(112639848))) Then
                        .PositionId = CInt(Row(Global.p.a(112639848)))
                    End If

                    ' UseMail is set to True only when the column equals 1; every other value, and
                    ' DBNull, leaves the default untouched.
                    If Not IsDBNull(Row(Global.p.a(112639867))) AndAlso Row(Global.p.a(112639867)) = 1 Then
                        .UseMail = True
                    End If

                End With

                Return obj_Usuario

            Else
                Throw New Exception(Global.p.a(112633439))
            End If


        Catch ex As Exception
            mensaje = String.Format(Global.p.a(112636872), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try

    End Function

    ''' <summary>
    ''' Builds insert text in two halves from ten Appends. The first five each add three column
    ''' keys, 15 in all, from ChiefId through UseMail. The next five add the 15 values in exactly
    ''' the same order. Id is not among the columns. Reordering or adding a field means changing
    ''' both halves in step.
    ''' </summary>
    Public Function GetInsertScript(User As CLS_UserInfo) As String

        Try
            If User IsNot Nothing Then
                Dim obj_SbQuery As New StringBuilder()

                ' The first and last key Appends use their own formats, and the three middle ones
                ' share one; the value Appends follow the same pattern.
                obj_SbQuery.Append(String.Format(Global.p.a(112636228), Global.p.a(112639541), Global.p.a(112639544), Global.p.a(112639947)))
                obj_SbQuery.Append(String.Format(Global.p.a(112639952), Global.p.a(112639978), Global.p.a(112639998), Global.p.a(112639873)))
                obj_SbQuery.Append(String.Format(Global.p.a(112639952), Global.p.a(112639891), Global.p.a(112639910), Global.p.a(112639912)))
                obj_SbQuery.Append(String.Format(Global.p.a(112639952), Global.p.a(112639931), Global.p.a(112639823), Global.p.a(112639827)))
                obj_SbQuery.Append(String.Format(Global.p.a(112636264), Global.p.a(112639844), Global.p.a(112639848), Global.p.a(112639867)))

                obj_SbQuery.Append(String.Format(Global.p.a(112636162) _
                                                 , User.ChiefId _
                                                 , Funciones.sqlEscape(User.Code) _
                                                 , Funciones.sqlEscape(User.Days)))
                ' FinalHour and InitialHour are rendered with the same Format pattern in this
                ' script and in the update script, so the two stay consistent.
                obj_SbQuery.Append(String.Format(Global.p.a(112639188) _
                                                 , Funciones.sqlEscape(User.Email) _
                                                 , User.FinalDay _
                                                 , Format(User.FinalHour, Global.p.a(112639210))))
                obj_SbQuery.Append(String.Format(Global.p.a(112639227) _
                                                 , User.InitialDay _
                                                 , Format(User.InitialHour, Global.p.a(112639210)) _
                                                 , Funciones.sqlEscape(User.Initials)))
                obj_SbQuery.Append(String.Format(Global.p.a(112639227) _
                                                 , User.Level _
                                                 , Funciones.sqlEscape(User.Login) _
                                                 , Funciones.sqlEscape(User.Name)))


                ' The password is encoded with Funciones.Codifica_ and only then escaped. UseMail
                ' becomes 1 or 0, the same encoding that the row mapper reads back.
                obj_SbQuery.Append(String.Format(Global.p.a(112636193) _
                                                 , Funciones.sqlEscape(Funciones.Codifica_(User.Password)) _
                                                 , User.PositionId _
                                                 , IIf(User.UseMail, 1, 0)))
                Return obj_SbQuery.ToString()
            Else
                ' This throw is caught by the Catch below and rewrapped with the insert-script
                ' message.
                Throw New Exception(Global.p.a(112633439))
            End If

        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112639163), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
    End Function
    ''' <summary>
    ''' Builds update text as one key/value pair per field. The final Append pairs the Id key with
    ''' User.Id, so Id selects the row instead of being assigned. There is no Nothing check: a
    ''' Nothing User fails on the first property access, and that error is wrapped by the Catch.
    ''' </summary>
    Public Function GetUpdateScript(User As CLS_UserInfo) As String
        Try
            Dim obj_SbQuery As New StringBuilder()

            ' The pair formats are split by value type: 112632333 wraps escaped text and formatted
            ' hours, and 112632345 wraps numbers. The first field, the UseMail field and the Id
            ' part each use their own format.
            obj_SbQuery.Append(String.Format(Global.p.a(112639480), Global.p.a(112639541), User.ChiefId))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639544), Funciones.sqlEscape(User.Code)))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639947), Funciones.sqlEscape(User.Days)))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639978), Funciones.sqlEscape(User.Email)))
            obj_SbQuery.Append(String.Format(Global.p.a(112632345), Global.p.a(112639998), User.FinalDay))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639873), Format(User.FinalHour, Global.p.a(112639210))))
            obj_SbQuery.Append(String.Format(Global.p.a(112632345), Global.p.a(112639891), User.InitialDay))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639910), Format(User.InitialHour, Global.p.a(112639210))))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639912), Funciones.sqlEscape(User.Initials)))
            obj_SbQuery.Append(String.Format(Global.p.a(112632345), Global.p.a(112639931), User.Level))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639823), Funciones.sqlEscape(User.Login)))
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639827), Funciones.sqlEscape(User.Name)))
            ' The password is encoded and escaped the same way as in the insert script.
            obj_SbQuery.Append(String.Format(Global.p.a(112632333), Global.p.a(112639844), Funciones.sqlEscape(Funciones.Codifica_(User.Password))))
            obj_SbQuery.Append(String.Format(Global.p.a(112632345), Global.p.a(112639848), User.PositionId))
            obj_SbQuery.Append(String.Format(Global.p.a(112633847), Global.p.a(112639867), IIf(User.UseMail, 1, 0)))
            obj_SbQuery.Append(String.Format(Global.p.a(112638338), Global.p.a(112638117), User.Id))
            Return obj_SbQuery.ToString()

        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112636599), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try
    End Function


    ''' <summary>
    ''' Wraps the insert text in a further format and runs it with ExecuteScalar. The scalar goes
    ''' through CInt: Nothing becomes 0, while DBNull or non-numeric text throws and is rewrapped
    ''' below.
    ''' </summary>
    Public Function Insert(User As CLS_UserInfo) As Integer
        Dim Id As Integer
        Try
            If User IsNot Nothing Then
                ' GetInsertScript wraps its own errors, so an error raised there reaches the
                ' caller formatted twice.
                Dim query As String = String.Format(Global.p.a(112638272), GetInsertScript(User))
                Id = CInt(SqlHelper.ExecuteScalar(query, ConnectionString))
            Else
                Throw New Exception(Global.p.a(112633439))
            End If
        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112636503), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try

        Return Id
    End Function
    ''' <summary>
    ''' Runs the update text inside its own wrapping format. The returned Integer is whatever scalar
    ''' that combined script produces, passed through CInt as in Insert.
    ''' </summary>
    Public Function Update(User As CLS_UserInfo) As Integer
        Dim Id As Integer
        Try
            If User IsNot Nothing Then
                Dim script As String = String.Format(Global.p.a(112639687), GetUpdateScript(User))
                Id = CInt(SqlHelper.ExecuteScalar(script, ConnectionString))
            Else
                Throw New Exception(Global.p.a(112633439))
            End If
        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112636512), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try

        Return Id
    End Function


    ''' <summary>
    ''' Query by example: each field of the probe is compared with a freshly built CLS_UserInfo, and
    ''' only fields that differ add a condition. FinalHour, InitialHour and UseMail are never used
    ''' as filters. The method returns Nothing rather than an empty list when no row matches.
    ''' </summary>
    Public Function FindBy(User As CLS_UserInfo) As List(Of CLS_UserInfo)


        Dim lista As List(Of CLS_UserInfo) = Nothing


        Try
            If User IsNot Nothing Then
                ' The default probe supplies the "unset" value for every field. Text comparisons
                ' trim and uppercase both sides, so a probe value differing from the default only
                ' in case or outer spaces adds no condition.
                Dim DefaultUser As New CLS_UserInfo

                Dim _sqlWhere As New StringBuilder()

                With User

                    If .ChiefId <> DefaultUser.ChiefId Then
                        ' The separator is appended only when the builder already holds text. For
                        ' example, a probe that differs from the default only in Level produces a
                        ' single condition with no separator, and one differing in ChiefId and
                        ' Level produces two conditions joined once.
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112639541), .ChiefId))
                    End If

                    If .Code.ToString().Trim().ToUpper() <> DefaultUser.Code.Trim().ToUpper() Then

                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))


                        ' Text fields are escaped and use format 112636537, while numeric fields
                        ' such as ChiefId use 112639646.
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639544), sqlEscape(.Code)))

                    End If

                    If .Days.ToString().Trim().ToUpper() <> DefaultUser.Days.Trim().ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639947), sqlEscape(.Days)))
                    End If

                    If .Email.ToString().Trim().ToUpper() <> DefaultUser.Email.Trim().ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639978), sqlEscape(.Email)))
                    End If

                    If .FinalDay <> DefaultUser.FinalDay Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112639998), .FinalDay))
                    End If

                    If .Id <> DefaultUser.Id Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        ' Id takes part only here. Setting Id on an otherwise default probe
                        ' filters by that single value.
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112638117), .Id))
                    End If

                    If .InitialDay <> DefaultUser.InitialDay Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112639891), .InitialDay))
                    End If

                    If .Initials.Trim.ToUpper() <> DefaultUser.Initials.Trim.ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639912), sqlEscape(.Initials)))
                    End If

                    If .Level <> DefaultUser.Level Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112639931), .Level))
                    End If

                    If .Login.Trim.ToUpper() <> DefaultUser.Login.Trim.ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639823), sqlEscape(.Login)))
                    End If

                    If .Name.Trim.ToUpper() <> DefaultUser.Name.Trim.ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639827), sqlEscape(.Name)))
                    End If

                    If .Password.Trim.ToUpper() <> DefaultUser.Password.Trim.ToUpper() Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        ' The probe password goes through CLS_Encryption.Encrypt and then
                        ' sqlEscape before it is compared with the stored column.
                        _sqlWhere.Append(String.Format(Global.p.a(112636537), Global.p.a(112639844), sqlEscape(CLS_Encryption.Encrypt(.Password))))
                    End If

                    If .PositionId <> DefaultUser.PositionId Then
                        If _sqlWhere.ToString().Trim() <> String.Empty Then _sqlWhere.Append(Global.p.a(112639626))
                        _sqlWhere.Append(String.Format(Global.p.a(112639646), Global.p.a(112639848), .PositionId))
                    End If

                End With

                ' The condition text is formatted into the query even when the builder is empty,
                ' that is, when the probe equals the defaults in every checked field.
                Dim sqlQuery As String = String.Format(Global.p.a(112636439), _sqlWhere.ToString())

                Dim dt_data As DataTable = SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)

                If dt_data IsNot Nothing AndAlso dt_data.Rows.Count > 0 Then

                    lista = New List(Of CLS_UserInfo)()
                    ' Each row is mapped through the DataRow overload. One failing row aborts the
                    ' whole search, and its error is wrapped again by this Catch.
                    For Each row As DataRow In dt_data.Rows
                        lista.Add(GetEntityObject(row))
                    Next

                End If
            Else
                Throw New Exception(Global.p.a(112633439))
            End If
        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112636479), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try


        Return lista
    End Function

    ''' <summary>
    ''' Runs one fixed query with no parameters and returns the DataTable exactly as SqlHelper gives
    ''' it, which may be Nothing.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim dt_data As DataTable
        Try

            dt_data = SqlHelper.ExecuteDatatable(Global.p.a(112636217), ConnectionString)

        Catch ex As Exception
            Dim mensaje As String = String.Format(Global.p.a(112637590), ex.Message)
            Console.WriteLine(mensaje)
            Throw New Exception(mensaje)
        End Try

        Return dt_data
    End Function

End Class
End Namespace
