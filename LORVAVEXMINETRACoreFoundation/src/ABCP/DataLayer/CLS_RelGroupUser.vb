' Reads and writes rows of the ABCP_RelGroupUser table, which pairs a GroupId with a UserId and
' carries a Status and creation stamp. It builds SQL text and hands it, with a connection string
' held per instance, to shared data-access helpers. Script builders turn an entity into INSERT or
' UPDATE text, and Insert and Update append a trailing SELECT so one scalar call both writes and
' reports a result. Reads go through a row mapper that copies each non-null column onto a new
' entity, used both for the lookup by Id and for the filtered search. Every method catches
' failures, prints a prefixed message to the console and rethrows it as a new exception.
Imports System.Text

Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

Namespace ABCP.DataLayer

    Public Class CLS_RelGroupUser

        ''' <summary>
        ''' Starts empty, so an instance built without a configuration and without an explicit
        ''' string holds an empty connection string until the property is set.
        ''' </summary>
        Private m_ConnectionString As String = String.Empty


        Public Sub New()
            ' The global configuration is read only when it exists; otherwise the empty default
            ' above is kept.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing = False Then
                m_ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString
            End If
        End Sub

        Public Sub New(ConnectionString As String)
            m_ConnectionString = ConnectionString
        End Sub

        ''' <summary>
        ''' Insert, Update and FindBy read the connection through this property, while
        ''' GetEntityObject(Id) reads the field directly. Both see the same value, and a change
        ''' applies to every later call.
        ''' </summary>
        Public Property ConnectionString As String
            Set(value As String)
                m_ConnectionString = value
            End Set
            Get
                Return m_ConnectionString
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no row has the given Id; when several rows match, only the first is
        ''' mapped.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_RelGroupUserInfo
            Dim RelGroupUser As EntityObjects.CLS_RelGroupUserInfo
            Dim Datatable As DataTable
            Dim Script As String
            Dim Errors As String

            RelGroupUser = Nothing

            Try

                ' Id is an Integer, so it is written as a bare number, for example Where Id = 12.
                Script = String.Format("Select * From ABCP_RelGroupUser Where Id = {0}", Id)

                Datatable = SqlHelper.ExecuteDatatable(Script, m_ConnectionString)

                If Datatable Is Nothing = False AndAlso Datatable.Rows.Count > 0 Then
                    RelGroupUser = GetEntityObject(Datatable.Rows(0))
                End If

            Catch ex As Exception
                Errors = String.Format("GetEntityObject::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                ' The new exception carries only the prefixed message, so an error raised by the
                ' row mapper arrives with the prefix twice, as GetEntityObject::Error:
                ' GetEntityObject::Error: followed by the original text.
                Throw New Exception(Errors)
            End Try

            Return RelGroupUser

        End Function

        ''' <summary>
        ''' A Nothing row is rejected with the default error text, which is caught just below and
        ''' rethrown with the method prefix.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As EntityObjects.CLS_RelGroupUserInfo
            Dim Errors As String
            Dim Response As EntityObjects.CLS_RelGroupUserInfo

            Try

                If Row Is Nothing = False Then

                    Response = New EntityObjects.CLS_RelGroupUserInfo

                    With Response

                        ' Each column is checked for DBNull before copying, so a null column
                        ' leaves that property at whatever a newly constructed entity holds. The
                        ' row must still contain all six column names, because indexing a missing
                        ' column throws.
                        If IsDBNull(Row("CreateDate")) = False Then
                            .CreateDate = Row("CreateDate")
                        End If
                        If IsDBNull(Row("CreateUser")) = False Then
                            .CreateUser = Row("CreateUser")
                        End If
                        If IsDBNull(Row("GroupId")) = False Then
                            .GroupId = Row("GroupId")
                        End If
                        If IsDBNull(Row("Id")) = False Then
                            .Id = Row("Id")
                        End If
                        If IsDBNull(Row("Status")) = False Then
                            .Status = Row("Status")
                        End If
                        If IsDBNull(Row("UserId")) = False Then
                            .UserId = Row("UserId")
                        End If

                    End With

                    Return Response

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("GetEntityObject::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' Id is left out of the column list so the database assigns the key, which Insert then
        ''' reads back.
        ''' </summary>
        Public Function GetInsertScript(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo) As String

            Dim Script As StringBuilder
            Dim Errors As String

            Try

                If RelGroupUser Is Nothing = False Then

                    Script = New StringBuilder

                    Script.Append(String.Format("INSERT INTO ABCP_RelGroupUser ({0},{1},{2}", "CreateDate", "CreateUser", "GroupId"))
                    Script.Append(String.Format(",{0},{1})", "Status", "UserId"))

                    ' CreateDate keeps only its date part, in yyyy-MM-dd form inside quotes, and
                    ' Status is turned into an integer with CInt. With CreateUser 5, GroupId 3,
                    ' Status 1 and UserId 7, the values part is the quoted date followed by
                    ' ,5,3,1,7).
                    Script.Append(String.Format(" VALUES('{0}',{1},{2}", Format(RelGroupUser.CreateDate, "yyyy-MM-dd"), RelGroupUser.CreateUser, RelGroupUser.GroupId))
                    Script.Append(String.Format(",{0},{1})", CInt(RelGroupUser.Status), RelGroupUser.UserId))
                    Return Script.ToString()

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("GetInsertScript::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' This builder has no null check, so a Nothing entity fails on the first property access
        ''' and surfaces as a GetUpdateScript::Error exception; Update checks for Nothing before
        ''' calling it.
        ''' </summary>
        Public Function GetUpdateScript(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo) As String
            Dim Script As StringBuilder
            Dim Errors As String

            Try

                Script = New StringBuilder
                Script.Append(String.Format("UPDATE ABCP_RelGroupUser SET {0}='{1}'", "CreateDate", Format(RelGroupUser.CreateDate, "yyyy-MM-dd")))
                Script.Append(String.Format(", {0}={1}", "CreateUser", RelGroupUser.CreateUser))
                Script.Append(String.Format(", {0}={1}", "GroupId", RelGroupUser.GroupId))
                Script.Append(String.Format(", {0}={1}", "Status", CInt(RelGroupUser.Status)))
                Script.Append(String.Format(", {0}={1}", "UserId", RelGroupUser.UserId))
                ' Every column except Id is overwritten and the row is chosen by Id alone, so the
                ' entity must carry the stored Id; an Id matching no row changes nothing.
                Script.Append(String.Format(" WHERE {0}={1}", "Id", RelGroupUser.Id))
                Return Script.ToString()


            Catch ex As Exception
                Errors = String.Format("GetUpdateScript::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' Returns the key the database assigned to the new row.
        ''' </summary>
        Public Function Insert(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo) As Integer

            Dim Script As String
            Dim Errors As String

            Try

                If RelGroupUser Is Nothing = False Then

                    ' The insert and the SCOPE_IDENTITY select go as one batch, so the identity
                    ' read belongs to this insert and the single scalar returned is the new Id.
                    ' Errors from the script builder arrive prefixed twice, as Insert::Error:
                    ' GetInsertScript::Error: followed by the original text.
                    Script = String.Format("{0}" & vbCrLf & "SELECT CONVERT(int, SCOPE_IDENTITY())", GetInsertScript(RelGroupUser))
                    Return CInt(SqlHelper.ExecuteScalar(Script, Me.ConnectionString))

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("Insert::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' Works like the plain Insert but also stores the license text in the License column.
        ''' </summary>
        Public Function Insert(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo, License As String) As Integer

            Dim Script As String
            Dim Errors As String

            Try

                If RelGroupUser Is Nothing = False Then

                    Script = String.Format("{0}" & vbCrLf & "SELECT CONVERT(int, SCOPE_IDENTITY())", GetInsertScript(RelGroupUser, License))
                    Return CInt(SqlHelper.ExecuteScalar(Script, Me.ConnectionString))

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("Insert::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' Differs from the plain builder only by the extra License column and its value.
        ''' </summary>
        Public Function GetInsertScript(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo, License As String) As String

            Dim Script As StringBuilder
            Dim Errors As String

            Try

                If RelGroupUser Is Nothing = False Then

                    Script = New StringBuilder

                    Script.Append(String.Format("INSERT INTO ABCP_RelGroupUser ({0},{1},{2}", "CreateDate", "CreateUser", "GroupId"))
                    Script.Append(String.Format(",{0},{1},License)", "Status", "UserId"))

                    Script.Append(String.Format(" VALUES('{0}',{1},{2}", Format(RelGroupUser.CreateDate, "yyyy-MM-dd"), RelGroupUser.CreateUser, RelGroupUser.GroupId))
                    ' License is quoted and each single quote in it doubled, so ab'c is written as
                    ' 'ab''c'; the other values go in unquoted as numbers.
                    Script.Append(String.Format(",{0},{1},'{2}')", CInt(RelGroupUser.Status), RelGroupUser.UserId, Replace(License, "'", "''")))
                    Return Script.ToString()

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("GetInsertScript::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        Public Function Update(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo) As Integer

            Dim Script As String
            Dim Errors As String

            Try

                If RelGroupUser Is Nothing = False Then

                    Script = String.Format("{0}" & vbCrLf & "SELECT @@ROWCOUNT", GetUpdateScript(RelGroupUser))
                    Return CInt(SqlHelper.ExecuteScalar(Script, Me.ConnectionString))

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If


            Catch ex As Exception
                Errors = String.Format("Update::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try


        End Function

        ''' <summary>
        ''' Searches by example: each of CreateUser, GroupId, Id, Status and UserId becomes an
        ''' equality condition only when it differs from the value on a new entity, and the
        ''' conditions are joined with AND. CreateDate is never used as a filter. Returns Nothing,
        ''' not an empty list, when no row matches.
        ''' </summary>
        Public Function FindBy(RelGroupUser As EntityObjects.CLS_RelGroupUserInfo) As List(Of EntityObjects.CLS_RelGroupUserInfo)
            Dim lst As List(Of EntityObjects.CLS_RelGroupUserInfo) = Nothing
            Dim RelGroupUserResult As List(Of EntityObjects.CLS_RelGroupUserInfo)
            Dim WhereScript As StringBuilder
            Dim RelGroupUserFilter As EntityObjects.CLS_RelGroupUserInfo
            Dim Script As String
            Dim Datatable As DataTable
            Dim Errors As String

            Try
                If RelGroupUser Is Nothing = False Then

                    RelGroupUserFilter = New EntityObjects.CLS_RelGroupUserInfo

                    WhereScript = New StringBuilder

                    With RelGroupUser

                        ' AND is added only once the clause already holds text, so the first
                        ' condition has no leading AND. With GroupId 3 and UserId 7 set and the
                        ' rest left at their defaults, the clause reads GroupId=3 AND UserId=7.
                        If Not .CreateUser = RelGroupUserFilter.CreateUser Then
                            If WhereScript.ToString.Trim <> String.Empty Then WhereScript.Append(" AND ")
                            WhereScript.Append(String.Format("{0}={1}", "CreateUser", .CreateUser))
                        End If
                        If Not .GroupId = RelGroupUserFilter.GroupId Then
                            If WhereScript.ToString.Trim <> String.Empty Then WhereScript.Append(" AND ")
                            WhereScript.Append(String.Format("{0}={1}", "GroupId", .GroupId))
                        End If
                        If Not .Id = RelGroupUserFilter.Id Then
                            If WhereScript.ToString.Trim <> String.Empty Then WhereScript.Append(" AND ")
                            WhereScript.Append(String.Format("{0}={1}", "Id", .Id))
                        End If
                        If Not .Status = RelGroupUserFilter.Status Then
                            If WhereScript.ToString.Trim <> String.Empty Then WhereScript.Append(" AND ")
                            ' Status is compared as an integer via CInt, the same form the insert
                            ' and update builders write.
                            WhereScript.Append(String.Format("{0}={1}", "Status", CInt(.Status)))
                        End If
                        If Not .UserId = RelGroupUserFilter.UserId Then
                            If WhereScript.ToString.Trim <> String.Empty Then WhereScript.Append(" AND ")
                            WhereScript.Append(String.Format("{0}={1}", "UserId", .UserId))
                        End If

                    End With

                    Script = String.Format("SELECT * FROM ABCP_RelGroupUser WHERE {0}", WhereScript.ToString())

                    ' This query goes through SQL.SQLDisconectedSchema rather than SqlHelper,
                    ' using the connection from the property.
                    Datatable = SQL.SQLDisconectedSchema.ExecuteDatatable(Script, Me.ConnectionString)

                    If Datatable Is Nothing = False AndAlso Datatable.Rows.Count > 0 Then

                        RelGroupUserResult = New List(Of EntityObjects.CLS_RelGroupUserInfo)

                        For Each Row As DataRow In Datatable.Rows
                            ' Rows are mapped by the same mapper as the Id lookup, so null columns
                            ' are handled the same way, and any mapping error aborts the whole
                            ' search.
                            RelGroupUserResult.Add(GetEntityObject(Row))
                        Next

                        lst = RelGroupUserResult

                    End If

                Else
                    Throw New Exception(LORVAVEX.EVRERA.ErrorMessages.C_E_0001_DEFAULT_STRING)
                End If

            Catch ex As Exception
                Errors = String.Format("FindBy::Error: {0}", ex.Message)
                Console.WriteLine(Errors)
                Throw New Exception(Errors)
            End Try

            Return lst

        End Function

    End Class

End Namespace
