Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook.DataLayer.InternalBooks
''' <summary>
''' Stores and reads trigger definition records in the table that GetHeaderTableName resolves for
''' the book name "iTriggersSQL", and turns one record into trigger DDL that it runs. Reads build a
''' SELECT over that table and pass the first returned row to GetEntityObjects(DataRow), which maps
''' it into a CLS_TriggersSQL_Info. Writes flatten an entity into a list of CLS_FieldValues and hand
''' it to InsertinBook or UpdateinBook. UpdateSQLBDD_Trigger reads the USER_SOURCE trigger listing
''' to choose between CREATE and CREATE OR REPLACE, builds the header, event list and body, and
''' executes the script in a transaction on CONFIG.CONN_STRING_BOOK. Every method is Shared and the
''' class keeps no state apart from the BookName constant, so callers need no particular call order.
''' </summary>
Public Class CLS_TriggersSQL_DAL
    ''' <summary>
    ''' Key passed to GetHeaderTableName to find the physical table, and the book name handed to
    ''' InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "iTriggersSQL"

    Public Shared Function GetSimpleTableHelp() As DataTable
        Dim _DT As DataTable = Nothing
        Dim _TableName As String
        Dim _SQL As String

        Try
            _TableName = GetHeaderTableName(BookName)
            ' When no table name resolves, the method returns Nothing instead of raising, so
            ' callers must handle a Nothing table.
            Dim Exists As Boolean = Not String.IsNullOrEmpty(_TableName)
            If Exists Then
                _SQL = String.Format("SELECT * FROM {0} T ", _TableName)
                _DT = SqlHelper.ExecuteDatatable(_SQL, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            ' Only the message text is kept, so the new exception has this method's stack trace
            ' and no inner exception.
            Throw New Exception(ex.Message)
        End Try

        Return _DT
    End Function


    ' it takes 1 row of data with a certain structure an convert it to a oClassEntity
    Public Shared Function GetEntityObjects(ByVal Row As DataRow) As CLS_TriggersSQL_Info
        ' Nothing is returned for a Nothing row. The row must contain all nine mapped columns,
        ' because reading a column it lacks raises an error, which the Catch below wraps. A column
        ' that is DBNull leaves that property at whatever value the new entity starts with.
        Dim _Info As CLS_TriggersSQL_Info = Nothing
        Dim x As String
        Try

            If Row IsNot Nothing Then
                Dim EntityObjects As New CLS_TriggersSQL_Info

#Region "Llenado de Información"
                With EntityObjects
                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.ID_COLUMN)) Then
                        ' The Object value is converted implicitly to the property's type. A value
                        ' that cannot be converted raises an error and is wrapped by the Catch.
                        .Id = Row(CLS_TriggersSQL_Info.ID_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.NAME_COLUMN)) Then
                        .Name = Row(CLS_TriggersSQL_Info.NAME_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.DESCRIPTION_COLUMN)) Then
                        .Description = Row(CLS_TriggersSQL_Info.DESCRIPTION_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.CODE_COLUMN)) Then
                        .Code = Row(CLS_TriggersSQL_Info.CODE_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.SCRIPT_COLUMN)) Then
                        .TriggerScript = Row(CLS_TriggersSQL_Info.SCRIPT_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.BOOK_NAME_TRIGGER_COLUMN)) Then
                        .BookNameTrigger = Row(CLS_TriggersSQL_Info.BOOK_NAME_TRIGGER_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.IS_TRIGGER_INSERT_SECUENCE_COLUMN)) Then
                        ' The three flag columns are numeric, and UpdateSQLBDD_Trigger treats only
                        ' the value 1 as an enabled event.
                        .IsTriggerInserted = Row(CLS_TriggersSQL_Info.IS_TRIGGER_INSERT_SECUENCE_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.IS_TRIGGER_UPDATE_SECUENCE_COLUMN)) Then
                        .IsTriggerUpdated = Row(CLS_TriggersSQL_Info.IS_TRIGGER_UPDATE_SECUENCE_COLUMN)
                    End If

                    If Not IsDBNull(Row(CLS_TriggersSQL_Info.IS_TRIGGER_DELETE_SECUENCE_COLUMN)) Then
                        .IsTriggerDeleted = Row(CLS_TriggersSQL_Info.IS_TRIGGER_DELETE_SECUENCE_COLUMN)
                    End If

                End With
#End Region

#Region "Carga de las dependencias (hijos)"


#End Region
                ' _Info is assigned only after every column has been mapped, so a failure partway
                ' through never yields a half-filled entity.
                _Info = EntityObjects
            Else

            End If
        Catch ex As Exception
            ' Every error is written to the console and rethrown with a fixed prefix and the
            ' original message. The same pattern repeats in most methods below.
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try

        Return _Info
    End Function

    Public Shared Function GetEntityObjectsByCode(ByVal Code As String) As CLS_TriggersSQL_Info
        Dim _Info As CLS_TriggersSQL_Info = Nothing
        Dim _TableName As String
        Dim _SQL As String
        Dim _DT As DataTable
        Dim x As String

        Try
            _TableName = GetHeaderTableName(BookName)
            ' A Nothing or empty code returns Nothing without querying. The table name is still
            ' resolved first.
            Dim Exists As Boolean = Not String.IsNullOrEmpty(Code)
            If Exists Then
                If Not String.IsNullOrEmpty(_TableName) Then
                    ' Single quotes in the code are doubled so they stay inside the string
                    ' literal. For example, the code AB'C becomes WHERE T.<code column> = 'AB''C'.
                    _SQL = String.Format("SELECT * FROM {0} T WHERE T.{1} = '{2}' ", _TableName, CLS_TriggersSQL_Info.CODE_COLUMN, Code.Replace("'", "''"))
                    _DT = SqlHelper.ExecuteDatatable(_SQL, CONFIG.CONN_STRING_BOOK)
                    ' With no ORDER BY, if several rows share the code, only whichever row comes
                    ' back first is mapped.
                    Dim ExisteRegistro As Boolean = _DT IsNot Nothing AndAlso _DT.Rows.Count > 0
                    If ExisteRegistro Then
                        _Info = GetEntityObjects(_DT.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format("La informacion de la dependencia {0} no está completa", _TableName))
                End If
            End If
        Catch ex As Exception
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try

        Return _Info
    End Function

    ' se carga un objeto con una objeto completo
    Public Shared Function GetEntityObjects(ByVal Id As Integer) As CLS_TriggersSQL_Info
        Dim _Info As CLS_TriggersSQL_Info = Nothing
        Dim _SQL As String
        Dim _DT As DataTable
        Dim x As String
        Dim _TableName As String

        Try
            _TableName = GetHeaderTableName(BookName)
            ' An Id of zero or less returns Nothing with no query. A positive Id is formatted
            ' straight into the WHERE clause as a number.
            Dim Exists As Boolean = Id > 0
            If Exists Then
                If Not String.IsNullOrEmpty(_TableName) Then
                    _SQL = String.Format("SELECT * FROM {0} T WHERE T." & CLS_TriggersSQL_Info.ID_COLUMN & " = {1} ", _TableName, Id)    ' se sustituyo codigo por Id
                    _DT = SqlHelper.ExecuteDatatable(_SQL, CONFIG.CONN_STRING_BOOK)
                    Dim ExisteRegistro As Boolean = _DT IsNot Nothing AndAlso _DT.Rows.Count > 0
                    If ExisteRegistro Then
                        _Info = GetEntityObjects(_DT.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format("La informacion de la dependencia {0} no está completa", _TableName))
                End If
            End If
        Catch ex As Exception
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try

        Return _Info
    End Function

    ''' <summary>
    ''' Lists the distinct trigger names found in USER_SOURCE. The resolved table name only decides
    ''' whether the query runs; the query itself never uses it.
    ''' </summary>
    Public Shared Function GetSimpleHelpTable_TriggersBDDSQL() As DataTable
        Dim _DT As DataTable = Nothing
        Dim _TableName As String
        Dim _SQL As String

        Try
            _TableName = GetHeaderTableName(BookName)
            Dim Exists As Boolean = Not String.IsNullOrEmpty(_TableName)
            If Exists Then
                _SQL = "SELECT DISTINCT TS.NAME_SEC "
                _SQL += vbCrLf & "FROM USER_SOURCE TS "
                _SQL += vbCrLf & "WHERE TS.TYPE = 'TRIGGER' "
                _SQL += vbCrLf & "ORDER BY TS.NAME_SEC "
                _DT = SqlHelper.ExecuteDatatable(_SQL, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

        Return _DT
    End Function

    ' Insert
    Public Shared Function Insert(ByVal TriggersSQLInfo As CLS_TriggersSQL_Info) As Integer
        ' The argument is not checked for Nothing. A Nothing entity fails inside the With block,
        ' and that failure is wrapped like any other error.
        Dim _FieldValuesList As List(Of CLS_FieldValues)
        Dim x As String

        Try
            _FieldValuesList = New List(Of CLS_FieldValues)
            With TriggersSQLInfo
                ' Id is not sent. The eight columns here must stay in step with the list in
                ' Update.
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.NAME_COLUMN, .Name, FieldType.Texto))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.DESCRIPTION_COLUMN, .Description, FieldType.Texto))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.CODE_COLUMN, .Code, FieldType.Texto))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.SCRIPT_COLUMN, .TriggerScript, FieldType.Texto))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.BOOK_NAME_TRIGGER_COLUMN, .BookNameTrigger, FieldType.Texto))
                ' CStr turns the numeric flags into text, and the Numero tag lets the helper write
                ' them as numbers rather than quoted strings.
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_INSERT_SECUENCE_COLUMN, CStr(.IsTriggerInserted), FieldType.Numero))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_UPDATE_SECUENCE_COLUMN, CStr(.IsTriggerUpdated), FieldType.Numero))
                _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_DELETE_SECUENCE_COLUMN, CStr(.IsTriggerDeleted), FieldType.Numero))
            End With

            ' Returns whatever InsertinBook reports. The Nothing third argument is passed
            ' unchanged.
            Return InsertinBook(BookName, _FieldValuesList, Nothing)

#Region "Operaciones en Cascada de las dependencias"
#End Region
        Catch ex As Exception
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try
    End Function

    ' Update
    Public Shared Function Update(ByVal TriggersSQLInfo As CLS_TriggersSQL_Info) As Integer
        Dim _FieldValuesList As List(Of CLS_FieldValues)
        Dim _Result As Integer

        Try
            ' A Nothing entity skips all work and the method returns 0 without touching the
            ' database.
            Dim Result As Boolean = (TriggersSQLInfo IsNot Nothing)
            If Result Then
                _FieldValuesList = New List(Of CLS_FieldValues)
                With TriggersSQLInfo
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.NAME_COLUMN, .Name, FieldType.Texto))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.DESCRIPTION_COLUMN, .Description, FieldType.Texto))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.CODE_COLUMN, .Code, FieldType.Texto))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.SCRIPT_COLUMN, .TriggerScript, FieldType.Texto))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.BOOK_NAME_TRIGGER_COLUMN, .BookNameTrigger, FieldType.Texto))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_INSERT_SECUENCE_COLUMN, CStr(.IsTriggerInserted), FieldType.Numero))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_UPDATE_SECUENCE_COLUMN, CStr(.IsTriggerUpdated), FieldType.Numero))
                    _FieldValuesList.Add(New CLS_FieldValues(CLS_TriggersSQL_Info.IS_TRIGGER_DELETE_SECUENCE_COLUMN, CStr(.IsTriggerDeleted), FieldType.Numero))
                End With
                ' The same eight columns as Insert are written, and the entity's Id is passed
                ' separately to pick the row to update.
                _Result = UpdateinBook(BookName, _FieldValuesList, Nothing, TriggersSQLInfo.Id)

#Region "Operaciones en Cascada de las dependencias"
#End Region
            End If
        Catch ex As Exception
            Dim x As String
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try

        Return _Result
    End Function

    Public Shared Function Delete(ByVal Id As Integer) As Integer

        Dim _TableName As String
        Dim _SQL As String
        Dim _Result As Integer
        Dim x As String

        Try
            _TableName = GetHeaderTableName(BookName)
            Dim Exists As Boolean = Not String.IsNullOrEmpty(_TableName)
            If Exists Then
                ' Id is not range-checked here, unlike the read by Id. The result is whatever
                ' SqlHelper.ExecuteNonQuery reports.
                _SQL = String.Format("DELETE FROM {0} T WHERE T." & CLS_TriggersSQL_Info.ID_COLUMN & " = {1}", _TableName, Id)
                _Result = SqlHelper.ExecuteNonQuery(_SQL, CONFIG.CONN_STRING_BOOK)
            Else
                ' Unlike the read methods, the message names BookName rather than the unresolved,
                ' empty table name.
                Throw New Exception(String.Format("La informacion de la dependencia {0} no está completa", BookName))
            End If
        Catch ex As Exception
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try

        Return _Result
    End Function

#Region "Functions by entities of incident UpdateSQLBDD_Trigger"

    Public Shared Function UpdateSQLBDD_Trigger(ByVal TriggersSQLInfo As CLS_TriggersSQL_Info) As Boolean
        Dim _TableName As String
        Dim _SQL As String
        Dim _DT As DataTable
        Dim dr As DataRow() = Nothing
        Dim Exists As Boolean = Nothing
        Dim SQLScript As StringBuilder
        Dim _Ensamble As String
        Dim _TransUpdateK_contact As Boolean
        Dim _Statement As String
        Dim _Transaction As SqlTransaction
        Dim _InstuctionResult As Integer
        Dim x As String
        Dim _Result As Boolean

        Try
            ' The target table comes from the entity's BookNameTrigger, not from BookName, so the
            ' trigger is attached to the table of the book the record names.
            _TableName = GetHeaderTableName(TriggersSQLInfo.BookNameTrigger)
            _Statement = String.Empty

            _SQL = "SELECT NAME_SEC, TEXT_SEC "
            _SQL += vbCrLf & "FROM USER_SOURCE TS "
            _SQL += vbCrLf & "WHERE TS.TYPE = 'TRIGGER' "
            _SQL += vbCrLf & "ORDER BY TS.NAME_SEC "
            _DT = SqlHelper.ExecuteDatatable(_SQL, CONFIG.CONN_STRING_BOOK)

            ' A trigger counts as existing when its name contains the entity's name and its source
            ' text contains the table name. Because the match is a substring match, a name such as
            ' TRG_A also matches a stored TRG_AB.
            dr = _DT.Select("NAME_SEC LIKE '%" & TriggersSQLInfo.Name & "%' AND TEXT_SEC like '%" & _TableName & "%' ")
            Exists = dr IsNot Nothing AndAlso dr.Length > 0

            If Exists Then
                ' The name is trimmed and upper-cased, so " trg_a " becomes TRG_A in the
                ' statement.
                _Statement = String.Format("CREATE OR REPLACE TRIGGER {0}", TriggersSQLInfo.Name.Trim.ToUpper)
            Else
                _Statement = String.Format("CREATE TRIGGER {0}", TriggersSQLInfo.Name.Trim.ToUpper)
            End If

            ' The banner lines are SQL comments carrying the execution time from Now. They do not
            ' affect the trigger's definition.
            SQLScript = New StringBuilder("/**************************************/")
            SQLScript.AppendLine()
            SQLScript.AppendLine(String.Format("/* Instruccion ejecutada el dia {0} */", Now))
            SQLScript.AppendLine("/* Definicion del trigger */")
            SQLScript.AppendLine("/**************************************/")
            SQLScript.AppendLine(_Statement)
            SQLScript.AppendLine("/* Tabla " & _TableName & " */")

            _Ensamble = String.Empty
            ' _TransUpdateK_contact records whether an event has already been added, so " OR " is
            ' placed only between events. For example, insert 1, update 0 and delete 1 give "
            ' INSERT  OR  DELETE ". Any flag value other than 1 counts as off.
            _TransUpdateK_contact = False
            If TriggersSQLInfo.IsTriggerInserted = 1 Then
                _Ensamble += " INSERT "
                _TransUpdateK_contact = True
            End If

            If TriggersSQLInfo.IsTriggerUpdated = 1 Then
                If _TransUpdateK_contact Then
                    _Ensamble += " OR "
                End If
                _Ensamble += " UPDATE "
                _TransUpdateK_contact = True
            End If

            If TriggersSQLInfo.IsTriggerDeleted = 1 Then
                If _TransUpdateK_contact Then
                    _Ensamble += " OR "
                End If
                _Ensamble += " DELETE "
                _TransUpdateK_contact = True
            End If

            ' Builds a row-level BEFORE trigger. The stored TriggerScript is appended verbatim
            ' between BEGIN and END;, so it must be a valid body for that block.
            SQLScript.AppendLine("BEFORE " & _Ensamble & " ON " & _TableName)
            SQLScript.AppendLine("FOR EACH ROW")
            SQLScript.AppendLine("BEGIN")

            SQLScript.Append(TriggersSQLInfo.TriggerScript)
            SQLScript.AppendLine()

            SQLScript.AppendLine("END;")

            Using _Connection As New SqlConnection(CONFIG.CONN_STRING_BOOK)
                _Connection.Open()
                _Transaction = _Connection.BeginTransaction(IsolationLevel.ReadCommitted)
                ' The counter starts at 0 and can only become 1, so the Finally block always takes
                ' the Commit branch. This happens even when ExecuteNonQuery throws, and the
                ' exception still reaches the outer Catch afterwards.
                _InstuctionResult = 0
                Try
                    Using _Command As New SqlCommand(SQLScript.ToString(), _Connection, _Transaction)
                        _InstuctionResult = _Command.ExecuteNonQuery()
                        _InstuctionResult = 1
                    End Using
                Finally
                    If (_InstuctionResult >= 0) Then
                        _Transaction.Commit()
                    Else
                        _Transaction.Rollback()
                    End If

                    ' The connection is closed here while the transaction is still in scope.
                    ' Leaving the Using block then disposes the connection as well.
                    If (_Connection IsNot Nothing) Then
                        _Connection.Close()
                    End If

                End Try
            End Using
            ' True is reached only when nothing threw. A failure surfaces as an exception, never
            ' as a False result.
            _Result = True
        Catch ex As Exception
            x = String.Format("Error al cargar información.{0}", ex.Message)
            Console.WriteLine(x)
            Throw New Exception(x)
        End Try
        Return _Result
    End Function
#End Region

    ''' <summary>
    ''' Changes the TRIGGER_SCRIPT column to the CLOB type, using the table name iTRIGGERSSQL
    ''' written directly into the statement rather than one resolved through GetHeaderTableName. The
    ''' value ExecuteScalar returns is converted to Integer and returned.
    ''' </summary>
    Public Shared Function UpdateFieldTriggerScript() As Integer
        Dim _Instruction As String
        Dim Result As Integer
        Try
            _Instruction = "ALTER TABLE iTRIGGERSSQL MODIFY TRIGGER_SCRIPT CLOB"
            Result = SqlHelper.ExecuteScalar(_Instruction, CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            ' A bare Throw keeps the original exception and its stack trace, unlike the wrapping
            ' done by the other methods.
            Throw
        End Try

        Return Result
    End Function

End Class
End Namespace
