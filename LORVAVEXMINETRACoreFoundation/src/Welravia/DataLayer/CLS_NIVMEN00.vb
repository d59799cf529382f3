' Reads and writes menu rows of the NIVMEN00 table by building SQL text from CLS_MenuInfo fields
' and running it against ConnectionString through SQLDisconectedSchema or SqlHelper.
' GetInsertScript supplies the INSERT text both to Insert and to CreateMenuItem, and
' GetEntityObject(DataRow) turns each fetched row back into a CLS_MenuInfo for GetEntityObject(Id)
' and FindBy. Delete follows MENPAD parent links downward so child menus are removed before their
' parent. CreateMenuItem chains code generation, the insert, segopc00 rows for level-1 users and
' an opcfil00 option on one connection and transaction. Most methods log a failure's message to
' the console and rethrow it as a new Exception prefixed with "Error".
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Text
Imports LORVAVEX.EVRERA
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Namespace Welravia.DataLayer
''' <summary>
''' Its only state is ConnectionString, which each method hands to the helper it calls, except the
''' inner steps of CreateMenuItem, which run on a single connection and transaction.
''' </summary>
Public Class CLS_NIVMEN00

#Region "Connection Strings"

    ''' <summary>
    ''' Set by the constructors; the parameterless one leaves it Nothing when CONFIG is Nothing.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Takes the connection string from the shared CONFIG object when one exists.
    ''' </summary>
    Public Sub New()
        If Not CONFIG Is Nothing Then
            ConnectionString = CONFIG.WelraviaConnectionString
        End If
    End Sub

    Public Sub New(ConnectionString As String)
        Me.ConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Builds the INSERT text for one menu without running it. Text fields pass through
    ''' PROCNASA.Funciones.sqlEscape and numbers are concatenated as they are. PRGFIL is always 0.
    ''' The column-to-property mapping (MENDES is OptionName, MENSHR is Description, PRGMEN is
    ''' Permit, PRG_MEN is IsShortcut, PRGSHT is ProgramCode) is the same one Update and
    ''' GetEntityObject(DataRow) use, so a change here must be mirrored there.
    ''' </summary>
    Public Function GetInsertScript(Menu As CLS_MenuInfo) As String
        If Not Menu Is Nothing Then
            With Menu
                ' The id is one past the highest id in NIVMEN00 (1 in an empty table), not Menu.Id.
                ' Booleans are written as 1 or 0.
                GetInsertScript = "INSERT INTO NIVMEN00 (id, MENPAD, NIVCOD, MENDES, MENSHR,MENACT,PRGSYS,PRGMEN,PRG_MEN,PRGSHT,PRGFIL) VALUES((SELECT ISNULL(MAX(id), 0) + 1 FROM NIVMEN00), " _
                & .ParentId & ",'" & PROCNASA.Funciones.sqlEscape(.Code) & "','" & PROCNASA.Funciones.sqlEscape(.OptionName) & "','" & PROCNASA.Funciones.sqlEscape(.Description) & "'," _
                & IIf(.IsActive, 1, 0) & "," & .SystemId & "," & .Permit & "," & IIf(.IsShortcut, 1, 0) & ",'" & PROCNASA.Funciones.sqlEscape(.ProgramCode) & "',0)"
            End With
        Else
            Throw New Exception("Object isn't instantiated.")
        End If

    End Function

    ''' <summary>
    ''' New
    ''' </summary>
    ''' <param name="Menu">menu</param>
    Public Function Insert(Menu As CLS_MenuInfo) As Int32

        Dim Str As String
        Dim Sql As String
        Dim Result As Int32

        Try

            ' A Nothing Menu throws inside GetInsertScript, and the catch below rewraps it as
            ' "Error Object isn't instantiated.".
            Sql = GetInsertScript(Menu)

            Result = SQLDisconectedSchema.ExecuteScalar(Sql, ConnectionString)


            Return Result
        Catch ex As Exception
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            ' A new Exception keeps only the message, so the original type and stack trace are
            ' lost and callers can only match on the text.
            Throw New Exception(Str)
        End Try

    End Function

    ''' <summary>
    ''' menu a modificar
    ''' </summary>
    ''' <param name="Menu">Objeto de menú</param>
    Public Function Update(Menu As CLS_MenuInfo) As Int32

        Dim Sql As String

        Try

            If Not Menu Is Nothing Then
                With Menu
                    ' Unlike Insert, the row is chosen by Menu.Id, and every mapped column is
                    ' overwritten with the object's current values. An Id with no row changes
                    ' nothing. PRGFIL is left as it is.
                    Sql = String.Format("update NIVMEN00 Set MENPAD={0},NIVCOD='{1}',MENDES='{2}',MENSHR='{3}',MENACT={4},PRGSYS={5},PRGMEN={6},PRG_MEN={7},PRGSHT='{8}' where Id={9}",
                                        .ParentId, PROCNASA.Funciones.sqlEscape(.Code), PROCNASA.Funciones.sqlEscape(.OptionName), PROCNASA.Funciones.sqlEscape(.Description), IIf(.IsActive, 1, 0), .SystemId, .Permit, IIf(.IsShortcut, 1, 0), PROCNASA.Funciones.sqlEscape(.ProgramCode), .Id)

                End With
            Else
                Throw New Exception("Object isn't instantiated.")
            End If

            ' Returns the count that SQLDisconectedSchema.ExecuteNonQuery reports for the update.
            Return SQLDisconectedSchema.ExecuteNonQuery(Sql, ConnectionString)
        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            Throw New Exception(Str)
        End Try
    End Function

    ''' <summary>
    ''' delete de NIVMEN00
    ''' </summary>
    ''' <param name="Menu">MenuInfo</param>
    Public Function Delete(Menu As CLS_MenuInfo) As Int32

        Try
            ' An Id of zero or less is rejected with the same message as a missing object.
            If Not Menu Is Nothing AndAlso Menu.Id > 0 Then
                Return Delete(Menu.Id)
            Else
                Throw New Exception("Object isn't instantiated.")
            End If


        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            Throw New Exception(Str)
        End Try
    End Function

    ''' <summary>
    ''' Removes a menu and its whole subtree. It first reads the rows whose MENPAD is MenuId and
    ''' calls itself on each one, then deletes the row itself. segopc00 and opcfil00 rows are
    ''' deleted only in the branch for a menu with no children. Example: menu 5 has one child, 8.
    ''' Delete(5) runs Delete(8), which clears segopc00, opcfil00 and NIVMEN00 for 8, and then
    ''' NIVMEN00 row 5 is removed.
    ''' </summary>
    Public Function Delete(MenuId As Int32) As Int32
        Dim Sql As String

        Try

            Sql = String.Format("select * from NIVMEN00 where MENPAD={0}", MenuId.ToString())

            Dim dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString)
            If Not dt Is Nothing Then
                If dt.Rows.Count > 0 Then
                    For Each R As DataRow In dt.Rows
                        ' The results of the recursive calls are discarded. R("id") is an Object
                        ' and converts to Int32 on the call, which picks this overload.
                        Delete(R("id"))
                    Next
                Else
                    Sql = String.Format("delete from segopc00 where Menid={0}", MenuId.ToString())
                    SqlHelper.ExecuteNonQuery(Sql, ConnectionString)

                    Sql = String.Format("delete from opcfil00 where menid={0}", MenuId.ToString())
                    SqlHelper.ExecuteNonQuery(Sql, ConnectionString)

                End If
                ' Runs after the child loop, so children are gone before their parent row. The
                ' value returned is the row count of this delete only.
                Sql = String.Format("delete from NIVMEN00 where id={0}", MenuId)
                Return SqlHelper.ExecuteNonQuery(Sql, ConnectionString)
            End If
        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            Throw New Exception(Str)
        End Try
    End Function

#End Region

#Region "Select methods"

    ''' <summary>
    ''' A missing id yields a new empty CLS_MenuInfo rather than Nothing, so a miss cannot be told
    ''' from a hit by a Nothing check.
    ''' </summary>
    Public Function GetEntityObject(Id As Int32) As CLS_MenuInfo
        Dim Status As CLS_MenuInfo = Nothing
        Dim Sql As String

        Try
            Sql = "select * from NIVMEN00 where id=" & Id
            Dim dt = SQLDisconectedSchema.ExecuteDatatable(Sql, ConnectionString)
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                Status = GetEntityObject(dt.Rows(0))
            Else
                Return New CLS_MenuInfo
            End If

        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            Throw New Exception(Str)
        End Try
        Return Status
    End Function

    ''' <summary>
    ''' Maps one NIVMEN00 row to a CLS_MenuInfo. Numeric and flag columns are copied only when not
    ''' DBNull, otherwise they keep the CLS_MenuInfo defaults. Text columns become trimmed strings,
    ''' and DBNull becomes an empty string through ToString. MENACT and PRG_MEN are read back from
    ''' the 1/0 written by GetInsertScript and Update.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_MenuInfo

        Try

            If Not Row Is Nothing Then
                Dim Menu As New CLS_MenuInfo

                With Menu
                    If Not IsDBNull(Row("id")) Then
                        Menu.Id = Row("id")
                    End If
                    If Not IsDBNull(Row("MENPAD")) Then
                        .ParentId = Row("MENPAD")
                    End If
                    .Code = Row("NIVCOD").ToString().Trim()
                    .OptionName = Row("MENDES").ToString().Trim()
                    .Description = Row("MENSHR").ToString().Trim()

                    If Not IsDBNull(Row("MENACT")) Then
                        .IsActive = Row("MENACT")
                    End If
                    If Not IsDBNull(Row("PRGSYS")) Then
                        .SystemId = Row("PRGSYS")
                    End If
                    If Not IsDBNull(Row("PRGMEN")) Then
                        .Permit = Row("PRGMEN")
                    End If
                    If Not IsDBNull(Row("PRG_MEN")) Then
                        .IsShortcut = Row("PRG_MEN")
                    End If
                    .ProgramCode = Row("PRGSHT").ToString().Trim()
                End With
                Return Menu
            Else
                Throw New Exception("Object isn't instantiated.")
            End If
        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            ' GetEntityObject(Id) and FindBy wrap this again, so a failure here reaches their
            ' callers as "Error Error <message>".
            Throw New Exception(Str)
        End Try
    End Function


    ''' <summary>
    ''' SQL generico
    ''' </summary>
    Public Function FindBy(Menu As CLS_MenuInfo) As List(Of CLS_MenuInfo)
        ' Query by example. Each field of Menu that differs from a freshly built CLS_MenuInfo adds
        ' one equality condition, and the conditions are joined with AND. IsActive and IsShortcut
        ' never filter. Example: a Menu with only ParentId set to 3 gives "select * from NIVMEN00
        ' where 1=1  AND MENPAD=3 ".
        Dim Status As List(Of CLS_MenuInfo) = Nothing
        Dim Sql As String

        Try
            If Not Menu Is Nothing Then
                Dim Aux As New CLS_MenuInfo
                Dim Str As New StringBuilder
                With Menu
                    ' Text fields are trimmed and upper-cased only for this "was it set" test, so
                    ' a value that differs from the default only in case or spaces adds no
                    ' condition. When a condition is added, it uses the untrimmed value.
                    ' ProgramCode is compared exactly as it stands.
                    If Not .Code.Trim().ToUpper() = Aux.Code.Trim().ToUpper() Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("NIVCOD='{0}'", PROCNASA.Funciones.sqlEscape(.Code)))
                    End If
                    If Not .Description.Trim().ToUpper() = Aux.Description.Trim().ToUpper() Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("MENSHR='{0}'", PROCNASA.Funciones.sqlEscape(.Description)))
                    End If
                    If Not .Id = Aux.Id Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("id={0}", .Id))
                    End If
                    If Not .ParentId = Aux.ParentId Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("MENPAD={0}", .ParentId))
                    End If
                    If Not .OptionName.Trim().ToUpper() = Aux.OptionName.Trim().ToUpper() Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("MENDES='{0}'", PROCNASA.Funciones.sqlEscape(.OptionName)))
                    End If
                    If Not .Permit = Aux.Permit Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("PRGMEN={0}", .Permit))
                    End If
                    If Not .ProgramCode = Aux.ProgramCode Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("PRGSHT='{0}'", PROCNASA.Funciones.sqlEscape(.ProgramCode)))
                    End If
                    If Not .ProgramCode = Aux.ProgramCode Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("PRGSHT='{0}'", PROCNASA.Funciones.sqlEscape(.ProgramCode)))
                    End If
                    If Not .SystemId = Aux.SystemId Then
                        If Not String.IsNullOrEmpty(Str.ToString().Trim()) Then
                            Str.Append(" AND ")
                        End If
                        Str.Append(String.Format("PRGSYS={0}", .SystemId))
                    End If

                End With

                ' The leading AND is added only when there are conditions, so the fixed "where
                ' 1=1" keeps the statement valid with none, and an all-default Menu selects every
                ' row.
                If Str.ToString().Trim() <> String.Empty Then
                    Str = New StringBuilder(String.Format(" AND {0}", Str.ToString()))
                End If

                Sql = String.Format("select * from NIVMEN00 where 1=1 {0} ", Str.ToString())
                Dim dt = SqlHelper.ExecuteDatatable(Sql, ConnectionString)

                ' No matching rows returns Nothing, not an empty list.
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    Dim list As New List(Of CLS_MenuInfo)

                    For Each R As DataRow In dt.Rows
                        list.Add(GetEntityObject(R))
                    Next
                    Status = list
                Else
                    Return Status
                End If

            Else
                ' A Nothing Menu is only logged, and the method returns Nothing instead of
                ' throwing.
                Console.WriteLine("Object isn't instantiated.")
            End If
        Catch ex As Exception
            Dim Str As String
            Str = String.Format("Error {0}", ex.Message)
            Console.WriteLine(Str)
            Throw New Exception(Str)
        End Try
        Return Status
    End Function

#End Region

#Region "Extra"

    ''' <summary>
    ''' Crea un menu con su respectiva opcion, en el caso de agregar un item menu y lo marca
    ''' para que salga en el menu del sistema.
    ''' </summary>
    ''' <param name="MenuConfig">Full entity of NIVMEN00(Menu)</param>
    ''' <param name="OptionConfig">Full entity of OPCFIL00(Menu option)</param>
    Public Function CreateMenuItem(MenuConfig As CLS_MenuInfo, OptionConfig As CLS_MenuOptionInfo) As Int32
        Dim Str As StringBuilder
        Dim Sql As String
        Dim SQLCon As SqlConnection
        ' Result is an untyped Object because it holds whatever ExecuteScalar returns. The numeric
        ' checks and the Result >= 0 test below depend on late binding.
        Dim Result
        Dim Trans As SqlTransaction
        Dim _codeError As Boolean

        Try

            ' With a Nothing MenuConfig nothing runs and the function ends without a value, which
            ' returns 0.
            If Not MenuConfig Is Nothing Then
                Result = Nothing
                ' When SqlHelper.CHKConnections is set, the connection and transaction come from
                ' GetCHKConnections, and this method never commits, rolls back or closes them.
                ' Otherwise it opens its own connection and a ReadCommitted transaction, and ends
                ' both in the Finally block.
                If Not SqlHelper.CHKConnections Is Nothing Then
                    With SqlHelper.GetCHKConnections(ConnectionString)
                        SQLCon = .Item1
                        Trans = .Item2
                    End With
                Else
                    SQLCon = New SqlConnection(ConnectionString)
                    SQLCon.Open()
                    Trans = SQLCon.BeginTransaction(IsolationLevel.ReadCommitted)
                End If

                Try

#Region "CREATE MENU"


                    ' MAX(NIVCOD) is a string maximum among siblings with the same MENPAD. It runs
                    ' inside the transaction, so it sees rows inserted earlier in the same
                    ' transaction.
                    Sql = String.Format("SELECT MAX(NIVCOD) FROM NIVMEN00 WHERE MENPAD ={0}", MenuConfig.ParentId)
                    Dim NIVCOD = SqlHelper.ExecuteScalar(Sql, SQLCon, Trans)

                    ' The new code takes the greatest sibling code by string order and raises its
                    ' last character by one, e.g. "A0103" becomes "A0104"; a last "9" becomes "0"
                    ' and raises the character before it, e.g. "A0109" becomes "A0110".
                    If Not NIVCOD Is Nothing AndAlso Not IsDBNull(NIVCOD) AndAlso CStr(NIVCOD).Length > 0 Then
                        'get last code
                        Dim chars As Char() = CStr(NIVCOD).ToCharArray()
                        'increment the code
                        If chars(chars.Length - 1) = "9"c Then
                            chars.SetValue("0"c, chars.Length - 1)
                            chars.SetValue(Chr(Asc(chars(chars.Length - 2)) + 1), chars.Length - 2)
                        Else
                            chars.SetValue(Chr(Asc(CStr(NIVCOD)(CStr(NIVCOD).Length - 1)) + 1), chars.Length - 1)
                        End If

                        'set the new code
                        NIVCOD = New String(chars)
                    Else
                        ' With no sibling code, a top-level menu (ParentId 0) starts at "A01", and
                        ' a child takes its parent's code plus "01", e.g. parent "A02" gives
                        ' "A0201". If the parent has no code, NIVCOD keeps the value read above.
                        If MenuConfig.ParentId = 0 Then
                            NIVCOD = "A01"
                        Else
                            Sql = String.Format("SELECT NIVCOD FROM NIVMEN00 WHERE id = {0}", MenuConfig.ParentId)
                            Dim NIVCOD_PARENT = SqlHelper.ExecuteScalar(Sql, SQLCon, Trans)

                            If Not NIVCOD_PARENT Is Nothing AndAlso Not IsDBNull(NIVCOD_PARENT) AndAlso CStr(NIVCOD_PARENT).Length > 0 Then
                                NIVCOD = String.Format("{0}01", NIVCOD_PARENT)
                            End If
                        End If
                    End If

                    MenuConfig.Code = NIVCOD


                    ' One batch wraps the INSERT in BEGIN/END and then selects the highest id
                    ' among rows with this parent and option name. A single ExecuteScalar
                    ' therefore both inserts and returns the new menu's id, and with duplicate
                    ' names MAX picks the newest row.
                    Str = New StringBuilder

                    Str.AppendLine(String.Format("--MENU {0}-{1}", MenuConfig.ParentId, MenuConfig.OptionName))
                    Str.AppendLine("BEGIN")
                    Str.AppendLine(GetInsertScript(MenuConfig))
                    Str.AppendLine(";")
                    Str.AppendLine("END;")

                    '_____________________________________________
                    'CREATE OPTION MENU
                    Str.AppendLine(String.Format("SELECT  MAX(id) FROM nivmen00 WHERE menpad={0} AND mendes='{1}'", MenuConfig.ParentId, PROCNASA.Funciones.sqlEscape(MenuConfig.OptionName)))
                    Result = SqlHelper.ExecuteScalar(Str.ToString(), SQLCon, Trans)


#End Region


                    ' The follow-up rows are written only when a numeric id came back. Otherwise
                    ' they are skipped, and an owned transaction is rolled back in Finally.
                    If Not Result Is Nothing AndAlso Not IsDBNull(Result) AndAlso IsNumeric(Result) Then
                        Dim UserData As New CLS_User

                        'IF ADD SO DIRECTORY RULES
                        Dim listUser = UserData.FindBy(New CLS_UserInfo With {.Level = 1})

                        ' Each returned user gets a segopc00 row linking the new menu id to the
                        ' user's Initials, written on the same connection and transaction as the
                        ' menu.
                        If Not listUser Is Nothing AndAlso listUser.Count > 0 Then
                            For Each u As CLS_UserInfo In listUser

                                Str = New StringBuilder
                                Str.AppendLine("BEGIN")
                                Str.AppendLine(String.Format("INSERT INTO segopc00(menid,codigo) values({1},'{0}')", PROCNASA.Funciones.sqlEscape(u.Initials), Result.ToString()))

                                Str.AppendLine("END;")
                                Str.AppendLine(String.Format("SELECT id FROM segopc00 WHERE Menid = {1} and CODIGO='{0}'", PROCNASA.Funciones.sqlEscape(u.Initials), Result.ToString()))
                                ' The trailing SELECT in the batch returns a row that
                                ' ExecuteNonQuery does not use.
                                SqlHelper.ExecuteNonQuery(Str.ToString(), SQLCon, Trans, 0)

                            Next
                        End If

                        ' The option row is added only for an active menu with an OptionConfig.
                        ' Its MenuId is set to the new id before CLS_FILE01.GetInsertString builds
                        ' the text.
                        If MenuConfig.IsActive AndAlso Not OptionConfig Is Nothing Then
                            Dim MenOpcFil As New CLS_FILE01
                            OptionConfig.MenuId = Result

                            Str = New StringBuilder
                            Str.AppendLine(String.Format("--OPCFILE NEW WITH MENUID = {0}", Result.ToString()))
                            Str.AppendLine("BEGIN")
                            Str.AppendLine(MenOpcFil.GetInsertString(OptionConfig))
                            Str.AppendLine(";")
                            Str.AppendLine("END;")


                            ' A direct SqlCommand lets @Icon and @FileData go as parameters, each
                            ' added only when set. If the INSERT text names a parameter that was
                            ' not added, execution fails and the catch below marks the error.
                            Using cmd As New SqlCommand(Str.ToString(), SQLCon, Trans)
                                If Not OptionConfig.Icon Is Nothing Then
                                    cmd.Parameters.AddWithValue("@Icon", OptionConfig.Icon)
                                End If
                                If Not OptionConfig.FileData Is Nothing Then
                                    cmd.Parameters.AddWithValue("@FileData", OptionConfig.FileData)
                                End If
                                cmd.ExecuteScalar()
                            End Using

                        End If

                    End If

                Catch ex As Exception
                    ' Errors inside the transaction are logged to the event log, not thrown. When
                    ' this method owns the transaction it rolls back and returns 0. With a shared
                    ' connection only _codeError is set, and Result is returned as it stands.
                    _codeError = True
                    CLS_EventLog.WriteToEventLog(ex.Message, "CreateMenuItem Catch exception", EventLogEntryType.Error, "CLS_NIVMEN00")
                Finally
                    'end trans
                    If SqlHelper.CHKConnections Is Nothing Then
                        ' The transaction commits only when a numeric id of zero or more came back
                        ' and no step failed. Otherwise it rolls back and the function returns 0.
                        If Not Result Is Nothing AndAlso Not IsDBNull(Result) AndAlso IsNumeric(Result) AndAlso Result >= 0 AndAlso Not _codeError Then
                            Trans.Commit()
                        Else
                            Trans.Rollback()
                            Result = Nothing
                        End If

                        If Not SQLCon Is Nothing Then
                            SQLCon.Close()
                        End If

                    End If

                End Try
                ' Result converts to Int32 on return, so Nothing becomes 0.
                Return Result

            End If
        Catch ex As Exception
            Dim ms As String
            ms = String.Format("Error {0}", ex.Message)
            Console.WriteLine(ms)
            Throw New Exception(ms)
        End Try
    End Function

    ''' <summary>
    ''' Three SELECTs joined by UNION, which also drops duplicate rows. All three require PRGTyp 1,
    ''' non-null PRGSHT and MENSHT, an INACTI that is NULL or not 1, and an opcfil00 option. The
    ''' first lists parents of optioned children under the main, tools and shortcut code patterns.
    ''' The second lists menus with their own option under the query, report and process patterns.
    ''' The third lists shortcut-pattern menus with Actchi = 1. The NIVCODConst values are used as
    ''' LIKE patterns.
    ''' </summary>
    Public Function GetSimpleMenuTable() As DataTable
        Dim Str As New StringBuilder
        Dim Result As DataTable
        Try
            With Str
                .Append(String.Format("select n.id,n.mendes,n.NIVCOD,n.Prgsht,n.mensht from nivmen00 n INNER join nivmen00 nivhijo on nivhijo.menpad=n.id INNER JOIN opcfil00 f ON nivhijo.id=f.menid WHERE (n.NIVCOD like '{0}' or n.NIVCOD like '{1}' or n.NIVCOD like '{2}') AND n.PRGTyp=1 and n.prgsht is not null and n.mensht IS not null and (n.INACTI != 1 or n.INACTI IS NULL)", NIVCODConst.NIVCOD_MAINMENU, NIVCODConst.NIVCOD_TOOLSMENU, NIVCODConst.NIVCOD_SHORTCUTMENU))
                .Append(String.Format(" union select n.id,n.mendes,n.NIVCOD,n.Prgsht,n.mensht from nivmen00 n   INNER JOIN opcfil00 f ON n.id=f.menid WHERE (n.NIVCOD like '{0}' or n.NIVCOD like '{1}' or n.NIVCOD like '{2}') AND n.PRGTyp=1 and n.prgsht is not null and n.mensht IS not null and (n.INACTI != 1 or n.INACTI IS NULL)", NIVCODConst.NIVCOD_QUERYMENU, NIVCODConst.NIVCOD_REPORTMENU, NIVCODConst.NIVCOD_PROCESSMENU))
                .Append(" UNION select n.id,n.mendes,n.NIVCOD,n.Prgsht,n.mensht from nivmen00 n ")
                .Append(String.Format(" INNER JOIN opcfil00 f ON n.id=f.menid where n.NIVCOD like '{0}' AND n.Actchi=1 and n.PRGTyp=1 and n.prgsht is not null and n.mensht IS not null and (n.INACTI != 1 or n.INACTI IS NULL)", NIVCODConst.NIVCOD_SHORTCUTMENU))
            End With

            Result = SqlHelper.ExecuteDatatable(Str.ToString(), ConnectionString, 99)

        Catch ex As Exception
            Dim ms As String = String.Format("Error:{0}", ex.Message)
            Console.WriteLine(ms)
            Throw New Exception(ms)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Lists distinct id, MENDES, MENPAD and NIVCOD of menus whose code matches the tree-screening
    ''' pattern and that have an opcfil00 option. MENPAD is the parent link. There is no catch here,
    ''' so errors reach the caller unwrapped.
    ''' </summary>
    Public Function GetTreeMenuTable() As DataTable
        Dim Result As DataTable
        Dim Str As New System.Text.StringBuilder("select distinct id, MENDES,MENPAD,NIVCOD from nivmen00 n")
        ' AppendLine separates the clauses with line breaks, which SQL treats as spaces. The bare
        ' AppendLine keeps the alias "n" from running into "inner".
        Str.AppendLine()
        Str.AppendLine("inner Join opcfil00 fp")
        Str.AppendLine("on n.id = fp.menid")
        Str.AppendLine(String.Format("where  ( n.NIVCOD like '{0}' ) and n.prgsht is not null and n.mensht is not null and(n.INACTI != 1 or n.INACTI IS NULL)", NIVCODConst.NIVCOD_TREEMENU_SCREENING))
        Result = SqlHelper.ExecuteDatatable(Str.ToString(), ConnectionString)
        Return Result
    End Function

    ''' <summary>
    ''' Elimina satelite a inactividad
    ''' </summary>
    Public Function DeleteSatelliteMenu(ProgramCode As String) As Boolean

        ' One batch with three statements. First, mantab00 rows in RESUMENES or INFORMES tables
        ' whose key contains ProgramCode are marked inactive. Next, opcfil00 options of menus
        ' whose PRGSHT ends with ProgramCode are deleted, and then those menus. Options go before
        ' menus so none is left pointing to a deleted menu. Example: "XY" matches PRGSHT "ABXY"
        ' but not "XYAB".
        Dim Str As New StringBuilder

        Str.AppendLine(String.Format("update mantab00 m set inacti=1 where (m.mantab like 'RESUMENES%' OR m.mantab like 'INFORMES%') AND m.manclv LIKE '%{0}%'", PROCNASA.Funciones.sqlEscape(ProgramCode)))
        Str.AppendLine(String.Format("delete FROM opcfil00 f WHERE f.menid IN (SELECT a.id FROM {0} a WHERE a.PRGSHT LIKE '%{1}')", NIVMEN00Const.Str_TableName, PROCNASA.Funciones.sqlEscape(ProgramCode)))
        Str.AppendLine(String.Format("delete FROM NIVMEN00 a WHERE a.{0} LIKE '%{1}'", NIVMEN00Const.Col_PRGSHT, PROCNASA.Funciones.sqlEscape(ProgramCode)))

        SqlHelper.ExecuteNonQuery(Str.ToString(), ConnectionString)

        ' Always returns True. Failures surface only as exceptions from SqlHelper.ExecuteNonQuery.
        Return True
    End Function

    Public Function GetIdNIVMEN00(OptionTypeId As Integer) As Integer
        Dim Str As String
        Dim Result As Integer

        ' With several rows of this PRGTyp, which id comes back is not fixed, since the query has
        ' no ORDER BY.
        Str = String.Format("select id from nivmen00 where PRGTyp={0}", OptionTypeId)
        Result = SqlHelper.ExecuteScalar(Str.ToString(), ConnectionString)

        Return Result
    End Function


#End Region
End Class
End Namespace
