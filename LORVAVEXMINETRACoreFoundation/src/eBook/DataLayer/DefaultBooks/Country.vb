' Maps a row of the country header table to an entity with an id, a name and an abbreviation, and
' reads, inserts, updates and searches those rows. Each read resolves the physical table name
' through Functions.GetHeaderTableName, runs SQL text through ExecuteDatatable on the system
' connection string, and copies each row into an instance through the DataRow overload of GetData.
' The Id constructor reaches that overload after its own query. Insert and Update instead hand
' lists of column/value pairs to the book helpers, keyed by BookName. VerifyCountryData seeds one
' row inside a single BEGIN…END block, but only while the book has no assigned numbers.
Option Strict On
Option Explicit On

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer



Namespace eBOOK.DataLayer.DefaultBooks

    ''' <summary>
    ''' Represents the country of origin of an object.
    ''' </summary>
    Public Class Country
        ''' <summary>
        ''' Book key passed to Insert, Update and VerifyCountryData; GetData(Id), FindBy and
        ''' GetSimpleHelpTable pass the same text as a literal instead, so changing this constant
        ''' does not change the table they read.
        ''' </summary>
        Public Const BookName As String = "eCountry"
        ''' <summary>
        ''' Starts at 0, which FindBy treats as no id criterion.
        ''' </summary>
        Protected m_Id As Integer

        ''' <summary>
        ''' Used as a column name in every query and insert (in brackets in FindBy and
        ''' GetSimpleHelpTable, as it holds a space). It is Shared and writable, so changing it affects
        ''' all instances.
        ''' </summary>
        Public Shared NameField As String = "Nombre país"

        ''' <summary>
        ''' Shared and writable like NameField, but FindBy and GetSimpleHelpTable write it without
        ''' brackets, so it must stay a plain identifier.
        ''' </summary>
        Public Shared AbbreviationField As String = "Sigla"
        ''' <summary>
        ''' These empty defaults matter: FindBy compares the search object against a fresh instance,
        ''' so an empty name or abbreviation leaves that field out of the filter.
        ''' </summary>
        Protected m_Name04 As String = String.Empty
        Protected m_Abbreviation04 As String = String.Empty

        ''' <summary>
        ''' Leaves Id 0 and both texts empty, which is the baseline FindBy compares against.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the class
        ''' </summary>
        ''' <param name="id">Unique identifier of the record</param>
        Public Sub New(ByVal Id As Integer)
            ' If the table name cannot be resolved or no row matches, the instance keeps its
            ' defaults without error, and Id stays 0 rather than taking the requested value.
            Me.GetData(Id)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the class
        ''' </summary>
        ''' <param name="Row">Row with the values of the record</param>
        Public Sub New(ByVal Row As System.Data.DataRow)
            ' Throws if Row is Nothing, because the DataRow overload rejects it.
            Me.GetData(Row)
        End Sub

        ''' <summary>
        ''' Gets or sets the unique identifier of the Country
        ''' </summary>
        Public Property Id As Integer
            Get
                Return Me.m_Id
            End Get
            Set(ByVal value As Integer)
                Me.m_Id = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the name of the Country
        ''' </summary>
        Public Property Name04 As String
            Get
                Return Me.m_Name04
            End Get
            Set(ByVal value As String)
                Me.m_Name04 = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the initials country
        ''' </summary>
        Public Property Abbreviation04 As String
            Get
                Return Me.m_Abbreviation04
            End Get
            Set(ByVal value As String)
                Me.m_Abbreviation04 = value
            End Set
        End Property

        Protected Overridable Sub GetData(ByVal Id As Integer)

            Try

                '  get table name
                Dim tableName As String = Functions.GetHeaderTableName("eCountry")

                Dim hasValue As Boolean = tableName IsNot Nothing AndAlso tableName.Trim() <> String.Empty

                If hasValue Then

                    ' Id is an Integer, so the WHERE clause only ever receives digits, e.g. 12
                    ' gives "WHERE rec_id = 12".
                    Dim query As String = String.Format("SELECT * FROM {0} WHERE rec_id = {1}", tableName, Id)
                    Dim table As System.Data.DataTable = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(query, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

                    '  ok
                    Dim obtainValue As Boolean = table IsNot Nothing AndAlso table.Rows.Count > 0

                    ' Only the first row is copied; an empty result leaves every property
                    ' untouched.
                    If obtainValue Then
                        Me.GetData(table.Rows(0))
                    End If

                End If

            Catch ex As Exception
                Console.WriteLine("Unable to retrieve the country... cuz " + ex.Message)

                ' Rethrows after logging, so the Id constructor fails with the same exception.
                Throw ex
            End Try


        End Sub

        Protected Overridable Sub GetData(ByVal Row As System.Data.DataRow)

            Try

                Dim hasRow As Boolean = Row IsNot Nothing

                If hasRow Then

                    ' A DBNull rec_id leaves Id unchanged, while the name and abbreviation are
                    ' still copied below.
                    Dim hasValues As Boolean = Not Information.IsDBNull(Row.Item("rec_id"))

                    If hasValues Then

                        ' cast non data null os id field
                        Me.Id = CType(Row.Item("rec_id"), Integer)

                    End If

                    '  populate entity properties
                    Me.Name04 = Row(NameField).ToString().Trim()

                    ' A column name missing from the row throws and is caught below; DBNull values
                    ' become empty strings through ToString, and surrounding spaces are trimmed.
                    Me.Abbreviation04 = Row(AbbreviationField).ToString().Trim()

                Else
                    ' Caught by the handler below and rewrapped like any other failure.
                    Throw New Exception("No hay datos en la tabla")
                End If
            Catch ex As Exception
                Dim message As String = "No fue posible obtener el País del documento" & ex.Message
                Console.WriteLine(message)

                ' Every failure, including the null-row case, becomes a new Exception whose text
                ' is the fixed prefix joined directly to the inner message; the original exception
                ' is not attached as InnerException.
                Throw New Exception(message)
            End Try

        End Sub

        ''' <summary>
        ''' Inserts a record of the country in database
        ''' </summary>
        ''' <returns>New record Id</returns>
        Public Overridable Function Insert() As Integer
            Dim value As Integer
            Try

                Dim fields As New List(Of CLS_FieldValues)

                ' Id is not sent, so the new record number comes from the helper; the name goes in
                ' as Texto and the abbreviation as Clave.
                fields.Add(New CLS_FieldValues(NameField, Me.Name04, ModEnums.FieldType.Texto))
                fields.Add(New CLS_FieldValues(AbbreviationField, Me.Abbreviation04, ModEnums.FieldType.Clave))

                ' The helper receives the book key, not a table name, and its result is returned
                ' as the new id; this instance's Id property is not updated.
                Dim idNewRecord As Integer = Functions.InsertinBook(BookName, fields, Nothing)

                value = idNewRecord

            Catch ex As Exception
                Dim message As String = "Unable to insert a new country in " + ex.TargetSite.Name + "... cuz " + ex.Message
                Console.WriteLine(message)

                Throw ex

            End Try

            Return value

        End Function

        ''' <summary>
        ''' Updates a record of the country in database
        ''' </summary>
        ''' <returns>1 for success execution , 0 for success execution but not affected records, -1 for error</returns>
        Public Overridable Function Update() As Integer
            Dim value As Integer
            Try

                Dim fields As New List(Of CLS_FieldValues)

                '  rec_id: Id
                fields.Add(New CLS_FieldValues("rec_id", CStr(Me.Id), ModEnums.FieldType.Numero))
                ' The list also carries rec_id as a Numero field, and m_Id is passed separately
                ' below to identify the row.
                fields.Add(New CLS_FieldValues(NameField, Me.Name04, ModEnums.FieldType.Texto))
                fields.Add(New CLS_FieldValues(AbbreviationField, Me.Abbreviation04, ModEnums.FieldType.Clave))

                ' The helper's count is returned as is, so per the summary 0 means the call
                ' succeeded but no row carried that id.
                Dim rowsAffected As Integer = Functions.UpdateinBook(BookName, fields, Nothing, Me.m_Id)

                value = rowsAffected

            Catch ex As Exception
                Console.WriteLine("Unable to update the country in " + ex.TargetSite.Name + "... cuz " + ex.Message)
                ' Unlike the other methods, errors are not rethrown here; they are reported only
                ' as -1, so callers must check the return value.
                value = -1
            End Try

            Return value

        End Function

        ''' <summary>
        ''' Finds a list of countries by the specified values to search
        ''' </summary>
        ''' <param name="Country">Values to search</param>
        ''' <returns>List of located countries</returns>
        Public Shared Function FindBy(ByVal Country As Country) As List(Of DefaultBooks.Country)
            ' Stays Nothing when Country is Nothing or the query finds no rows, so callers get
            ' Nothing rather than an empty list in those cases.
            Dim value As List(Of Country) = Nothing

            Try

                Dim hasValue As Boolean = Country IsNot Nothing

                If hasValue Then

                    '  get table name
                    Dim tableName As String = Functions.GetHeaderTableName("eCountry")
                    Dim hasTableName As Boolean = Not String.IsNullOrEmpty(tableName)

                    If hasTableName Then

                        Dim defaultCountry As New Country

                        Dim append As New Text.StringBuilder

                        Dim search As Country = Country

                        '  we dont store the same values
                        Dim distinct As Boolean = Not search.Id = defaultCountry.Id

                        ' Any Id other than the default 0 filters by rec_id, so a record with id 0
                        ' cannot be searched for.
                        If distinct Then

                            ' Always false here because rec_id is the first criterion; the check
                            ' keeps every block joining with AND in the same way.
                            Dim hasAppend As Boolean = append.ToString.Trim <> String.Empty

                            If hasAppend Then
                                append.Append(" AND ")
                            End If

                            append.AppendFormat("  {0} = {1}", "rec_id", search.Id)

                        End If

                        '  Abbreviation
                        distinct = search.Abbreviation04.Trim().ToUpper() <> defaultCountry.Abbreviation04.Trim().ToUpper()

                        ' The comparison trims and ignores case, so a blank abbreviation adds no
                        ' filter, yet the value written into SQL is the untrimmed original.
                        If distinct Then
                            Dim hasAppend As Boolean = append.ToString().Trim() <> String.Empty

                            If hasAppend Then
                                append.Append(" AND ")
                            End If

                            ' Single quotes are doubled inside the literal. For example, Id 0,
                            ' abbreviation "CO" and name "Côte d'Ivoire" yield WHERE Sigla = 'CO'
                            ' AND [Nombre país] = 'Côte d''Ivoire'.
                            append.AppendFormat("  {0} = '{1}'", AbbreviationField, search.Abbreviation04.Replace("'", "''"))
                        End If

                        '  Nombre país
                        distinct = search.Name04.Trim().ToUpper() <> defaultCountry.Name04.Trim().ToUpper()

                        If distinct Then
                            Dim hasAppend As Boolean = append.ToString().Trim() <> String.Empty

                            If hasAppend Then
                                append.Append(" AND ")
                            End If

                            append.AppendFormat("  [{0}] = '{1}'", NameField, search.Name04.Replace("'", "''"))
                        End If

                        ' Clears only the local reference; the caller's object is not changed.
                        search = Nothing

                        Dim hasAppends As Boolean = append.ToString().Trim <> String.Empty

                        If hasAppends Then
                            append.Append(" ")
                        Else
                            ' With no criteria, "1 = 1" keeps the WHERE clause valid and returns
                            ' every row, ordered by name.
                            append.Append(" 1 = 1")
                        End If

                        Dim query As String = String.Format("SELECT * FROM {0} WHERE {1} ORDER BY [{2}]", tableName, append.ToString, NameField)

                        Dim table As System.Data.DataTable = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(query, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

                        '  get data
                        Dim existData As Boolean = table IsNot Nothing AndAlso table.Rows.Count > 0

                        If existData Then

                            value = New List(Of Country)

                            For Each row As System.Data.DataRow In table.Rows

                                ' Rows with a DBNull rec_id are skipped, so the list can be
                                ' shorter than the table.
                                Dim validValues As Boolean = Not Information.IsDBNull(row.Item("rec_id"))

                                If validValues Then
                                    ' Each row goes through the DataRow constructor, which throws
                                    ' if the name or abbreviation column is absent, and that
                                    ' aborts the whole search.
                                    value.Add(New Country(row))
                                End If

                            Next

                        End If
                    Else
                        ' Raised only when the table name cannot be resolved, then logged and
                        ' rethrown by the handler below.
                        Throw New Exception("No se encontrado el páis con los datos suministrados")
                    End If
                End If

            Catch ex As Exception
                Console.WriteLine("Unable to find countries by..." + ex.Message)

                Throw ex
            End Try

            Return value
        End Function

        ''' <summary>
        ''' Gets a simple table with the unique identifier of the record, the initials and the name.
        ''' </summary>
        ''' <returns>Table with the countries</returns>
        Public Shared Function GetSimpleHelpTable() As System.Data.DataTable
            Dim tableValue As System.Data.DataTable = Nothing

            Try

                Dim tableName As String = Functions.GetHeaderTableName("eCountry")

                Dim hasValue As Boolean = Not String.IsNullOrEmpty(tableName)

                If hasValue Then

                    ' Columns come back as abbreviation, name, rec_id in that order, sorted by
                    ' name; callers that bind by position depend on this order.
                    Dim query As String = String.Format("SELECT {0}, [{1}], rec_id FROM {2} ORDER BY [{1}]", AbbreviationField, NameField, tableName)
                    tableValue = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(query, Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)

                Else
                    Throw New Exception("No hay documentos asociados al tipo de  documento")
                End If
            Catch ex As Exception
                Dim message As String = "No se ha podido cargar el tipo de documento" & ex.Message
                Console.WriteLine(message)
                ' Wraps every failure, including the missing table name, in a new Exception built
                ' from the prefix and the inner message.
                Throw New Exception(message)
            End Try

            Return tableValue
        End Function

        ''' <summary>
        ''' Inserts a new record to eCountry if there is not record in eBook
        ''' </summary>
        ''' <returns>Number of affected records in DataBase</returns>
        Public Shared Function VerifyCountryData() As Integer
            Dim affectedRecords As Integer = 0
            Try
                ' A last assigned number of 0 is taken to mean the book is empty; any other value
                ' skips seeding and returns 0.
                Dim lastAssign As Integer = CLS_Book.GetLastAssignedDocumentNumber(BookName)
                If lastAssign = 0 Then
                    Dim statement As New Text.StringBuilder
                    Dim tableName As String = Functions.GetHeaderTableName(BookName)
                    Dim hasValue As Boolean = tableName IsNot Nothing AndAlso tableName.Trim() <> String.Empty
                    If hasValue Then
                        ' Builds the INSERT prefix from the table name, the text MinetraWrite
                        ' returns for this book's id, MinetraVariables and the name column; only
                        ' the name column receives a value.
                        Dim insertDoc As String = String.Format("INSERT INTO {0} " + CLS_Book.MinetraWrite(CStr(New CLS_Conf_Bloq().GetBookId(BookName))) + " {1} ({2}) VALUES", tableName, CLS_Book.MinetraVariables(), NameField)
                        statement.AppendLine(String.Format("{0} ('{1}');", insertDoc.ToString(), Global.LORVAVEX.EVRERA.Funciones.sqlEscape("AFGANISTAN")))
                        ' Runs after the insert in the same block, setting the book's last_number
                        ' to the highest rec_id now in the table so the counter matches the seeded
                        ' row.
                        statement.AppendLine(String.Format("UPDATE eBook SET last_number = (SELECT MAX(rec_id) FROM {0}) WHERE rec_id = {1};", tableName, New CLS_Conf_Bloq().GetBookId(BookName)))
                        statement.AppendLine(String.Format("EXECUTE IMMEDIATE 'ALTER TABLE {0} ENABLE ALL TRIGGERS';", tableName))
                        ' All statements run in one block: COMMIT happens only after each one
                        ' succeeds, and any error rolls back and re-raises, so the failure reaches
                        ' ExecuteNonQuery and the handler below.
                        Dim query = New System.Text.StringBuilder("BEGIN ")
                        query.AppendLine()
                        query.Append(statement.ToString())
                        query.AppendLine("COMMIT;")
                        query.AppendLine("EXCEPTION")
                        query.AppendLine("WHEN OTHERS THEN ROLLBACK; RAISE;")
                        query.AppendLine(" END;")
                        ' Returns whatever count the helper reports for the whole block.
                        affectedRecords = Global.LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(query.ToString(), Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)
                    End If

                Else
                    affectedRecords = 0
                End If

            Catch ex As Exception
                Dim message As String = String.Format("El PAIS AFGANISTAN no ha podido ser creado por el siguiente motivo :  Mensaje :{0}", ex.Message)
                Console.WriteLine(message)
                ' The message names the seeded country and appends the inner message; the original
                ' exception is not kept.
                Throw New System.Exception(message)
            End Try
            Return affectedRecords
        End Function
    End Class

End Namespace
