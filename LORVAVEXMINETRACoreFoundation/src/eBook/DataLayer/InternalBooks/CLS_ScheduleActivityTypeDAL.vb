Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data access for the activity types of the schedules (TiposAct_Sistema book).
    ''' </summary>
    Public Class CLS_ScheduleActivityTypeDAL

        ''' <summary>
        ''' Book name, not a table name: every method resolves the physical table from it through
        ''' Functions.GetHeaderTableName, and Insert/Update pass it to the book helpers.
        ''' </summary>
        Public Const BookName As String = "TiposAct_Sistema"

        ''' <summary>
        ''' The constructor fills it only when a global configuration exists with a non-empty system
        ''' connection string; otherwise it stays Nothing until a caller sets it. Every method
        ''' passes it on unchanged.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' The table is looked up again on each call. An empty or missing name throws with the book
        ''' name, so no SQL is ever built against a blank table.
        ''' </summary>
        Private Function TableName() As String
            Dim Name As String = Functions.GetHeaderTableName(BookName, ConnectionString)
            If String.IsNullOrEmpty(Name) Then Throw New Exception(String.Format("No se encuentra la tabla del libro {0}", BookName))
            Return Name
        End Function

        ''' <summary>
        ''' Id and name of every activity type, ordered by name.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            ' {1} appears twice, once in the select list and once in ORDER BY, so both use the
            ' name column; the result has the two columns Id and Nombre.
            Dim Sql As String = String.Format("SELECT {0} AS Id, {1} AS Nombre FROM {2} ORDER BY {1}",
                                              CLS_ScheduleActivityTypeInfo.FieldName.Id, CLS_ScheduleActivityTypeInfo.FieldName.Name, TableName())
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        End Function

        Public Function GetActivityType(ByVal Id As Integer) As CLS_ScheduleActivityTypeInfo
            Dim Sql As String = String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_ScheduleActivityTypeInfo.FieldName.Id)
            ' The id is bound as parameter @p0 instead of being written into the text.
            Dim dt As DataTable = ModBookQuery.QueryTable(Sql, ConnectionString, Id)
            ' A missing table or zero rows gives Nothing rather than an empty object, so callers
            ' must test for Nothing.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return GetActivityType(dt.Rows(0))
        End Function

        ''' <summary>
        ''' The row must contain the Id and Name columns. A null Id leaves Info.Id at its default,
        ''' and Name is trimmed; a null name becomes an empty string through ToString.
        ''' </summary>
        Public Function GetActivityType(ByVal Row As DataRow) As CLS_ScheduleActivityTypeInfo
            Dim Info As New CLS_ScheduleActivityTypeInfo
            If Not IsDBNull(Row(CLS_ScheduleActivityTypeInfo.FieldName.Id)) Then Info.Id = CInt(Row(CLS_ScheduleActivityTypeInfo.FieldName.Id))
            Info.Name = Row(CLS_ScheduleActivityTypeInfo.FieldName.Name).ToString.Trim
            Return Info
        End Function

        ''' <summary>
        ''' The types whose name equals the given one (all of them when it is empty).
        ''' </summary>
        Public Function FindBy(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As List(Of CLS_ScheduleActivityTypeInfo)
            Dim dt As DataTable
            ' A Nothing argument or an empty Name takes the unfiltered branch, so FindBy(Nothing)
            ' lists every activity type.
            If ActivityTypeInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ActivityTypeInfo.Name) Then
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0} WHERE {1} = @p0", TableName(), CLS_ScheduleActivityTypeInfo.FieldName.Name), ConnectionString, ActivityTypeInfo.Name)
            Else
                dt = ModBookQuery.QueryTable(String.Format("SELECT * FROM {0}", TableName()), ConnectionString)
            End If
            Dim Result As New List(Of CLS_ScheduleActivityTypeInfo)
            ' A Nothing table yields an empty list, so callers get a list in every case that does
            ' not throw.
            If dt IsNot Nothing Then
                For Each Row As DataRow In dt.Rows
                    Result.Add(GetActivityType(Row))
                Next
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Only Name is sent. Id is not among the values, so it is not set from the entity.
        ''' </summary>
        Public Function Insert(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Integer
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_ScheduleActivityTypeInfo.FieldName.Name, ActivityTypeInfo.Name, ModEnums.FieldType.Texto))
            Return Functions.InsertinBook(BookName, Values, Nothing, ConnectionString)
        End Function

        ''' <summary>
        ''' Info.Id selects the record to change, and Name is the only column rewritten.
        ''' </summary>
        Public Function Update(ByVal ActivityTypeInfo As CLS_ScheduleActivityTypeInfo) As Integer
            Dim Values As New List(Of CLS_FieldValues)
            Values.Add(New CLS_FieldValues(CLS_ScheduleActivityTypeInfo.FieldName.Name, ActivityTypeInfo.Name, ModEnums.FieldType.Texto))
            Return Functions.UpdateinBook(BookName, Values, Nothing, ActivityTypeInfo.Id, ConnectionString)
        End Function
    End Class
End Namespace
