' Reads and writes rows of the dbo.KL_TASKLIST_DETAILS table and maps them to and from
' CLS_TaskItemInfo objects, one row per item. Rows are keyed by the pair TaskListId and ItemOrder,
' so Update, Delete and the keyed GetTaskListItem all select on that pair. Every method builds a
' SQL string, runs it through SqlHelper against the ConnectionString property, and the lookup
' methods pass each returned DataRow to the DataRow overload of GetTaskListItem. Failures in any
' method are written to the console and rethrown as a plain Exception carrying only a prefixed
' message, so nested calls stack their prefixes.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace Welravia.DataLayer
''' <summary>
''' Holds no state besides the connection string, so one instance can serve any number of calls
''' against the same database.
''' </summary>
Public Class CLS_TASKLIST_DET

    ''' <summary>
    ''' Left as Nothing when the global configuration is missing or has an empty Welravia connection
    ''' string, so callers must then set it before calling any data method.
    ''' </summary>
    Public Property ConnectionString As String
    Public Sub New()
        ' Reads the configured value only when both the configuration object and its connection
        ' string are present, which avoids a null dereference on a missing configuration.
        If Not (LORVAVEX.EVRERA.GLOBAL.CONFIG Is Nothing OrElse String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString)) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.WelraviaConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Builds one INSERT from every column except LastExecution and returns the result of
    ''' ExecuteScalar converted to Integer; a Nothing argument is reported as an error rather than
    ''' ignored.
    ''' </summary>
    Public Function Insert(ByVal TaskItemInfo As CLS_TaskItemInfo) As Integer
        Dim Entity As CLS_TaskItemInfo
        Dim id As Integer
        Try
            If TaskItemInfo IsNot Nothing Then
                Entity = TaskItemInfo

                ' Numeric fields are concatenated directly while the four text fields are passed
                ' through sqlEscape and wrapped in single quotes, so the quoting here must match
                ' the column types if a column is added.
                Dim sql As String = "INSERT INTO dbo.KL_TASKLIST_DETAILS(" & _
                        "TaskListId," & _
                        "ItemId," & _
                        "ItemDescription," & _
                        "ItemTypeId," & _
                        "ItemParam," & _
                        "ItemOrder," & _
                        "NextItemSucc," & _
                        "NextItemFail," & _
                        "EnabledStatus," & _
                        "ExecutionStatus," & _
                       "InputVariables," & _
                       "OutputVariables) " & _
                    "VALUES (" & _
                    Entity.TaskListId & "," & _
                    Entity.ItemId & "," & _
                    "'" & PROCNASA.Funciones.sqlEscape(Entity.ItemDescription) & "'," & _
                    Entity.ItemTypeId & "," & _
                    "'" & PROCNASA.Funciones.sqlEscape(Entity.ItemParam) & "'," & _
                    Entity.ItemOrder & "," & _
                    Entity.NextItemSucc & "," & _
                    Entity.NextItemFail & "," & _
                    Entity.EnabledStatus & "," & _
                    Entity.ExecutionStatus & "," & _
                    "'" & PROCNASA.Funciones.sqlEscape(Entity.InputVariables) & "'," & _
                    "'" & PROCNASA.Funciones.sqlEscape(Entity.OutputVariables) & "'" & _
                    ")"

                ' The statement itself selects nothing, so the value returned is whatever
                ' SqlHelper.ExecuteScalar yields for it.
                id = SqlHelper.ExecuteScalar(sql, ConnectionString)



            Else
                ' Raised inside the Try, so the caller sees "Error Insert --> : No hay
                ' informacion" rather than this bare message.
                Throw New Exception("No hay informacion")
            End If
        Catch ex As Exception
            ' The new Exception carries only this text, so the original exception type and stack
            ' are not passed on to the caller.
            Dim ErrorDesc = String.Format("Error Insert --> : {0}", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)
        End Try

        Return id
    End Function
    Public Function Update(ByVal TaskItem As CLS_TaskItemInfo) As Integer
        Dim performed As Integer
        Try
            If TaskItem IsNot Nothing Then
                Dim Entity As CLS_TaskItemInfo = TaskItem
                ' Placeholders {0} and {5} are reused in the WHERE clause, so the key columns are
                ' set to the values they are matched on; for an entity with TaskListId 3 and
                ' ItemOrder 2 the clause reads "WHERE TaskListId = 3 and ItemOrder =2", and an
                ' item cannot be moved to another list or order through this method.
                Dim sql As String = String.Format("UPDATE dbo.KL_TASKLIST_DETAILS SET " & _
                                        "TaskListId = {0}," & _
                                        "ItemId = {1}," & _
                                        "ItemDescription = '{2}'," & _
                                        "ItemTypeId = {3}," & _
                                        "ItemParam = '{4}'," & _
                                        "ItemOrder = {5}," & _
                                        "NextItemSucc = {6}," & _
                                        "NextItemFail = {7}," & _
                                        "EnabledStatus = {8}," & _
                                        "ExecutionStatus = {9}," & _
                                       "InputVariables = '{10}'," & _
                                        "OutputVariables = '{11}' " & _
                                     "WHERE TaskListId = {0} and ItemOrder ={5}; SELECT @@ROWCOUNT", _
                                     {
                                        Entity.TaskListId, _
                                        Entity.ItemId, _
                                        PROCNASA.Funciones.sqlEscape(Entity.ItemDescription), _
                                        Entity.ItemTypeId, _
                                        PROCNASA.Funciones.sqlEscape(Entity.ItemParam), _
                                        Entity.ItemOrder, _
                                        Entity.NextItemSucc, _
                                        Entity.NextItemFail, _
                                        Entity.EnabledStatus, _
                                        Entity.ExecutionStatus, _
                                        PROCNASA.Funciones.sqlEscape(Entity.InputVariables), _
                                        PROCNASA.Funciones.sqlEscape(Entity.OutputVariables)}
                                     )

                ' The trailing SELECT @@ROWCOUNT makes the scalar result the count of updated
                ' rows, 0 when no row has that key.
                performed = Sqlhelper.ExecuteScalar(sql, Connectionstring)

            Else
                Throw New Exception("El objeto es nulo")

            End If
        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error Update --> : {0}", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)

        End Try
        Return performed
    End Function

    Public Function Delete(ByVal TaskListId As Integer, ByVal ItemOrder As Integer) As Integer
        Dim affected As Integer
        Try
            ' The key values are integers, so they are formatted directly without quoting.
            Dim sql As String = String.Format("DELETE FROM [dbo].[KL_TASKLIST_DETAILS] WHERE TaskListId = {0} AND ItemOrder={1}; SELECT @@ROWCOUNT", TaskListId, ItemOrder)
            affected = SqlHelper.ExecuteScalar(sql, ConnectionString)

        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error Delete --> : {0} ", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)
        End Try
        Return affected
    End Function
    ''' <summary>
    ''' Looks up one item by list and order and returns Nothing when no row matches.
    ''' </summary>
    Public Function GetTaskListItem(ByVal TaskList_id As Integer, ByVal Item_Order As Integer) As CLS_TaskItemInfo
        Dim taskListItemInfo As CLS_TaskItemInfo = Nothing
        Dim dt As DataTable
        Try
            ' The placeholders appear in the text as {1} then {0}, but {0} is still TaskList_id
            ' and {1} is Item_Order; with 5 and 2 this gives "WHERE ItemOrder = 2 AND TaskListId =
            ' 5".
            Dim sql As String = String.Format("SELECT * FROM [dbo].[KL_TASKLIST_DETAILS] WHERE ItemOrder = {1} AND TaskListId = {0}", TaskList_id, Item_Order)
            dt = SqlHelper.ExecuteDatatable(sql, ConnectionString)
            ' Only the first row is mapped, so any further rows sharing the same key are ignored.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                taskListItemInfo = GetTaskListItem(dt.Rows(0))
            End If
        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error EntityLoad(by) --> : {0} ", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)
        End Try
        Return taskListItemInfo
    End Function
    ''' <summary>
    ''' Maps one DataRow into a new CLS_TaskItemInfo and is shared by the keyed lookup and FindBy,
    ''' so a column renamed here breaks both.
    ''' </summary>
    Public Function GetTaskListItem(ByVal Row As DataRow) As CLS_TaskItemInfo
        Dim taskListItemInfo As CLS_TaskItemInfo
        Try
            If Row IsNot Nothing Then
                taskListItemInfo = New CLS_TaskItemInfo()
                With taskListItemInfo
                    ' Non-text columns that hold DBNull are skipped, leaving the property at the
                    ' value CLS_TaskItemInfo gives it on construction.
                    If Not IsDBNull(Row("TaskListId")) Then
                        .TaskListId = Row("TaskListId")
                    End If
                    If Not IsDBNull(Row("ItemId")) Then
                        .ItemId = Row("ItemId")
                    End If
                    ' Text columns skip the DBNull check because DBNull.ToString returns an empty
                    ' string, so a null description becomes "" and stored padding is trimmed off.
                    .ItemDescription = Row("ItemDescription").ToString.Trim
                    If Not IsDBNull(Row("ItemTypeId")) Then
                        .ItemTypeId = Row("ItemTypeId")
                    End If
                    .ItemParam = Row("ItemParam").ToString.Trim
                    If Not IsDBNull(Row("ItemOrder")) Then
                        .ItemOrder = Row("ItemOrder")
                    End If
                    If Not IsDBNull(Row("NextItemSucc")) Then
                        .NextItemSucc = Row("NextItemSucc")
                    End If
                    If Not IsDBNull(Row("NextItemFail")) Then
                        .NextItemFail = Row("NextItemFail")
                    End If
                    If Not IsDBNull(Row("EnabledStatus")) Then
                        .EnabledStatus = Row("EnabledStatus")
                    End If
                    If Not IsDBNull(Row("ExecutionStatus")) Then
                        .ExecutionStatus = Row("ExecutionStatus")
                    End If
                    ' LastExecution is read here although Insert and Update never write it, so its
                    ' value comes only from whatever else sets that column.
                    If Not IsDBNull(Row("LastExecution")) Then
                        .LastExecution = Row("LastExecution")
                    End If
                    .InputVariables = Row("InputVariables").ToString.Trim
                    .OutputVariables = Row("OutputVariables").ToString.Trim
                End With
            Else
                ' A Nothing row ends up as "Error EntityLoad(by) --> : No hay informacion"; when
                ' reached from FindBy, that message gets a further "Error Find(by --> : " prefix.
                Throw New Exception("No hay informacion")
            End If
        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error EntityLoad(by) --> : {0} ", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)
        End Try
        Return taskListItemInfo
    End Function
    ''' <summary>
    ''' Query by example: each field of the argument that differs from a freshly constructed
    ''' CLS_TaskItemInfo becomes an AND condition, so a field left at, or set back to, its default
    ''' value is never filtered on.
    ''' </summary>
    Public Function FindBy(ByVal TaskItem As CLS_TaskItemInfo) As List(Of CLS_TaskItemInfo)
        Dim db As DataTable
        Dim tlistItems As List(Of CLS_TaskItemInfo) = Nothing
        Try
            If TaskItem IsNot Nothing Then

                ' This blank instance supplies the default value each field is compared against.
                Dim tli As New CLS_TaskItemInfo
                Dim sqlwhere As String = String.Empty
                ' Each block adds "AND" only when the clause already holds text; if only
                ' EnabledStatus 1 and ItemId 7 differ from their defaults, the result is
                ' "EnabledStatus = 1 AND ItemId = 7".
                If TaskItem.EnabledStatus <> tli.EnabledStatus Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & String.Format("EnabledStatus = {0}", TaskItem.EnabledStatus)
                    Else
                        sqlwhere = sqlwhere & String.Format(" AND EnabledStatus = {0}", TaskItem.EnabledStatus)
                    End If

                End If

                ' Text fields are compared to their defaults ignoring case, so a value that
                ' differs from the default only in letter case adds no condition.
                If String.Compare(TaskItem.ItemDescription, tli.ItemDescription, True) <> 0 Then
                    If sqlwhere.Trim = String.Empty Then
                        ' ItemDescription is the one substring match, wrapped in % wildcards; the
                        ' other text fields must match exactly.
                        sqlwhere = sqlwhere & String.Format("ItemDescription LIKE '%{0}%'", PROCNASA.Funciones.sqlEscape(TaskItem.ItemDescription))
                    Else
                        sqlwhere = sqlwhere & String.Format(" AND ItemDescription LIKE '%{0}%'", PROCNASA.Funciones.sqlEscape(TaskItem.ItemDescription))
                    End If
                End If
                If TaskItem.ItemId <> tli.ItemId Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "ItemId = " & TaskItem.ItemId
                    Else
                        sqlwhere = sqlwhere & " AND ItemId = " & TaskItem.ItemId
                    End If
                End If
                If TaskItem.ItemOrder <> tli.ItemOrder Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "ItemOrder = " & TaskItem.ItemOrder
                    Else
                        sqlwhere = sqlwhere & " AND ItemOrder = " & TaskItem.ItemOrder
                    End If
                End If
                If TaskItem.NextItemFail <> tli.NextItemFail Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "NextItemFail = " & TaskItem.NextItemFail
                    Else
                        sqlwhere = sqlwhere & " AND NextItemFail = " & TaskItem.NextItemFail
                    End If
                End If
                If TaskItem.NextItemSucc <> tli.NextItemSucc Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "NextItemSucc = " & TaskItem.NextItemSucc
                    Else
                        sqlwhere = sqlwhere & " AND NextItemSucc = " & TaskItem.NextItemSucc
                    End If
                End If
                If TaskItem.ItemTypeId <> tli.ItemTypeId Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "ItemTypeId = " & TaskItem.ItemTypeId
                    Else
                        sqlwhere = sqlwhere & " AND ItemTypeId = " & TaskItem.ItemTypeId
                    End If
                End If
                ' LastExecution has no block here, so it can never be used as a filter.
                If String.Compare(TaskItem.OutputVariables, tli.OutputVariables, True) <> 0 Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & String.Format("OutputVariables = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.OutputVariables))
                    Else
                        sqlwhere = sqlwhere & String.Format(" AND OutputVariables = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.OutputVariables))
                    End If
                End If
                If String.Compare(TaskItem.InputVariables, tli.InputVariables, True) <> 0 Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & String.Format("InputVariables = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.InputVariables))
                    Else
                        sqlwhere = sqlwhere & String.Format(" AND InputVariables = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.InputVariables))
                    End If
                End If
                If String.Compare(TaskItem.ItemParam, tli.ItemParam, True) <> 0 Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & String.Format("ItemParam = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.ItemParam))
                    Else
                        sqlwhere = sqlwhere & String.Format(" AND ItemParam = '{0}'", PROCNASA.Funciones.sqlEscape(TaskItem.ItemParam))
                    End If
                End If
                If TaskItem.ExecutionStatus <> tli.ExecutionStatus Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "ExecutionStatus = " & TaskItem.ExecutionStatus
                    Else
                        sqlwhere = sqlwhere & " AND ExecutionStatus = " & TaskItem.ExecutionStatus
                    End If
                End If
                If TaskItem.TaskListId <> tli.TaskListId Then
                    If sqlwhere.Trim = String.Empty Then
                        sqlwhere = sqlwhere & "TaskListId = " & TaskItem.TaskListId
                    Else
                        sqlwhere = sqlwhere & " AND TaskListId = " & TaskItem.TaskListId
                    End If
                End If
                ' When no field differs from its default, no WHERE is added and every row in the
                ' table is returned.
                If sqlwhere.Trim <> String.Empty Then
                    sqlwhere = " WHERE " & sqlwhere
                End If

                ' The clause begins with a space, so it can be appended after the table name
                ' without extra spacing.
                Dim sql As String = String.Format("SELECT * FROM [dbo].[KL_TASKLIST_DETAILS] {0}", sqlwhere)

                db = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                ' An empty result returns Nothing, not an empty list, so callers must check for
                ' Nothing before looping.
                If db IsNot Nothing AndAlso db.Rows.Count > 0 Then
                    tlistItems = New List(Of CLS_TaskItemInfo)
                    For Each row As DataRow In db.Rows
                        tlistItems.Add(GetTaskListItem(row))
                    Next
                End If
            Else
                Throw New Exception("Debe enviar el objeto para realizar la consulta")
            End If

        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error Find(by --> : {0} ", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)
        End Try
        Return tlistItems
    End Function

    ''' <summary>
    ''' Deletes every item of one task list and returns True; a failure throws instead, so False is
    ''' never returned.
    ''' </summary>
    Public Function ClearItems(ByVal TaskListId As Integer) As Boolean
        Dim result As Boolean
        Try

            ' Unlike the other statements, this one names the table without the dbo schema and
            ' reads no row count, so the number of rows removed is not reported.
            Dim sql As String = String.Format("{0} WHERE TaskListId = {1}", "DELETE FROM KL_TASKLIST_DETAILS", TaskListId)
            SqlHelper.ExecuteNonQuery(sql, ConnectionString)


            ' Reached only after ExecuteNonQuery returns, which includes the case where the list
            ' had no items.
            result = True
        Catch ex As Exception
            Dim ErrorDesc = String.Format("Error --> : {0} ", ex.Message)
            Console.WriteLine(ErrorDesc)
            Throw New Exception(ErrorDesc)

        End Try
        Return result
    End Function
End Class
End Namespace
