Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlCommandBuilder
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text

Namespace eBOOK.DataLayer.Datasets

    ''' <summary>
    ''' Loads the non-deleted rows of a book's header table into a DataTable and saves edits back
    ''' through a SqlDataAdapter whose commands are built when the table is filled. Every
    ''' constructor resolves the connection string and then calls FillDataset, so an instance holds
    ''' _TableName, _HeaderTable and _DataAdapter together. FillTable and both Update overloads
    ''' depend on that state. Constructors that take a book name first turn it into an id with
    ''' CLS_Conf_Bloq.GetBookId.
    ''' </summary>
    Public Class CLS_BookDataset

        ''' <summary>
        ''' Created in FillDataset together with its select, insert, update and delete commands.
        ''' FillTable later rewrites only its select text, and the Update overloads rebind the three
        ''' write commands to a connection and transaction before saving.
        ''' </summary>
        Dim _DataAdapter As SqlDataAdapter
        Dim _Connection As SqlConnection

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookId As Int32)
            ' ConnectionString is still Nothing at this point, so checkConnectionString always
            ' replaces it with the global system connection string in the constructors that take
            ' no connection string.
            checkConnectionString()
            FillDataset(BookId, String.Empty, String.Empty)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookId As Int32, ByVal DesiredFilter As String)
            checkConnectionString()
            FillDataset(BookId, DesiredFilter, String.Empty)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookName">Nombre del libro</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookName As String)
            checkConnectionString()
            ' The name is resolved to an id before any table is read, and the id GetBookId returns
            ' is passed on unchanged. A failure inside FillDataset surfaces as the wrapped "Error
            ' al crear el DataSet" exception.
            FillDataset(New CLS_Conf_Bloq().GetBookId(BookName), String.Empty, String.Empty)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookName">Nombre del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String)
            checkConnectionString()
            FillDataset(New CLS_Conf_Bloq().GetBookId(BookName), DesiredFilter, String.Empty)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookId As Int32, ByVal DesiredFilter As String, ByVal OrderString As String)
            checkConnectionString()
            FillDataset(BookId, DesiredFilter, OrderString)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookName">Nombre del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal OrderString As String)
            checkConnectionString()
            FillDataset(New CLS_Conf_Bloq().GetBookId(BookName), DesiredFilter, OrderString)
        End Sub

        ''' <summary>
        ''' Constructor de la clase
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        ''' <param name="pConnectionString">Cadena de conexión</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal BookId As Int32, ByVal DesiredFilter As String, ByVal OrderString As String, ByVal pConnectionString As String)
            ' The value has to be stored before checkConnectionString runs. An empty or
            ' whitespace-only argument is then replaced by the global system connection string.
            ConnectionString = pConnectionString
            checkConnectionString()
            FillDataset(BookId, DesiredFilter, OrderString)
        End Sub

        '<summary>
        '    Constructor de la clase
        '</summary>
        '<param name="BookName">Nombre del libro</param>
        '<param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        '<param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        '<param name="pConnectionString">Cadena de conexión</param>
        '<remarks></remarks>
        Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal OrderString As String, ByVal pConnectionString As String)
            ConnectionString = pConnectionString
            checkConnectionString()
            ' Unlike the other name-based constructors, the id lookup uses an object built with
            ' pConnectionString and also passes pConnectionString to GetBookId.
            Dim bn As New CLS_Conf_Bloq(pConnectionString)
            Dim BookId As Integer = bn.GetBookId(BookName, pConnectionString)
            FillDataset(BookId, DesiredFilter, OrderString)
        End Sub

        ''' <summary>
        ''' Reads the book inside the caller's transaction. The id lookup receives the same
        ''' CLS_SqlCommandWithTransaction, and the transactional FillDataset overload ties the
        ''' select and all generated commands to its SqlTransaction. ConnectionString still falls
        ''' back to the global value even though this path reads through the transaction's
        ''' connection.
        ''' </summary>
        Public Sub New(ByVal BookName As String, ByVal DesiredFilter As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
            checkConnectionString()
            Dim bn As New CLS_Conf_Bloq With {.Transaction = Transaction}
            FillDataset(bn.GetBookId(BookName), DesiredFilter, String.Empty, Transaction)
        End Sub


        ''' <summary>
        ''' Holds the rows read by FillDataset. FillTable refills this same instance, and both
        ''' Update overloads save it. If it is replaced through HeaderTable, Update pushes the new
        ''' table's rows through commands generated for TableName's columns.
        ''' </summary>
        Private _HeaderTable As DataTable


        ''' <summary>
        ''' DataTable con los datos del libro
        ''' </summary>
        ''' <value>DataTable</value>
        ''' <returns>DataTable</returns>
        ''' <remarks></remarks>
        Public Property HeaderTable() As DataTable
            Get
                Return _HeaderTable
            End Get
            Set(ByVal Value As DataTable)
                _HeaderTable = Value
            End Set
        End Property
        ''' <summary>
        ''' Set from Functions.GetHeaderTableName in FillDataset and inserted unquoted into every
        ''' SELECT. FillTable does nothing while it is empty.
        ''' </summary>
        Private _TableName As String
        ''' <summary>
        ''' Nombre de la tabla
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property TableName() As String
            Get
                Return _TableName
            End Get
            Set(ByVal Value As String)
                _TableName = Value
            End Set
        End Property

        Private _ConnectionString As String


        ''' <summary>
        ''' Cadena de conexión
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get
            Set(ByVal Value As String)
                _ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Verificar si hay valor en la cadena de conexión
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub checkConnectionString()
            ' Whitespace-only values count as missing, so "   " is replaced just like Nothing. Any
            ' non-blank value is kept exactly as given.
            If ConnectionString Is Nothing OrElse ConnectionString.Trim = String.Empty Then ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End Sub

        ''' <summary>
        ''' Llena el dataset
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        ''' <remarks></remarks>
        Private Sub FillDataset(ByVal BookId As Int32, ByVal DesiredFilter As String, ByVal OrderString As String)
            Try
                ' The physical table is chosen per book, so two BookId values can load different
                ' tables. The generated write commands follow whichever table is found here.
                TableName = Functions.GetHeaderTableName(BookId, ConnectionString)
                Dim sb As New StringBuilder()
                sb.AppendFormat("SELECT * FROM {0}", TableName)
                sb.Append(" WHERE Eliminado = 0")
                ' The caller's filter is wrapped in parentheses so an OR inside it cannot escape
                ' the Eliminado = 0 condition. For example, TableName T, filter "A = 1 OR B = 2"
                ' and order "Nombre" give SELECT * FROM T WHERE Eliminado = 0 AND (A = 1 OR B = 2)
                ' ORDER BY Nombre.
                sb.AppendFormat("{0}", IIf(Not String.IsNullOrEmpty(DesiredFilter), String.Format(" AND ({0})", DesiredFilter), String.Empty))


                If Not String.IsNullOrEmpty(OrderString) Then sb.Append(String.Format(" ORDER BY {0}", OrderString))

                ' When SqlHelper exposes CHK connections, the select runs on the connection and
                ' transaction returned by GetCHKConnections. Otherwise the adapter gets only a
                ' connection string and opens and closes its own connection during Fill.
                If SqlHelper.CHKConnections IsNot Nothing Then
                    Dim ChkConnections As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
                    Dim Command As New SqlCommand(sb.ToString, ChkConnections.Item1, ChkConnections.Item2)
                    _DataAdapter = New SqlDataAdapter(Command)
                Else
                    _DataAdapter = New SqlDataAdapter(sb.ToString, ConnectionString)
                End If


                ' The builder reads the select's schema to generate the write commands. They are
                ' copied onto the adapter inside this block because disposing the builder detaches
                ' it from the adapter, after which only explicitly assigned commands are used.
                Using CommandBuilder As New SqlCommandBuilder(_DataAdapter)


                    ' Brackets make generated column and table references work with names that
                    ' contain spaces or are reserved words.
                    CommandBuilder.QuotePrefix = "["
                    CommandBuilder.QuoteSuffix = "]"


                    ' CommandTimeout is measured in seconds, so the select and the insert may each
                    ' run for up to 400 seconds.
                    _DataAdapter.SelectCommand.CommandTimeout = 400
                    ' Passing True names parameters after the source columns, for example
                    ' @CVE_BLOQ instead of @p1, before the command is handed to
                    ' CLS_BookDataAdapter.
                    _DataAdapter.InsertCommand = CLS_BookDataAdapter.GetBookInsertCommand(CommandBuilder.GetInsertCommand(True))
                    _DataAdapter.InsertCommand.CommandTimeout = 400

                    _DataAdapter.DeleteCommand = CLS_BookDataAdapter.GetBookDeleteCommand(TableName, CommandBuilder.GetDeleteCommand(True))

                    _DataAdapter.UpdateCommand = CLS_BookDataAdapter.GetBookUpdateCommand(CommandBuilder.GetUpdateCommand(True))

                    _HeaderTable = New DataTable("HeaderTable")
                    ' Fill creates the columns from the result and marks the loaded rows
                    ' Unchanged, so right after construction the table holds no pending changes.
                    _DataAdapter.Fill(_HeaderTable)

                    ' These defaults apply to rows added later with NewRow. Each new row belongs
                    ' to this book and starts with Eliminado = 0, so it matches the same filter
                    ' when read again. If CVE_BLOQ or Eliminado is missing, Columns returns
                    ' Nothing and the resulting exception is wrapped below.
                    _HeaderTable.Columns("CVE_BLOQ").DefaultValue = BookId
                    _HeaderTable.Columns("Eliminado").DefaultValue = 0
                    If _HeaderTable.Columns.Contains("Deleted") Then _HeaderTable.Columns("Deleted").DefaultValue = 0

                    If _HeaderTable.Columns.Contains("Activo") Then _HeaderTable.Columns("Activo").DefaultValue = 0
                    If _HeaderTable.Columns.Contains("Existe") Then _HeaderTable.Columns("Existe").DefaultValue = 1


                    If _HeaderTable.Columns.Contains("BookGuid") Then
                        ' The GUID is evaluated once, so every row created from now on shares this
                        ' default value. Update gives each added row its own fresh GUID before
                        ' saving.
                        _HeaderTable.Columns("BookGuid").DefaultValue = Guid.NewGuid()
                    End If
                End Using
            Catch ex As Exception
                ' Any failure, including a failed table-name lookup or a missing column, becomes a
                ' plain Exception whose message keeps only the original text, as in "Error al
                ' crear el DataSet. Error: <original message>". The original exception object is
                ' not attached.
                Dim exerror = String.Format("Error al crear el DataSet. Error: {0}", ex.Message)
                Console.WriteLine(exerror)
                Throw New Exception(exerror)
            End Try
        End Sub



        ''' <summary>
        ''' Llena el dataset
        ''' </summary>
        ''' <param name="BookId">ID del libro</param>
        ''' <param name="DesiredFilter">Filtrar los datos a llenar en el DataSet</param>
        ''' <param name="OrderString">Ordenar los datos que se llenaran en el DataSet</param>
        ''' <remarks></remarks>
        Private Sub FillDataset(ByVal BookId As Int32, ByVal DesiredFilter As String, ByVal OrderString As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
            Try
                ' The id is passed as text to the overload of GetHeaderTableName that takes the
                ' caller's transaction object instead of ConnectionString.
                TableName = Functions.GetHeaderTableName(CStr(BookId), Transaction)
                Dim sb As New StringBuilder()
                sb.AppendFormat("SELECT * FROM {0}", TableName)
                sb.Append(" WHERE Eliminado = 0")
                sb.AppendFormat("{0}", IIf(Not String.IsNullOrEmpty(DesiredFilter), String.Format(" AND ({0})", DesiredFilter), String.Empty))

                If Not String.IsNullOrEmpty(OrderString) Then sb.Append(String.Format(" ORDER BY {0}", OrderString))
                ' Debug.Print is compiled only into debug builds, so the final SQL appears there
                ' and nothing is printed in release builds.
                Debug.Print(sb.ToString)

                ' The select runs on the connection owned by the caller's SqlTransaction.
                ' SqlClient requires a command on a connection with a pending transaction to carry
                ' that transaction, so the transaction is passed here as well.
                Dim Command As New SqlCommand(sb.ToString, Transaction.Transaction.Connection, Transaction.Transaction)

                _DataAdapter = New SqlDataAdapter(Command)
                Using CommandBuilder As New SqlCommandBuilder(_DataAdapter)

                    CommandBuilder.QuotePrefix = "["
                    CommandBuilder.QuoteSuffix = "]"


                    _DataAdapter.SelectCommand.CommandTimeout = 400
                    _DataAdapter.SelectCommand.Transaction = Transaction.Transaction
                    _DataAdapter.InsertCommand = CLS_BookDataAdapter.GetBookInsertCommand(CommandBuilder.GetInsertCommand(True))
                    _DataAdapter.InsertCommand.CommandTimeout = 400
                    _DataAdapter.InsertCommand.Transaction = Transaction.Transaction

                    _DataAdapter.DeleteCommand = CLS_BookDataAdapter.GetBookDeleteCommand(TableName, CommandBuilder.GetDeleteCommand(True))
                    _DataAdapter.DeleteCommand.Transaction = Transaction.Transaction

                    _DataAdapter.UpdateCommand = CLS_BookDataAdapter.GetBookUpdateCommand(CommandBuilder.GetUpdateCommand(True))
                    _DataAdapter.UpdateCommand.Transaction = Transaction.Transaction

                    ' Assigned through the property, which stores the table into _HeaderTable just
                    ' as the other overload does directly.
                    HeaderTable = New DataTable("HeaderTable")
                    _DataAdapter.Fill(HeaderTable)

                    HeaderTable.Columns("CVE_BLOQ").DefaultValue = BookId
                    HeaderTable.Columns("Eliminado").DefaultValue = 0

                    If HeaderTable.Columns.Contains("Activo") Then HeaderTable.Columns("Activo").DefaultValue = 0
                    If HeaderTable.Columns.Contains("Existe") Then HeaderTable.Columns("Existe").DefaultValue = 1


                    If HeaderTable.Columns.Contains("BookGuid") Then
                        HeaderTable.Columns("BookGuid").DefaultValue = Guid.NewGuid()
                    End If
                End Using
            Catch ex As Exception
                Dim exerror = String.Format("Error al crear el DataSet. Error: {0}", ex.Message)
                Console.WriteLine(exerror)
                Throw New Exception(exerror)
            End Try
        End Sub

        ''' <summary>
        ''' Reloads HeaderTable with a WHERE clause supplied by the caller, reusing the commands
        ''' built by FillDataset. It does nothing until a constructor has set TableName and
        ''' HeaderTable.
        ''' </summary>
        Public Sub FillTable(ByVal predefinedFilter As String)
            Try
                If Not String.IsNullOrEmpty(Me.TableName) AndAlso Not Me.HeaderTable Is Nothing Then
                    ' Only the select text changes, so the write commands still target the columns
                    ' of the original query. Eliminado = 0 is not added here: "CVE_BLOQ = 5" gives
                    ' SELECT * FROM T WHERE CVE_BLOQ = 5, and a blank filter loads every row. A
                    ' filter of Nothing fails on Trim, and that error is wrapped below.
                    Me._DataAdapter.SelectCommand.CommandText = String.Format("SELECT * FROM {0}{1}", Me.TableName, IIf(predefinedFilter.Trim <> String.Empty, " WHERE " + predefinedFilter, String.Empty))
                    ' Clear drops all rows, including unsaved edits, but keeps the columns and
                    ' their default values. Rows added after the refill therefore still get the
                    ' book's defaults.
                    Me._HeaderTable.Clear()
                    Me._DataAdapter.Fill(Me._HeaderTable)
                    ' Leaves every reloaded row Unchanged, so a following Update sends nothing for
                    ' rows that were only read.
                    Me._HeaderTable.AcceptChanges()
                End If
            Catch ex As Exception
                Dim exerror = String.Format("Error al crear el DataSet. Error: {0}", ex.Message)
                Console.WriteLine(exerror)
                Throw New Exception(exerror)
            End Try
        End Sub

        ''' <summary>
        ''' Actualiza los datos en el servidor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Update()
            ' Stamps audit columns on pending rows, then saves all inserts, updates and deletes in
            ' one transaction. That transaction is either the shared CHK one or a local
            ' ReadCommitted one that is committed here.
            Try
                Dim RowsAdded() As DataRow
                ' A logged-in user is required before anything is written, because the login is
                ' copied into USUARIO and ULTIMOUSR below.
                If [GLOBAL].gUsuario Is Nothing Then
                    Throw New Exception("No se ha definido un usuario.")
                End If

                ' With an empty filter and sort, Select returns only the rows in the given state.
                ' Setting values on an Added row keeps it Added, so these stamps go out with the
                ' INSERT.
                RowsAdded = HeaderTable.Select(String.Empty, String.Empty, DataViewRowState.Added)
                If RowsAdded.Length > 0 Then
                    For Each row As DataRow In RowsAdded
                        row("FHA_CAMBIO") = Now
                        row("USUARIO") = [GLOBAL].gUsuario.Login
                        If HeaderTable.Columns.Contains("BookGuid") Then
                            ' Replaces the shared default set in FillDataset, so two rows added in
                            ' the same session receive different GUIDs.
                            row("BookGuid") = Guid.NewGuid()
                        End If
                    Next
                End If


                ' Modified rows get FHA_CAMBIO and ULTIMOUSR while USUARIO keeps the creator's
                ' login. Deleted rows are not in this set, so deletes are sent without stamps.
                RowsAdded = HeaderTable.Select(String.Empty, String.Empty, DataViewRowState.ModifiedCurrent)
                If RowsAdded.Length > 0 Then
                    For Each row As DataRow In RowsAdded
                        row("FHA_CAMBIO") = Now
                        row("ULTIMOUSR") = [GLOBAL].gUsuario.Login
                    Next
                End If

                'Verificamos si estamos conectados a la base de datos del TAT
                If String.IsNullOrEmpty(ConnectionString) Then
                    ' Only a blank ConnectionString is replaced, and only when a non-empty global
                    ' value exists. Otherwise the blank value is used as it is.
                    If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                        ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                    End If
                End If

                Dim cnAbierta As SqlConnection
                Dim Transaction As SqlTransaction
                Dim UpdateError As String = String.Empty


                ' With CHK connections active, the connection and transaction come from SqlHelper.
                ' This method neither commits, rolls back nor closes them.
                If SqlHelper.CHKConnections IsNot Nothing Then
                    Dim chk As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
                    cnAbierta = chk.Item1
                    Transaction = chk.Item2
                Else
                    Dim cn As New SqlConnection(ConnectionString)
                    cn.Open()

                    cnAbierta = cn
                    ' The local transaction makes the batch all-or-nothing. If any row fails,
                    ' Rollback undoes the rows already sent.
                    Transaction = cn.BeginTransaction(IsolationLevel.ReadCommitted)
                End If

                ' All three write commands must share one connection and transaction. SqlClient
                ' rejects a command that runs on a connection with an open transaction unless that
                ' transaction is assigned to it.
                _DataAdapter.InsertCommand.Connection = cnAbierta
                _DataAdapter.UpdateCommand.Connection = cnAbierta
                _DataAdapter.DeleteCommand.Connection = cnAbierta

                _DataAdapter.InsertCommand.Transaction = Transaction
                _DataAdapter.UpdateCommand.Transaction = Transaction
                _DataAdapter.DeleteCommand.Transaction = Transaction

                If SqlHelper.CHKConnections IsNot Nothing Then
                    ' Errors here go straight to the outer Catch, and the shared transaction is
                    ' left untouched.
                    _DataAdapter.Update(HeaderTable)
                Else
                    Try
                        _DataAdapter.Update(HeaderTable)
                        Transaction.Commit()
                    Catch ex As Exception
                        ' The message is kept and rethrown only after Finally has closed the
                        ' connection. The outer Catch then prefixes it, giving "Error al
                        ' actualizar los datos. Error: <message>".
                        Transaction.Rollback()
                        UpdateError = ex.Message
                    Finally
                        Transaction.Dispose()
                        cnAbierta.Close()
                    End Try
                End If

                If Not String.IsNullOrEmpty(UpdateError) Then
                    Throw New Exception(UpdateError)
                End If

            Catch ex As Exception
                Dim exerror = String.Format("Error al actualizar los datos. Error: {0}", ex.Message)
                Console.WriteLine(exerror)
                Throw New Exception(exerror)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the same stamping as Update, but saves inside the caller's
        ''' CLS_SqlCommandWithTransaction and neither commits nor closes anything. The caller
        ''' decides whether the work is kept.
        ''' </summary>
        Public Sub Update(Transaction As CLS_SqlCommandWithTransaction)
            Try
                Dim RowsAdded() As DataRow
                RowsAdded = HeaderTable.Select(String.Empty, String.Empty, DataViewRowState.Added)
                If RowsAdded.Length > 0 Then
                    For Each row As DataRow In RowsAdded
                        row("FHA_CAMBIO") = Now
                        row("USUARIO") = [GLOBAL].gUsuario.Login
                        If HeaderTable.Columns.Contains("BookGuid") Then
                            row("BookGuid") = Guid.NewGuid()
                        End If
                    Next
                End If


                RowsAdded = HeaderTable.Select(String.Empty, String.Empty, DataViewRowState.ModifiedCurrent)
                If RowsAdded.Length > 0 Then
                    For Each row As DataRow In RowsAdded
                        row("FHA_CAMBIO") = Now
                        row("ULTIMOUSR") = [GLOBAL].gUsuario.Login
                    Next
                End If

                'Verificamos si estamos conectados a la base de datos del TAT
                If String.IsNullOrEmpty(ConnectionString) Then
                    If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                        ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
                    End If
                End If

                Dim UpdateError As String = String.Empty

                ' Rebinding at save time lets the adapter be filled on one connection and saved on
                ' the connection of whatever transaction is passed in.
                _DataAdapter.InsertCommand.Connection = Transaction.Connection
                _DataAdapter.UpdateCommand.Connection = Transaction.Connection
                _DataAdapter.DeleteCommand.Connection = Transaction.Connection

                _DataAdapter.InsertCommand.Transaction = Transaction.Transaction
                _DataAdapter.UpdateCommand.Transaction = Transaction.Transaction
                _DataAdapter.DeleteCommand.Transaction = Transaction.Transaction


                ' Any failure goes to the Catch below and is rethrown with the "Error al
                ' actualizar los datos" prefix, with no rollback done here.
                _DataAdapter.Update(HeaderTable)

                If Not String.IsNullOrEmpty(UpdateError) Then
                    Throw New Exception(UpdateError)
                End If

            Catch ex As Exception
                Dim exerror = String.Format("Error al actualizar los datos. Error: {0}", ex.Message)
                Console.WriteLine(exerror)
                Throw New Exception(exerror)
            End Try
        End Sub
    End Class
End Namespace
