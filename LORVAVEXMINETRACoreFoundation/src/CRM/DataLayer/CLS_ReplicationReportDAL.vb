Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA

Namespace CRM.DataLayer
''' <summary>
''' Reports of the company replication to the hotels, kept in the book CRM_ReplicationReport.
''' </summary>
Public Class CLS_ReplicationReportDAL
    ''' <summary>
    ''' Shared with CLS_ReplicationReportBAL, which builds this book's structure under the same
    ''' name.
    ''' </summary>
    Public Const BookName As String = "CRM_ReplicationReport"

    ''' <summary>
    ''' Reports of the report's hotel made on the day of its ProcessDate, oldest first; Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function FindBy(ByVal Report As CLS_ReplicationReportInfo) As List(Of CLS_ReplicationReportInfo)
        Try
            Dim Result As List(Of CLS_ReplicationReportInfo) = Nothing
            Dim TableName As String = Functions.GetHeaderTableName(BookName)
            ' An empty header table name means the book is not set up, so this throws before any
            ' query runs.
            If String.IsNullOrEmpty(TableName) Then Throw New Exception(String.Format("No se ha encontrado el libro: {0}", BookName))
            ' Matches one hotel within the half-open range from Day up to but not including
            ' NextDay, so any time on that day is included. Rows sort by process date, then by Id
            ' when the dates are equal.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE {1} = @HotelId AND {2} >= @Day AND {2} < @NextDay ORDER BY {2}, {3}",
                                                TableName, CLS_ReplicationReportInfo.Field_HotelId, CLS_ReplicationReportInfo.Field_ProcessDate, CLS_ReplicationReportInfo.Field_Id)
            ' Day drops the time part: a ProcessDate at 17:30 gives Day at 00:00 of that day and
            ' NextDay at 00:00 of the next. The values go in as parameters, not into the SQL text.
            Dim Parameters As New Hashtable From {{"@HotelId", Report.HotelId}, {"@Day", Report.ProcessDate.Date}, {"@NextDay", Report.ProcessDate.Date.AddDays(1)}}
            Dim Table As DataTable = DataAccess.SqlHelper.ExecuteDatatable(Query, Parameters, [GLOBAL].CONFIG.SystemConnectionString, 30)
            If Table IsNot Nothing AndAlso Table.Rows.Count > 0 Then
                Result = New List(Of CLS_ReplicationReportInfo)
                For Each Row As DataRow In Table.Rows
                    Dim Item As New CLS_ReplicationReportInfo
                    With Item
                        ' Id is converted directly. The columns below are checked for DBNull
                        ' first, so a null value keeps the entity default.
                        .Id = CInt(Row(CLS_ReplicationReportInfo.Field_Id))
                        If Not IsDBNull(Row(CLS_ReplicationReportInfo.Field_ProcessDate)) Then .ProcessDate = CDate(Row(CLS_ReplicationReportInfo.Field_ProcessDate))
                        If Not IsDBNull(Row(CLS_ReplicationReportInfo.Field_HotelId)) Then .HotelId = CInt(Row(CLS_ReplicationReportInfo.Field_HotelId))
                        ' A DBNull comment becomes an empty string through ToString.
                        .Comment = Row(CLS_ReplicationReportInfo.Field_Comment).ToString.Trim
                        ' AndAlso keeps CInt away from a DBNull value. Only exactly 1 marks the
                        ' report as having an error.
                        .HasError = Not IsDBNull(Row(CLS_ReplicationReportInfo.Field_HasError)) AndAlso CInt(Row(CLS_ReplicationReportInfo.Field_HasError)) = 1
                    End With
                    Result.Add(Item)
                Next
            End If
            ' With no matching rows this stays Nothing rather than an empty list, so callers must
            ' check before looping.
            Return Result
        Catch ex As Exception
            ' Every failure, including a missing book or a Nothing report, is rethrown with only
            ' its message kept.
            Dim Message As String = String.Format("Error al buscar los reportes de replicación: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
End Class
End Namespace
