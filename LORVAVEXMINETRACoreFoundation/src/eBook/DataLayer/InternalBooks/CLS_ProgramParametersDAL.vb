' Reads rows of the program-parameters book into CLS_ProgramParametersInfo objects and writes
' those objects back. Each read method fills a SQL template with the header table name and runs it
' through SqlHelper against ConnectionString. It then hands each DataRow to the row overload of
' GetEntityObjects, which is where columns become properties. Insert and Update build an ordered
' list of column, value and type entries and pass it, with BookName, to InsertinBook or
' UpdateinBook. ConnectionString must be set before any query runs, either by the constructor from
' global configuration or by the caller. Every method except GetSimpleTableHelp writes failures to
' the console and rethrows them as a new Exception that carries only the message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess

Imports System.Data.SqlClient
Namespace eBook.DataLayer.InternalBooks
Public Class CLS_ProgramParametersDAL


#Region "DO NOT MODIFY THIS REGION"
    ''' <summary>
    ''' The logical book key. Insert and Update pass it directly, and some error messages show it,
    ''' while the query methods use the header table name derived from it.
    ''' </summary>
    Public Const BookName As String = "ProgramParameters"
    ''' <summary>
    ''' Resolved once per instance by GetHeaderTableName. Each query method checks it before
    ''' building SQL and throws MSG_INVALID_BOOK when it is empty; GetSimpleTableHelp returns
    ''' Nothing instead.
    ''' </summary>
    Private _bookName_Header As String = GetHeaderTableName(BookName)

#End Region

    ''' <summary>
    ''' The system connection string is copied only when the global CONFIG exists and the string is
    ''' non-empty; otherwise ConnectionString stays Nothing and the caller must assign it before
    ''' querying.
    ''' </summary>
    Sub New()
        If LORVAVEX.EVRERA.[GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used by every SqlHelper call in this class. Insert and Update never read it, because they go
    ''' through InsertinBook and UpdateinBook.
    ''' </summary>
    Public Property ConnectionString As String

#Region "Basic Functions"

    ''' <summary>
    ''' Gets an object Information of the class using the data row
    ''' </summary>
    ''' <param name="Row">DataRow to be obtained</param>
    ''' <returns>Object Information Class</returns>
    ''' <remarks></remarks>
    Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_ProgramParametersInfo
        ' Stays Nothing when Row is Nothing, so callers get Nothing rather than an empty object.
        Dim ProgramParametersInfo As CLS_ProgramParametersInfo = Nothing
        Try
            If Row IsNot Nothing Then
                ProgramParametersInfo = New CLS_ProgramParametersInfo
                With ProgramParametersInfo
                    ' A column is copied only when it is not DBNull, so a null column leaves that
                    ' property at its default. Looking up a column by name requires the row to
                    ' contain every column listed here. The names must match those written by
                    ' Insert and Update, apart from _Id, which is read but never written.
                    If Not IsDBNull(Row.Item("QRY_Comparator")) Then .Comparator = Row.Item("QRY_Comparator")
                    If Not IsDBNull(Row.Item("Des_Description")) Then .Description = Row.Item("Des_Description")
                    If Not IsDBNull(Row.Item("_Id")) Then .Id = Row.Item("_Id")
                    If Not IsDBNull(Row.Item("Name")) Then .Name = Row.Item("Name")
                    If Not IsDBNull(Row.Item("DefaultValue")) Then .DefaultValue = Row.Item("DefaultValue")
                    If Not IsDBNull(Row.Item("EnvironmentVariable")) Then .EnvironmentVariable = Row.Item("EnvironmentVariable")
                    If Not IsDBNull(Row.Item("FieldType")) Then .FieldType = Row.Item("FieldType")
                    If Not IsDBNull(Row.Item("IdHelp")) Then .IdHelp = Row.Item("IdHelp")
                    If Not IsDBNull(Row.Item("ProcedureId")) Then .ProcedureId = Row.Item("ProcedureId")
                    If Not IsDBNull(Row.Item("Mandatory")) Then .Mandatory = Row.Item("Mandatory")
                    If Not IsDBNull(Row.Item("Read_Only")) Then .Read_Only = Row.Item("Read_Only")
                    If Not IsDBNull(Row.Item("Type")) Then .Type = Row.Item("Type")
                End With
                ' Sets the implicit function result that the final Return reads; when Row is
                ' Nothing that result stays Nothing.
                GetEntityObjects = ProgramParametersInfo
            End If

        Catch ex As Exception
            ' The new exception keeps only the message text, so the caller loses the original
            ' exception type and stack trace.
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return GetEntityObjects
    End Function

    ''' <summary>
    ''' Gets an object Information of the class using the primary key
    ''' </summary>
    ''' <param name="Id"> Primary Key</param>
    ''' <returns>Object Information Class</returns>
    ''' <remarks></remarks>
    Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProgramParametersInfo
        Dim ProgramParametersInfo As CLS_ProgramParametersInfo = Nothing
        Try
            ' An Id of zero or below skips the query and returns Nothing without touching the
            ' database.
            If Id > 0 Then
                If Not String.IsNullOrEmpty(_bookName_Header) Then
                    ' The Id is formatted from an Integer, so only digits and an optional sign
                    ' reach the SQL text. Only the first returned row is mapped.
                    Dim SQL As String = String.Format(GET_SQL_ENTITY, _bookName_Header, Id.ToString)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ProgramParametersInfo = GetEntityObjects(dt.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format(MSG_INVALID_BOOK, _bookName_Header))
                End If
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ProgramParametersInfo
    End Function


    ''' <summary>
    ''' Gets an object Information of the class using the primary key
    ''' </summary>
    ''' <param name="Name"> Parameter name</param>
    ''' <param name="ProcedureId"> Procedure Id</param>
    ''' <returns>Object Information Class</returns>
    ''' <remarks></remarks>
    Public Function GetEntityObjects(ByVal Name As String, ByVal ProcedureId As Integer) As CLS_ProgramParametersInfo
        Dim ProgramParametersInfo As CLS_ProgramParametersInfo = Nothing
        Try
            ' A Nothing or empty name returns Nothing without a query. ProcedureId is not checked,
            ' so zero or negative values are still queried.
            If Not String.IsNullOrEmpty(Name) Then
                If Not String.IsNullOrEmpty(_bookName_Header) Then
                    ' Single quotes in Name are doubled for use inside a SQL string literal, so
                    ' it's becomes it''s. When several rows match, only the first is mapped.
                    Dim SQL As String = String.Format(GET_SQL_ENTITY_BY_FILEDS, _bookName_Header, Name.Replace("'", "''"), ProcedureId.ToString)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ProgramParametersInfo = GetEntityObjects(dt.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format(MSG_INVALID_BOOK, _bookName_Header))
                End If
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ProgramParametersInfo
    End Function


    ''' <summary>
    ''' Gets all of the information from the table
    ''' </summary>
    ''' <returns>A list of Objects information</returns>
    ''' <remarks></remarks>
    Public Function GetEntityObjects() As List(Of CLS_ProgramParametersInfo)
        ' Stays Nothing when the query returns no rows, so callers must treat Nothing as the empty
        ' result rather than expect an empty list.
        Dim ListProgramParametersInfo As List(Of CLS_ProgramParametersInfo) = Nothing
        Try
            Dim ListProgramParametersInfo_Temp As New List(Of CLS_ProgramParametersInfo)
            If Not String.IsNullOrEmpty(_bookName_Header) Then
                Dim SQL As String = String.Format(GET_SQL_ENTITIES, _bookName_Header)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                ' The row count acts as a Boolean here: any nonzero count is True and zero rows
                ' skip the loop, leaving the result Nothing.
                If dt IsNot Nothing AndAlso dt.Rows.Count Then
                    For Each dr As DataRow In dt.Rows
                        ' Each row passes through the DataRow overload. Rows from the table are
                        ' never Nothing, so each list element is a populated object.
                        ListProgramParametersInfo_Temp.Add(GetEntityObjects(dr))
                    Next
                    ListProgramParametersInfo = ListProgramParametersInfo_Temp
                End If
            Else
                Throw New Exception(String.Format(MSG_INVALID_BOOK, BookName))
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ListProgramParametersInfo
    End Function


    ''' <summary>
    ''' Gets all of the information from the table
    ''' </summary>
    ''' <param name="Id">Id del Hijo</param>
    ''' <returns>A list of Objects information</returns>
    ''' <remarks></remarks>
    Public Function GetEntityObjectsList(ByVal Id As Integer) As List(Of CLS_ProgramParametersInfo)
        ' Follows the same contract as the parameterless overload: Nothing when no rows come back,
        ' otherwise one object per row.
        Dim ListInternalBookInfo As List(Of CLS_ProgramParametersInfo) = Nothing
        Try
            Dim ListInternalBookInfo_Temp As New List(Of CLS_ProgramParametersInfo)
            If Not String.IsNullOrEmpty(_bookName_Header) Then
                ' Both the header name and Id fill GET_SQL_ENTITIES_LIST. Unlike the single-record
                ' lookup, Id has no positive check, so 0 still runs the query.
                Dim SQL As String = String.Format(GET_SQL_ENTITIES_LIST, _bookName_Header, Id)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count Then
                    For Each dr As DataRow In dt.Rows
                        ListInternalBookInfo_Temp.Add(GetEntityObjects(dr))
                    Next
                    ListInternalBookInfo = ListInternalBookInfo_Temp
                End If
            Else
                Throw New Exception(String.Format(MSG_INVALID_BOOK, BookName))
            End If

        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return ListInternalBookInfo
    End Function



    ''' <summary>
    ''' Inserts an object information of the class
    ''' </summary>
    ''' <param name="ProgramParametersInfo">Information Object Class</param>
    ''' <returns>Primary key</returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal ProgramParametersInfo As CLS_ProgramParametersInfo) As Integer
        ' -1 is returned when the info object is Nothing, which tells the caller nothing was
        ' inserted, unlike a key returned by InsertinBook.
        Dim Id As Integer = -1, FieldValues As List(Of CLS_FieldValues)
        Try
            If ProgramParametersInfo IsNot Nothing Then
                FieldValues = New List(Of CLS_FieldValues)

                With ProgramParametersInfo
                    ' Id is not sent; the new key comes back from InsertinBook. The column names
                    ' mirror the ones the reader expects, so add a column here, in Update and in
                    ' the row reader together.
                    FieldValues.Add(New CLS_FieldValues("QRY_Comparator", .Comparator, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Des_Description", .Description, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("DefaultValue", .DefaultValue, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("EnvironmentVariable", .EnvironmentVariable, ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("FieldType", .FieldType, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("IdHelp", .IdHelp, ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("ProcedureId", .ProcedureId, ModEnums.FieldType.Numero))
                    ' The Boolean flag is stored as 1 for True and 0 for False. IIf evaluates both
                    ' constant branches and returns Object, which CLS_FieldValues receives as is.
                    FieldValues.Add(New CLS_FieldValues("Mandatory", IIf(.Mandatory, 1, 0), ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("Read_Only", IIf(.Read_Only, 1, 0), ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Type", .Type, ModEnums.FieldType.Texto))
                End With

                Id = InsertinBook(BookName, FieldValues, Nothing)
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return Id
    End Function

    ''' <summary>
    ''' Update an object information of the class
    ''' </summary>
    ''' <param name="ProgramParametersInfo">Information Object Class</param>
    ''' <returns>1 if it was successful, otherwise 0</returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal ProgramParametersInfo As CLS_ProgramParametersInfo) As Integer
        ' Result keeps the Integer default of 0 when the info object is Nothing, which matches the
        ' documented failure value.
        Dim Result As Integer, FieldValues As List(Of CLS_FieldValues)
        Try
            If ProgramParametersInfo IsNot Nothing Then
                FieldValues = New List(Of CLS_FieldValues)

                With ProgramParametersInfo
                    ' This list is the same as the one in Insert, and the two must be kept in
                    ' step.
                    FieldValues.Add(New CLS_FieldValues("QRY_Comparator", .Comparator, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Des_Description", .Description, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Name", .Name, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("DefaultValue", .DefaultValue, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("EnvironmentVariable", .EnvironmentVariable, ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("FieldType", .FieldType, ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("IdHelp", .IdHelp, ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("ProcedureId", .ProcedureId, ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("Mandatory", IIf(.Mandatory, 1, 0), ModEnums.FieldType.Numero))
                    FieldValues.Add(New CLS_FieldValues("Read_Only", IIf(.Read_Only, 1, 0), ModEnums.FieldType.Texto))
                    FieldValues.Add(New CLS_FieldValues("Type", .Type, ModEnums.FieldType.Texto))
                End With

                ' The record to change is identified by the object's Id, which is passed
                ' separately from the field list, so the Id must be set on the object first.
                Result = UpdateinBook(BookName, FieldValues, Nothing, ProgramParametersInfo.Id)
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds DELETE_SQL_ENTITY from the header name and Id and returns the scalar from
    ''' SqlHelper.ExecuteScalar converted to Integer. Id has no range check, so any value is sent to
    ''' the database.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Try
            If Not String.IsNullOrEmpty(_bookName_Header) Then
                Dim SQL As String = String.Format(DELETE_SQL_ENTITY, _bookName_Header, Id)
                Dim Result As Integer = SqlHelper.ExecuteScalar(SQL, ConnectionString)
                Return Result
            Else
                Throw New Exception(String.Format(MSG_INVALID_BOOK, BookName))
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("EXCEPTION {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw table from GET_SQL_SIMPLEENTITIES with no mapping to entity objects. Any
    ''' exception is discarded and Nothing is returned, just as for an empty header name, so callers
    ''' cannot tell a failure from an unresolved book.
    ''' </summary>
    Public Function GetSimpleTableHelp() As DataTable
        Dim Result As DataTable = Nothing
        Try
            If Not String.IsNullOrEmpty(_bookName_Header) Then
                Dim SQL As String = String.Format(GET_SQL_SIMPLEENTITIES, _bookName_Header)
                Result = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            End If
        Catch

        End Try
        Return Result
    End Function


#End Region
End Class
End Namespace
