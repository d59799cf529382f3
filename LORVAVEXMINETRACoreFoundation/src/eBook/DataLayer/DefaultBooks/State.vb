' Maps rows of the table behind the "eEstate" book to State objects, and writes them back through
' the book layer. A single row is loaded with the Integer or DataRow constructor, which calls the
' matching GetData. Instance Insert and Update pass field/value lists to InsertinBook and
' UpdateinBook. The shared methods find the physical table with GetHeaderTableName, build SQL
' text, and read or seed rows through SQLDisconectedSchema and ExecuteNonQuery, using
' CONFIG.SystemConnectionString. Column names come from the shared *Field members, so all queries
' and writes depend on them together.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports CORE = LORVAVEX.MINETRA.CoreFoundation.Common


Namespace eBOOK.DataLayer.DefaultBooks

    Public Class State
        ''' <summary>
        ''' Used only in the "not Installed" error messages; every lookup and write passes the
        ''' literal "eEstate" instead.
        ''' </summary>
        Public Const BookName As String = "eEstate"
        Protected m_Id As Integer
        Protected m_Name05 As String = String.Empty
        Protected m_Abbreviation05 As String = String.Empty

        ''' <summary>
        ''' These are shared, assignable fields rather than constants, so a change here changes the
        ''' column names used by every instance and every query in the class.
        ''' </summary>
        Public Shared NameField As String = "Name05"
        Public Shared AbbreviationField As String = "Abbreviation05"
        Public Shared CountryIdField As String = "CountryId05"

        ''' <summary>
        ''' Defaults to 0; FindBy treats 0 as "no country filter" because it matches the value in a
        ''' fresh State.
        ''' </summary>
        Public Property CountryId05 As Integer
        Public Property Id As Integer
            Get
                Return m_Id
            End Get
            Set(ByVal value As Integer)
                m_Id = value
            End Set
        End Property
        Public Property Name05 As String
            Get
                Return m_Name05
            End Get
            Set(ByVal value As String)
                m_Name05 = value
            End Set
        End Property
        Public Property Abbreviation05 As String
            Get
                Return m_Abbreviation05
            End Get
            Set(ByVal value As String)
                m_Abbreviation05 = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves every field at its default, with Id and CountryId05 at 0 and the strings empty;
        ''' FindBy relies on such an instance as its baseline.
        ''' </summary>
        Sub New()

        End Sub
        ''' <summary>
        ''' GetData is Overridable, so a derived override runs here before the derived constructor's
        ''' own body has run.
        ''' </summary>
        Sub New(ByVal Id As Integer)

            GetData(Id)
        End Sub
        Sub New(ByVal Row As DataRow)

            GetData(Row)
        End Sub
        ''' <summary>
        ''' Loads the row whose CF00ID equals Id. A blank table name or no matching row leaves the
        ''' object unchanged rather than raising an error. Only the first row is used if several
        ''' match.
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Id As Integer)
            Try
                Dim TableName As String = GetHeaderTableName("eEstate")

                If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty Then

                    Dim strSQL As String
                    strSQL = String.Format("SELECT * FROM {0} WHERE CF00ID = {1}",
                    TableName,
                    Id)

                    Dim MyDt As DataTable = CORE.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)
                    If MyDt IsNot Nothing AndAlso MyDt.Rows.Count > 0 Then
                        ' Delegates column mapping to the DataRow overload, so both constructors
                        ' fill fields the same way.
                        GetData(MyDt.Rows(0))
                    End If
                End If


            Catch ex As Exception
                Console.WriteLine("GetData: " & ex.Message)
                ' Rethrowing ex keeps the original exception type, so callers see the same error
                ' class that the data layer raised.
                Throw ex
            End Try

        End Sub
        ''' <summary>
        ''' A Nothing row is ignored. Id and CountryId05 are copied only when not DBNull, so a null
        ''' column keeps the previous value. Name and abbreviation go through ToString, so DBNull
        ''' becomes an empty string and surrounding spaces are trimmed.
        ''' </summary>
        Protected Overridable Sub GetData(ByVal Row As DataRow)
            Try
                If Row IsNot Nothing Then
                    If Not IsDBNull(Row("CF00ID")) Then
                        Me.Id = CInt(Row("CF00ID"))
                    End If
                    Me.Name05 = Row(NameField).ToString.Trim
                    Me.Abbreviation05 = Row(AbbreviationField).ToString.Trim
                    ' CType fails on a non-numeric value, and a missing column raises as well;
                    ' both end in the Catch below.
                    If Not IsDBNull(Row(CountryIdField)) Then
                        Me.CountryId05 = CType(Row(CountryIdField), Integer)
                    End If

                End If

            Catch ex As Exception
                Dim msgError As String
                msgError = "GetData: " & ex.Message
                Console.WriteLine(msgError)
                ' Wraps any failure in a plain Exception that carries only the message, so the
                ' original exception type and inner detail are lost to callers.
                Throw New Exception(msgError)

            End Try

        End Sub
        ''' <summary>
        ''' Id is not sent; the three fields are typed Texto, Clave and Numero for the book layer,
        ''' and the value returned by InsertinBook is passed straight back to the caller.
        ''' </summary>
        Public Overridable Function Insert() As Integer
            Try
                Dim lista As New List(Of CORE.DataLayer.CLS_FieldValues)
                lista.Add(New CORE.DataLayer.CLS_FieldValues(NameField, Name05, ModEnums.FieldType.Texto))
                lista.Add(New CORE.DataLayer.CLS_FieldValues(AbbreviationField, Abbreviation05, ModEnums.FieldType.Clave))
                lista.Add(New CORE.DataLayer.CLS_FieldValues(CountryIdField, CountryId05, ModEnums.FieldType.Numero))
                Return InsertinBook("eEstate", lista, Nothing)

            Catch ex As Exception
                ' ex.TargetSite can be Nothing for some exceptions, in which case building this
                ' message itself throws before the rethrow.
                Console.WriteLine("Insert: " & ex.TargetSite.Name & ": " & ex.Message)
                Throw ex
            End Try

        End Function
        ''' <summary>
        ''' Sends CF00ID both as a field and as the key argument, so m_Id must already hold the
        ''' stored row's id, for example one loaded by GetData.
        ''' </summary>
        Public Overridable Function Update() As Integer
            Try
                Dim lista As New List(Of CORE.DataLayer.CLS_FieldValues)
                lista.Add(New CORE.DataLayer.CLS_FieldValues("CF00ID", m_Id, ModEnums.FieldType.Numero))
                lista.Add(New CORE.DataLayer.CLS_FieldValues(NameField, Name05, ModEnums.FieldType.Texto))
                lista.Add(New CORE.DataLayer.CLS_FieldValues(AbbreviationField, Abbreviation05, ModEnums.FieldType.Clave))
                lista.Add(New CORE.DataLayer.CLS_FieldValues(CountryIdField, CountryId05, ModEnums.FieldType.Numero))

                Return UpdateinBook("eEstate", lista, Nothing, m_Id)

            Catch ex As Exception
                Console.WriteLine("Update: " & ex.TargetSite.Name & ": " & ex.Message)
                ' Unlike Insert, a failure here is logged and reported as -1 instead of being
                ' thrown, so callers must check the return value.
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Query by example: only fields that differ from a fresh State become filters, joined with
        ''' "and". For example, Name05 "Texas" and CountryId05 1, with the rest left at defaults,
        ''' gives WHERE [Name05] = 'Texas' and [CountryId05] = 1 order by Name05. A Nothing argument
        ''' returns Nothing without querying.
        ''' </summary>
        Shared Function FindBy(ByVal Estate As State) As List(Of State)
            Dim Lista As List(Of State) = Nothing
            Try
                If Estate IsNot Nothing Then
                    Dim TableName As String = GetHeaderTableName("eEstate")

                    If Not String.IsNullOrEmpty(TableName) Then

                        Dim state1 As State = New State
                        Dim state2 As State

                        Dim sbSQL As New System.Text.StringBuilder
                        state2 = Estate


                        ' Id 0 equals the baseline, so a search can never filter on CF00ID = 0.
                        If Not state1.Id = state2.Id Then
                            If sbSQL.ToString.Trim <> String.Empty Then sbSQL.Append(" and ")
                            sbSQL.AppendFormat("[{0}] = {1}",
                                                         "CF00ID",
                                                         state2.Id)
                        End If
                        ' The comparison ignores case and surrounding spaces, but the value
                        ' written into the SQL is the untrimmed original. A Nothing abbreviation
                        ' or name makes Trim throw, and the Catch rethrows it.
                        If state2.Abbreviation05.Trim.ToUpper <> state1.Abbreviation05.Trim.ToUpper Then
                            If sbSQL.ToString.Trim <> String.Empty Then sbSQL.Append(" and ")
                            sbSQL.AppendFormat("[{0}] = '{1}'",
                                                         AbbreviationField,
                                                         Funciones.sqlEscape(state2.Abbreviation05))
                        End If
                        ' Validate Name
                        If state2.Name05.Trim.ToUpper <> state1.Name05.Trim.ToUpper Then
                            If sbSQL.ToString.Trim <> String.Empty Then sbSQL.Append(" and ")
                            sbSQL.AppendFormat("[{0}] = '{1}'",
                                                         NameField,
                                                         Funciones.sqlEscape(state2.Name05))
                        End If
                        'Validate CountryId
                        If Not state2.CountryId05 = state1.CountryId05 Then
                            If sbSQL.ToString.Trim <> String.Empty Then sbSQL.Append(" and ")
                            sbSQL.AppendFormat("[{0}] = {1}",
                                                         CountryIdField,
                                                         state2.CountryId05)
                        End If

                        ' Clears only the local reference; the caller's object is left untouched.
                        state2 = Nothing
                        If sbSQL.ToString.Trim <> String.Empty Then
                            sbSQL.Append(" ")
                        Else
                            ' With no filters the WHERE clause becomes 1 = 1, so every row is
                            ' returned, sorted by name.
                            sbSQL.Append("1 = 1")
                        End If
                        Dim strSQL As String
                        strSQL = String.Format("SELECT * FROM {0} WHERE {1} order by {2}", TableName, sbSQL.ToString, NameField)

                        Dim MyDt As DataTable = CORE.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)
                        ' No matching rows yields Nothing rather than an empty list, so callers
                        ' must test for Nothing.
                        If MyDt IsNot Nothing AndAlso MyDt.Rows.Count > 0 Then
                            Dim MyOperaciones As New List(Of State)
                            For Each Fila As DataRow In MyDt.Rows
                                ' Rows without a CF00ID are skipped, so the list can be shorter
                                ' than the table result.
                                If Not IsDBNull(Fila("CF00ID")) Then
                                    MyOperaciones.Add(New State(Fila))
                                End If
                            Next
                            Lista = MyOperaciones
                        End If
                    Else
                        Throw New Exception("The Book " & BookName & " is not Installed!")
                    End If
                End If

            Catch ex As Exception
                Console.WriteLine("FindBy: " & ex.Message)
                Throw ex
            End Try
            Return Lista


        End Function
        ''' <summary>
        ''' Returns every row ordered by CF00ID. The SELECT * is followed by the four listed
        ''' columns, so each of them appears twice in the result. A missing book table raises an
        ''' exception instead of returning Nothing.
        ''' </summary>
        Shared Function GetSimpleHelpTable() As DataTable
            Dim ReturnValue As DataTable = Nothing

            Try
                Dim TableName As String = GetHeaderTableName("eEstate")

                If Not String.IsNullOrEmpty(TableName) Then

                    Dim sqlstr As New System.Text.StringBuilder("SELECT * ")
                    sqlstr.AppendLine()
                    sqlstr.AppendLine(String.Format("     , [{0}]", "CF00ID"))
                    sqlstr.AppendLine(String.Format("     , [{0}]", AbbreviationField))
                    sqlstr.AppendLine(String.Format("     , [{0}]", NameField))
                    sqlstr.AppendLine(String.Format("     , [{0}]", CountryIdField))
                    sqlstr.AppendLine(String.Format("  FROM {0}", TableName))
                    sqlstr.AppendLine(String.Format(" ORDER BY [{0}] ", "CF00ID"))

                    ReturnValue = CORE.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sqlstr.ToString, CONFIG.SystemConnectionString)

                Else
                    Throw New Exception("The Book " & BookName & " is not Installed!")

                End If

            Catch ex As Exception
                Dim msgError As String
                msgError = "GetSimpleHelpTable States: " & ex.Message
                Console.WriteLine(msgError)
                ' As in GetData, only the message survives the rewrap.
                Throw New Exception(msgError)
            End Try
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Returns id, abbreviation and name for one country. CountryId is joined into the text as
        ''' an integer, and 0 is not special here: it filters to CountryId05 = 0, unlike FindBy,
        ''' where 0 means no filter.
        ''' </summary>
        Shared Function GetSimpleHelpTable(CountryId As Integer) As DataTable
            Dim ReturnValue As DataTable = Nothing
            Dim msgError As String
            Try
                Dim TableName As String = GetHeaderTableName("eEstate")

                If Not String.IsNullOrEmpty(TableName) Then

                    Dim sql As String = String.Format("SELECT [CF00ID]" &
                                        ", {0}" &
                                        ", {1}" &
                                        "  FROM {2} WHERE " & CountryIdField & " = " & CountryId,
                                        AbbreviationField,
                                        NameField,
                                        TableName)


                    ReturnValue = CORE.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sql, CONFIG.SystemConnectionString)

                Else
                    Throw New Exception("The Book " & BookName & " is not Installed!")

                End If

            Catch ex As Exception
                msgError = "GetSimpleHelpTable States: " & ex.Message
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Seeds the table only when GetLastAssignedDocumentNumber reports 0 for the book. It
        ''' returns 0 when seeding is skipped or when the table name is blank, and otherwise returns
        ''' the ExecuteNonQuery result.
        ''' </summary>
        Public Shared Function VerifyStateData() As Integer
            Dim ReturnResult As Integer = 0
            Try
                ' in case that the number assigned was zero
                If CLS_Book.GetLastAssignedDocumentNumber("eEstate") = 0 Then
                    Dim sbSQL As New StringBuilder
                    Dim strSQL As String
                    Dim sbSQL00 As StringBuilder

                    Dim TableNameeARCHIVE As String = GetHeaderTableName("eEstate")

                    If TableNameeARCHIVE IsNot Nothing AndAlso TableNameeARCHIVE.Trim <> String.Empty Then

                        ' Prefix that every insert repeats: SET NOCOUNT ON, the book variables,
                        ' the book's write statement, then an INSERT of name and country into the
                        ' resolved table. The abbreviation is not set by these inserts.
                        strSQL = String.Format("SET NOCOUNT ON" & CLS_Book.MinetraVariables & " " & CLS_Book.MinetraWrite(New CLS_Conf_Bloq().GetBookId("eEstate")) & " INSERT INTO [{0}] ([{1}], [{2}]) VALUES ", TableNameeARCHIVE, NameField, CountryIdField)
                        sbSQL00 = New StringBuilder
                        ' Each of the thirty lines below appends the full prefix plus one VALUES
                        ' row with country id 1, so the batch runs one INSERT statement per name.
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Iowa"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Kansas"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Nebraska"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Colorado"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Arizona"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Georgia"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Utah"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Idaho"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Nevada"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Texas"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Tennessee"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Oklahoma"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Vermont"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Louisiana"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Pennsylvania"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("New Mexico"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Oregon"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Wyoming"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Montana"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Maine"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Alabama"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("New York"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Maryland"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Missouri"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Rhode Island"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Wisconsin"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Minnesota"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("South Dakota"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Michigan"), 1))
                        sbSQL.AppendLine(String.Format(strSQL.ToString & "  ('{0}', {1})", Funciones.sqlEscape("Ohio"), 1))
                        ' Reads the identity of the last insert in this scope into @ID01, then
                        ' writes it into any row whose CF00ID is still null.
                        sbSQL.AppendLine(String.Format("SET @ID01 = SCOPE_IDENTITY() UPDATE [{0}] SET [CF00ID] = @ID01 WHERE [CF00ID] is null", TableNameeARCHIVE))
                        ' Raises RECLASS to @ID01 for the row whose PRIMATABLE is this book's id,
                        ' and only when @ID01 is larger, so the stored value never moves down.
                        sbSQL.AppendLine(String.Format("UPDATE [CF1500000011] SET [RECLASS] = @ID01 WHERE @ID01 > [RECLASS] and [PRIMATABLE] = {1}; ", TableNameeARCHIVE, New CLS_Conf_Bloq().GetBookId("eEstate")))

                        ' Wraps the whole batch in one transaction: if any statement fails, the
                        ' CATCH rolls back, so none of the seeded rows remain. Because the error
                        ' is handled inside SQL, ExecuteNonQuery may return normally instead of
                        ' throwing.
                        sbSQL00 = New StringBuilder("BEGIN TRY BEGIN TRAN T1")
                        sbSQL00.AppendLine()
                        sbSQL00.Append(sbSQL.ToString)
                        sbSQL00.AppendLine("COMMIT TRAN T1; ")
                        sbSQL00.AppendLine("END TRY")
                        sbSQL00.AppendLine("BEGIN CATCH")
                        sbSQL00.AppendLine("ROLLBACK TRAN T1; END CATCH")

                        ' and execute Sql Commands
                        ReturnResult = ExecuteNonQuery(sbSQL00.ToString, CONFIG.SystemConnectionString)

                    End If
                Else
                    ' Seeding is skipped when the book already has a non-zero last assigned
                    ' number, so repeated calls do not duplicate the rows.
                    ReturnResult = 0
                End If

            Catch ex As System.Exception
                Dim msgError As String
                msgError = "VerifyStateData: " & ex.Message
                Console.WriteLine(msgError)
                ' Wraps any .NET-side failure, such as a connection error, with the method name
                ' prefixed to the message.
                Throw New System.Exception(msgError)
            End Try

            Return ReturnResult

        End Function

    End Class
End Namespace
