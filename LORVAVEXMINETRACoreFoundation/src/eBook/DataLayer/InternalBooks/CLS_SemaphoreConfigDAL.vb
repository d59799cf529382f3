' Reads and writes semaphore configuration records kept in the table that the master store maps to
' BookName. Each method first asks CLS_MAESTRA.GetHeaderTableName for the physical table name,
' then builds SQL text and runs it through SqlHelper with the instance ConnectionString.
' Converting a row into an object is done in one place, GetEntityObject(DataRow), which the
' lookups by id and by code and FindBy all reuse. Insert and Update build a list of field/value
' pairs and pass it to InsertinBook or UpdateinBook. Most methods catch any failure, write it to
' the console and rethrow a new exception that holds only a prefixed message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
Public Class CLS_SemaphoreConfigDAL

#Region "CONSTANTES PUBLICAS"
    ''' <summary>
    ''' Logical book key: it is resolved to the real table name through GetHeaderTableName and is
    ''' passed as is to InsertinBook and UpdateinBook.
    ''' </summary>
    Public Const BookName As String = "iSemaphoreConfig"
#End Region

#Region "Propiedades"
    Public Property ConnectionString As String

    ''' <summary>
    ''' The connection string is copied from the global configuration only when that configuration
    ''' exists and holds a non-empty value. Otherwise it stays Nothing, and a caller must set
    ''' ConnectionString before calling any method, because every query uses it.
    ''' </summary>
    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub
#End Region

#Region "Metodos publicos"

    ''' <summary>
    ''' Looks up one record by primary key. It returns Nothing when no row matches. A table name
    ''' that can't be resolved raises an exception inside the Try, so it comes back wrapped as
    ''' "GetEntityObject.Error: ...".
    ''' </summary>
    Public Function GetEntityObject(ByVal Id As Integer) As CLS_SemaphoreConfigInfo
        Dim ReturnValue As CLS_SemaphoreConfigInfo = Nothing
        Try
            Dim Store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableHeaderName As String = Store.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableHeaderName) Then
                ' Id is formatted as a bare integer, so no quoting is needed. For a table named T
                ' and Id 7 the text is "SELECT * FROM T WHERE <uid column>=7".
                Dim SQLQuery As String = String.Format("SELECT * FROM {0} WHERE " & LIST_TABLE_HEADER.uid & "={1}", TableHeaderName, Id)
                Dim Data As DataTable = SqlHelper.ExecuteDatatable(SQLQuery, ConnectionString)
                If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                    ' Only the first row is mapped. A primary-key match is expected to give at
                    ' most one row.
                    ReturnValue = GetEntityObject(Data.Rows(0))
                End If
            Else
                Throw New Exception(String.Format("No existe [ {0} ] no existe.", BookName))
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetEntityObject.Error: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Looks up by code, matching the whole value regardless of case. Both sides are upper-cased,
    ''' so Code "abc" gives upper(code)='ABC' and matches a stored "Abc". If several rows share the
    ''' code, only the first one returned is used.
    ''' </summary>
    Public Function GetEntityObject(ByVal Code As String) As CLS_SemaphoreConfigInfo
        Dim ReturnValue As CLS_SemaphoreConfigInfo = Nothing
        Try
            Dim Store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableHeaderName As String = Store.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableHeaderName) Then
                ' A null code is searched as an empty string.
                Dim SQLQuery As String = String.Format("SELECT * FROM {0} WHERE upper({1})='{2}'", TableHeaderName, LIST_TABLE_HEADER.code, UCase(Funciones.sqlEscape(If(Code, String.Empty))))
                Dim Data As DataTable = SqlHelper.ExecuteDatatable(SQLQuery, ConnectionString)
                If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
                    ReturnValue = GetEntityObject(Data.Rows(0))
                End If
            Else
                Throw New Exception(String.Format("No existe [ {0} ] no existe.", BookName))
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetEntityObject.Error: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Maps one data row to an entity. Columns guarded by IsDBNull leave the property at whatever
    ''' default the CLS_SemaphoreConfigInfo constructor sets. Code, name and description are not
    ''' guarded: ToString on DBNull gives an empty string, so a null there becomes "". A missing
    ''' column or a failed cast is rethrown with the "GetEntityObject(Row).Error" prefix.
    ''' </summary>
    Public Function GetEntityObject(ByVal Row As DataRow) As CLS_SemaphoreConfigInfo
        Try
            If Row IsNot Nothing Then
                Dim ReturnValue As New CLS_SemaphoreConfigInfo
                With ReturnValue
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.uid)) Then .Id = CType(Row(LIST_TABLE_HEADER.uid), Integer)
                    ' Trim removes leading and trailing whitespace, so the entity never carries
                    ' padding from the column value.
                    .Code = Row(LIST_TABLE_HEADER.code).ToString.Trim
                    .Name = Row(LIST_TABLE_HEADER.name).ToString.Trim
                    .Description = Row(LIST_TABLE_HEADER.description).ToString.Trim
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.schedule_id)) Then
                        .ScheduleId = CType(Row(LIST_TABLE_HEADER.schedule_id), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.workspace_id)) Then
                        .WorkspaceId = CType(Row(LIST_TABLE_HEADER.workspace_id), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.filter_green)) Then
                        .GreenFilterId = CType(Row(LIST_TABLE_HEADER.filter_green), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.filter_yellow)) Then
                        .YellowFilterId = CType(Row(LIST_TABLE_HEADER.filter_yellow), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.filter_red)) Then
                        .RedFilterId = CType(Row(LIST_TABLE_HEADER.filter_red), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.report_green)) Then
                        .ReportGreenId = CType(Row(LIST_TABLE_HEADER.report_green), Integer)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.report_yellow)) Then
                        .ReportYellowId = CType(Row(LIST_TABLE_HEADER.report_yellow), Integer)
                    End If

                    If Not IsDBNull(Row(LIST_TABLE_HEADER.report_red)) Then
                        .ReportRedId = CType(Row(LIST_TABLE_HEADER.report_red), Integer)
                    End If

                    If Not IsDBNull(Row(LIST_TABLE_HEADER.report_principal)) Then
                        .PrincipalReportId = CType(Row(LIST_TABLE_HEADER.report_principal), Integer)
                    End If

                    If Not IsDBNull(Row(LIST_TABLE_HEADER.description_green)) Then
                        .DescriptionGreen = CType(Row(LIST_TABLE_HEADER.description_green), String)
                    End If

                    If Not IsDBNull(Row(LIST_TABLE_HEADER.description_red)) Then
                        .DescriptionRed = CType(Row(LIST_TABLE_HEADER.description_red), String)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.description_yellow)) Then
                        .DescriptionYellow = CType(Row(LIST_TABLE_HEADER.description_yellow), String)
                    End If
                    If Not IsDBNull(Row(LIST_TABLE_HEADER.usar_agenda)) Then
                        ' Insert and Update store this flag as 1 or 0. CType turns a nonzero
                        ' number into True and 0 into False.
                        .UsarAgenda = CType(Row(LIST_TABLE_HEADER.usar_agenda), Boolean)
                    End If
                End With
                Return ReturnValue
            Else
                ' This branch is only reached when a caller passes Nothing. FindBy passes rows
                ' taken from a DataTable, so it never reaches here.
                Throw New Exception("No hay registros para crear.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetEntityObject(Row).Error: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the id for a code, using the same case-insensitive match as GetEntityObject(Code).
    ''' There is no Try here, so errors reach the caller unwrapped. When the scalar comes back as
    ''' Nothing, because no row matched, CType turns it into 0.
    ''' </summary>
    Public Function GetId(ByVal Code As String) As Integer
        Dim Store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableHeaderName As String = Store.GetHeaderTableName(BookName)
        If Not String.IsNullOrEmpty(TableHeaderName) Then
            Dim SQLQuery As String = String.Format("select " & LIST_TABLE_HEADER.uid & " from {0} where upper({1})='{2}'", TableHeaderName, LIST_TABLE_HEADER.code, UCase(Funciones.sqlEscape(If(Code, String.Empty))))
            Return CType(SqlHelper.ExecuteScalar(SQLQuery, ConnectionString), Integer)
        Else
            Throw New Exception(String.Format("No existe [ {0} ] no existe.", BookName))
        End If
    End Function

    ''' <summary>
    ''' Id is not among the values, so the key is assigned by InsertinBook or the database. The
    ''' method returns whatever InsertinBook returns.
    ''' </summary>
    Public Function Insert(ByVal Additional As CLS_SemaphoreConfigInfo) As Integer
        Try
            If Additional IsNot Nothing Then
                With Additional
                    Dim Values As New List(Of CLS_FieldValues)
                    ' Code is the only field tagged FieldType.Clave; every other field is tagged
                    ' Texto or Numero.
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.code, .Code, FieldType.Clave))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description, .Description, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.name, .Name, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.schedule_id, .ScheduleId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.workspace_id, .WorkspaceId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_yellow, .YellowFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_green, .GreenFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_red, .RedFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_green, .ReportGreenId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_yellow, .ReportYellowId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_red, .ReportRedId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_principal, .PrincipalReportId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_green, .DescriptionGreen, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_red, .DescriptionRed, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_yellow, .DescriptionYellow, FieldType.Texto))
                    ' The Boolean is written as 1 or 0, which the Boolean cast in
                    ' GetEntityObject(DataRow) reads back.
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.usar_agenda, IIf(.UsarAgenda, 1, 0), FieldType.Numero))

                    Return InsertinBook(BookName, Values, Nothing, ConnectionString)
                End With
            Else
                Throw New Exception("Nada que insertar.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("Insert.Error: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' The value list matches Insert's list, plus the uid column. .Id is also passed on its own so
    ''' that UpdateinBook knows which row to change. A Nothing argument raises "Nada que insertar.",
    ''' which is rethrown as "Update.Error: Nada que insertar.".
    ''' </summary>
    Public Function Update(ByVal Additional As CLS_SemaphoreConfigInfo) As Integer
        Try
            If Additional IsNot Nothing Then
                With Additional
                    Dim Values As New List(Of CLS_FieldValues)
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.uid, .Id, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.code, .Code, FieldType.Clave))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description, .Description, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.name, .Name, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.schedule_id, .ScheduleId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.workspace_id, .WorkspaceId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_yellow, .YellowFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_green, .GreenFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.filter_red, .RedFilterId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_green, .ReportGreenId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_yellow, .ReportYellowId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_red, .ReportRedId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.report_principal, .PrincipalReportId, FieldType.Numero))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_green, .DescriptionGreen, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_red, .DescriptionRed, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.description_yellow, .DescriptionYellow, FieldType.Texto))
                    Values.Add(New CLS_FieldValues(LIST_TABLE_HEADER.usar_agenda, IIf(.UsarAgenda, 1, 0), FieldType.Numero))

                    Return UpdateinBook(BookName, Values, Nothing, .Id, ConnectionString)
                End With
            Else
                Throw New Exception("Nada que insertar.")
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("Update.Error: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes by primary key and returns the value from ExecuteNonQuery. ConfigurationID is
    ''' formatted as a bare integer.
    ''' </summary>
    Public Function Delete(ConfigurationID As Integer) As Integer
        Dim ReturnValue As Integer
        Dim store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableHeaderName As String = store.GetHeaderTableName(BookName)
        If Not String.IsNullOrEmpty(TableHeaderName) Then
            Dim SQLQuery As String = String.Format("Delete from {0} where {1}={2}", TableHeaderName, LIST_TABLE_HEADER.uid, ConfigurationID)
            ' No Try block wraps this, and when the table name is empty the method returns 0
            ' without running anything.
            ReturnValue = SqlHelper.ExecuteNonQuery(SQLQuery, ConnectionString)
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Query by example. Each property of the probe is compared with the same property of a freshly
    ''' built CLS_SemaphoreConfigInfo, and only values that differ add a condition. Text fields
    ''' become case-insensitive "contains" matches, and numeric fields become equality tests. So a
    ''' criterion equal to a default value can't be searched for, because it looks the same as "not
    ''' set". A null probe throws before any query runs, and there is no Try, so errors reach the
    ''' caller unwrapped.
    ''' </summary>
    Public Function FindBy(ByVal SemaphoreConfig As CLS_SemaphoreConfigInfo) As List(Of CLS_SemaphoreConfigInfo)
        Dim ReturnValue As List(Of CLS_SemaphoreConfigInfo) = Nothing
        If SemaphoreConfig Is Nothing Then
            Throw New Exception("No se hay nada para comparar.")
        End If
        ' "1=1" lets every later condition start with "and", whichever ones are added.
        Dim Filter As String = "where 1=1 "
        Dim iSemaphore As New CLS_SemaphoreConfigInfo
        With SemaphoreConfig
            ' String.Compare returns an Integer, and Nothing converted to Integer is 0, so "<>
            ' Nothing" means "the strings differ when case is ignored". Example: Code "ab" against
            ' the default adds "and upper(<code column>) like '%AB%' ", which matches "xABy".
            If String.Compare(.Code, iSemaphore.Code, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.code, UCase(Funciones.sqlEscape(.Code)))
            If String.Compare(.Description, iSemaphore.Description, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.description, UCase(Funciones.sqlEscape(.Description)))
            If .GreenFilterId <> iSemaphore.GreenFilterId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.filter_green, .GreenFilterId)
            If .YellowFilterId <> iSemaphore.YellowFilterId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.filter_yellow, .YellowFilterId)
            If .RedFilterId <> iSemaphore.RedFilterId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.filter_red, .RedFilterId)
            ' Id is filtered like the other numbers, so a probe with only Id set acts as a lookup
            ' by key that returns a list.
            If .Id <> iSemaphore.Id Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.uid, .Id)
            If String.Compare(.Name, iSemaphore.Name, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.name, UCase(Funciones.sqlEscape(.Name)))
            If .WorkspaceId <> iSemaphore.WorkspaceId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.workspace_id, .WorkspaceId)
            If .ScheduleId <> iSemaphore.ScheduleId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.schedule_id, .ScheduleId)
            If .ReportGreenId <> iSemaphore.ReportGreenId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.report_green, .ReportGreenId)
            If .ReportRedId <> iSemaphore.ReportRedId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.report_red, .ReportRedId)
            If .ReportYellowId <> iSemaphore.ReportYellowId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.report_yellow, .ReportYellowId)
            If .PrincipalReportId <> iSemaphore.PrincipalReportId Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.report_principal, .PrincipalReportId)
            If String.Compare(.DescriptionGreen, iSemaphore.DescriptionGreen, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.description_green, UCase(Funciones.sqlEscape(.DescriptionGreen)))
            If String.Compare(.DescriptionRed, iSemaphore.DescriptionRed, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.description_red, UCase(Funciones.sqlEscape(.DescriptionRed)))
            If String.Compare(.DescriptionYellow, iSemaphore.DescriptionYellow, True) <> Nothing Then Filter &= String.Format("and upper({0}) like '%{1}%' ", LIST_TABLE_HEADER.description_yellow, UCase(Funciones.sqlEscape(.DescriptionYellow)))
            ' The flag is written as 1 or 0 to match how Insert and Update store it.
            If .UsarAgenda <> iSemaphore.UsarAgenda Then Filter &= String.Format("and {0}={1} ", LIST_TABLE_HEADER.usar_agenda, IIf(.UsarAgenda, 1, 0))
        End With

        ' The table name is resolved only after the filter is built, so a null probe fails before
        ' the master store is ever asked.
        Dim Store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim TableHeaderName As String = Store.GetHeaderTableName(BookName)
        If String.IsNullOrEmpty(TableHeaderName) Then
            Throw New Exception(String.Format("El libro [ {0} ] no existe.", BookName))
        End If

        ' Results are ordered by code. With a probe that only sets Name "north", the text is
        ' "SELECT * FROM T where 1=1 and upper(<name column>) like '%NORTH%'  order by <code
        ' column>".
        Dim SQLQuery As String = String.Format("SELECT * FROM {0} {1} order by {2}", TableHeaderName, Filter, LIST_TABLE_HEADER.code)
        Dim Data As DataTable = SqlHelper.ExecuteDatatable(SQLQuery, ConnectionString)
        Dim Result As New List(Of CLS_SemaphoreConfigInfo)
        If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
            For Each iRow As DataRow In Data.Rows
                ' Every row goes through GetEntityObject(DataRow). A mapping error there stops the
                ' whole search with that method's wrapped message.
                Result.Add(GetEntityObject(iRow))
            Next
        End If
        ' Result is always assigned, so a search with no matches returns an empty list rather than
        ' Nothing.
        ReturnValue = Result
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns the raw DataTable rather than entities. It holds id, code, name, description,
    ''' workspace, schedule and the three filter columns, ordered by id. The report and
    ''' description-color columns are left out.
    ''' </summary>
    Public Function GetSimpleReport() As DataTable
        Try
            Dim Store As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableHeaderName As String = Store.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableHeaderName) Then
                Dim SQLQuery As StringBuilder = New StringBuilder
                With SQLQuery
                    ' AppendLine puts each fragment on its own line, and the leading commas keep
                    ' the column lists joined correctly across those lines.
                    .AppendLine(String.Format("SELECT  {0}     ", LIST_TABLE_HEADER.uid))
                    .AppendLine(String.Format(",       {0}, {1}, {2} ", LIST_TABLE_HEADER.code, LIST_TABLE_HEADER.name, LIST_TABLE_HEADER.description))
                    .AppendLine(String.Format(",       {0}, {1}, {2} ", LIST_TABLE_HEADER.workspace_id, LIST_TABLE_HEADER.schedule_id, LIST_TABLE_HEADER.filter_green))
                    .AppendLine(String.Format(",       {0}, {1} ", LIST_TABLE_HEADER.filter_yellow, LIST_TABLE_HEADER.filter_red))
                    ' The table gets the alias "a", but no column is qualified with it.
                    .AppendLine(String.Format("FROM     {0} a ", TableHeaderName))
                    .AppendLine(String.Format("order by {0}", LIST_TABLE_HEADER.uid))
                End With
                Return SqlHelper.ExecuteDatatable(SQLQuery.ToString, ConnectionString)
            Else
                ' This throw is inside the Try, so the caller receives it as "GetSimpleReport: El
                ' libro [ iSemaphoreConfig ] no existe.".
                Throw New Exception(String.Format("El libro [ {0} ] no existe.", BookName))
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("GetSimpleReport: {0}", ex.Message)
            System.Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
#End Region

End Class
End Namespace
