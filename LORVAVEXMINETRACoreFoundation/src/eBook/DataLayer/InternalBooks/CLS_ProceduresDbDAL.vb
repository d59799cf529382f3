Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Data-access class for the ProceduresDb book: it reads rows from the book's header table into
    ''' CLS_ProceduresDbInfo objects, writes them back through the shared Functions book helpers or
    ''' direct SQL, and builds and runs procedure scripts from a ProcedureSchema lookup.
    ''' </summary>
    Public Class CLS_ProceduresDbDAL

        ''' <summary>
        ''' Book identifier passed to Functions.InsertinBook and Functions.UpdateinBook, and used in
        ''' some "Wrong Table name" messages.
        ''' </summary>
        Public Const BookName As String = "ProceduresDb"

        ''' <summary>
        ''' Resolved once per instance from the book name. Every query method first checks that it
        ''' is not empty, and throws or returns Nothing instead of querying when it is.
        ''' </summary>
        Private Property BaseTable As String = Functions.GetHeaderTableName("ProceduresDb")


        Public Const SPBaseName As String = "usp_"

        ''' <summary>
        ''' Connection string for every SqlHelper call below. It stays Nothing when the constructor
        ''' finds no usable configuration, so callers must then assign it before any query runs.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' Copies the system connection string only when the global config exists and the
            ' string is non-empty.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Maps one row to an info object. Each column is copied only when it is not DBNull, so a
        ''' NULL column leaves that property at its default. The row must contain all five columns,
        ''' or Row.Item throws and the error is rethrown with the GetEntityObjects prefix.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As System.Data.DataRow) As CLS_ProceduresDbInfo
            Try
                If Row Is Nothing Then Return Nothing
                Dim ProceduresInfo As New CLS_ProceduresDbInfo
                With ProceduresInfo
                    If Not IsDBNull(Row.Item("CODE")) Then
                        .Code = Row.Item("CODE")
                    End If
                    If Not IsDBNull(Row.Item("DESCRIPTION")) Then
                        .Description = Row.Item("DESCRIPTION")
                    End If
                    If Not IsDBNull(Row.Item("ID")) Then
                        .Id = Row.Item("ID")
                    End If
                    If Not IsDBNull(Row.Item("NAME")) Then
                        .Name = Row.Item("NAME")
                    End If
                    If Not IsDBNull(Row.Item("STORED_PROCEDURE")) Then
                        .StoredProcedure = Row.Item("STORED_PROCEDURE")
                    End If
                End With
                Return ProceduresInfo
            Catch ex As Exception
                ' Every method with this catch block writes the prefixed message to the console
                ' and throws a new plain Exception with it. Callers therefore lose the original
                ' exception type and see the same "GetEntityObjects:" prefix from every method.
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Loads one procedure by numeric ID. The result is Nothing when Id is zero or negative,
        ''' and also when no row matches, because the function then reaches its end without a
        ''' Return.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProceduresDbInfo
            Try
                If Id > 0 Then
                    If Not String.IsNullOrEmpty(BaseTable) Then
                        Dim Str As String
                        ' For example, Id = 5 produces "Select * from <header table> Where ID =
                        ' 5". The integer is formatted straight into the text.
                        Str = String.Format("Select * from {0} Where ID = {1}", BaseTable, Id)
                        Dim dt As DataTable
                        dt = SqlHelper.ExecuteDatatable(Str, ConnectionString)
                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                            ' Only the first returned row is mapped, even if several rows share
                            ' the ID.
                            Return Me.GetEntityObjects(dt.Rows(0))
                        End If
                    Else
                        Throw New Exception(String.Format("Wrong Table name {0}", BaseTable))
                    End If
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Looks a procedure up by its CODE column. The value passes through Funciones.sqlEscape
        ''' before it is quoted into the WHERE clause. The result is Nothing when no row matches.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Code As String) As CLS_ProceduresDbInfo
            Try
                If Not String.IsNullOrEmpty(BaseTable) Then
                    Dim Str As String
                    Str = String.Format("Select * from {0} Where {1} = '{2}'", BaseTable, CLS_ProceduresDbInfo.DataBaseFieldNames.Code, Funciones.sqlEscape(Code))
                    Dim dt As DataTable
                    dt = SqlHelper.ExecuteDatatable(Str, ConnectionString)
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        Return Me.GetEntityObjects(dt.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format("Wrong Table name {0}", BaseTable))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Same CODE filter as the lookup above, but every matching row is mapped into the list. An
        ''' empty list comes back when nothing matches.
        ''' </summary>
        Public Function GetEntityLists(ByVal Code As String) As List(Of CLS_ProceduresDbInfo)
            Try
                If Not String.IsNullOrEmpty(BaseTable) Then
                    Dim Str As String
                    Str = String.Format("Select * from {0} Where {1} = '{2}'", BaseTable, CLS_ProceduresDbInfo.DataBaseFieldNames.Code, Funciones.sqlEscape(Code))
                    Dim dt As DataTable
                    dt = SqlHelper.ExecuteDatatable(Str, ConnectionString)
                    Dim dicts As New List(Of CLS_ProceduresDbInfo)
                    For Each dr As DataRow In dt.Rows
                        dicts.Add(Me.GetEntityObjects(dr))
                    Next
                    Return dicts
                Else
                    Throw New Exception(String.Format("Wrong Table name {0}", BaseTable))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Returns every row of the header table. On no rows the result is an empty list, never
        ''' Nothing, so callers can iterate without a null check.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_ProceduresDbInfo)
            Try
                Dim dicts As New List(Of CLS_ProceduresDbInfo)
                If Not String.IsNullOrEmpty(BaseTable) Then
                    Dim Str As String
                    Str = String.Format("Select * from {0} ", BaseTable)
                    Dim dt As DataTable
                    dt = SqlHelper.ExecuteDatatable(Str, ConnectionString)
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return dicts
                    For Each dr As DataRow In dt.Rows
                        dicts.Add(Me.GetEntityObjects(dr))
                    Next
                Else
                    Throw New Exception(String.Format("Wrong Table name {0}", BookName))
                End If
                Return dicts
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Inserts a new record and returns the id from Functions.InsertinBook. A Nothing argument
        ''' returns 0. A failed validation throws rather than returning 0, because IsValidForInsert
        ''' never returns False.
        ''' </summary>
        Public Function Insert(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            Try
                If ProceduresDbInfo Is Nothing OrElse Not IsValidForInsert(ProceduresDbInfo) Then Return 0
                Dim LstFields As New List(Of CLS_FieldValues)
                ' Id is not sent here. Only the four text fields are written, and the new id comes
                ' back from InsertinBook.
                LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Code, ProceduresDbInfo.Code, ModEnums.FieldType.Texto))
                LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Description, ProceduresDbInfo.Description, ModEnums.FieldType.Texto))
                LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Name, ProceduresDbInfo.Name, ModEnums.FieldType.Texto))
                LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.StoredProcedure, ProceduresDbInfo.StoredProcedure, ModEnums.FieldType.Texto))

                Dim id As Integer = Functions.InsertinBook(BookName, LstFields, Nothing)
                Return id
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Writes all five fields of an existing record. When the argument is Nothing, no Return is
        ''' reached and the function yields the Integer default, 0.
        ''' </summary>
        Public Function Update(ByVal ProceduresDbInfo As CLS_ProceduresDbInfo) As Integer
            Try

                If ProceduresDbInfo IsNot Nothing Then
                    Dim LstFields As New List(Of CLS_FieldValues)

                    With ProceduresDbInfo
                        LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Id, .Id, ModEnums.FieldType.Numero))
                        LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Code, .Code, ModEnums.FieldType.Texto))
                        LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Description, .Description, ModEnums.FieldType.Texto))
                        LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.Name, .Name, ModEnums.FieldType.Texto))
                        LstFields.Add(New CLS_FieldValues(CLS_ProceduresDbInfo.DataBaseFieldNames.StoredProcedure, .StoredProcedure, ModEnums.FieldType.Texto))
                    End With
                    ' The record's Id goes both into the field list and as the separate key
                    ' argument that UpdateinBook uses to find the row.
                    Dim id As Integer = Functions.UpdateinBook(BookName, LstFields, Nothing, ProceduresDbInfo.Id)
                    Return id
                End If

            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Deletes by ID and returns the affected-row count from ExecuteNonQuery. The count is 0
        ''' when no row has that ID.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Try
                If Not String.IsNullOrEmpty(BaseTable) Then
                    Dim Str As String
                    Str = String.Format("DELETE FROM {0} WHERE  ID = {1}", BaseTable, Id)
                    Return SqlHelper.ExecuteNonQuery(Str, ConnectionString)
                Else
                    Throw New Exception(String.Format("Wrong Table name {0}", BookName))
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("GetEntityObjects: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Returns only ID and NAME of every row. The result is Nothing when the table name is
        ''' empty, and any error is rethrown with just its message.
        ''' </summary>
        Public Function GetSimpleTableHelp() As DataTable
            Dim dt As DataTable = Nothing
            Try
                If Not String.IsNullOrEmpty(BaseTable) Then
                    Dim Str As String
                    Str = String.Format("Select ID, NAME FROM {0}", BaseTable)
                    dt = SqlHelper.ExecuteDatatable(Str, ConnectionString)
                End If

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return dt
        End Function

        ''' <summary>
        ''' Verifica si el Actor puede ser insertado chequeando sus requerimientos
        ''' </summary>
        Public Function IsValidForInsert(ByVal ProceduresInfo As CLS_ProceduresDbInfo) As Boolean
            'Verificar Campos Obligatorios
            If ProceduresInfo.Name.Trim = String.Empty Then
                ' Name is mandatory. A blank or whitespace-only name throws instead of returning
                ' False. A Nothing Name throws a NullReferenceException from Trim.
                Throw New Exception("Name field is mandatory and it can not be empty")
            Else
                Dim str As String
                ' The format arguments are in reverse order: {1} is the table and {0} is the
                ' escaped name. Any existing row with the same NAME counts as a duplicate.
                str = String.Format("Select count(*) from {1} Where NAME = '{0}'", Funciones.sqlEscape(ProceduresInfo.Name), BaseTable)
                Dim cnt As Integer = SqlHelper.ExecuteScalar(str, ConnectionString)
                ' One or more matches throws, so the caller's Insert never reaches InsertinBook
                ' for a repeated name.
                If cnt >= 1 Then
                    Throw New Exception("CODE is already registered in Procedures table, Please user updating instead inserting.")
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Actualiza el Stored Procedure Base Asociado a la Entidad 
        ''' </summary>
        Public Function UpdateBaseStoredProcedure(ByVal ProcedureInfo As CLS_ProceduresDbInfo) As Boolean
            ' Builds a procedure script named after the trimmed, upper-cased Name. Its parameter
            ' list comes from the ProcedureSchema rows for that name, and its body is the
            ' StoredProcedure text. The script is executed and True is returned; failures
            ' propagate as exceptions.
            Dim BaseStoredProcedure As String = Functions.GetHeaderTableName("ProcedureSchema")
            Dim Str As String = String.Format("Select * from  " & BaseStoredProcedure & " Where  CODE = '{0}'", Funciones.sqlEscape(ProcedureInfo.Name.Trim.ToUpper))
            Dim StrFields As StringBuilder
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Str, ConnectionString)
            StrFields = New StringBuilder
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                For Each Rw As DataRow In dt.Rows
                    Dim Operation As String
                    ' Rows with an empty FIELD are skipped, and FIELD values other than the four
                    ' cases below add nothing.
                    If Not Rw("FIELD").ToString.Trim = String.Empty Then
                        Operation = Rw("FIELD").ToString.Trim.ToUpper
                        Select Case Operation
                            Case "F_CODE"
                                ' A comma is prefixed once the builder already holds text. For
                                ' example, rows NAME "Qty" with FIELD SIZE, then NAME "Flag" with
                                ' FIELD F_CODE, give "@Qty INTEGER,@Flag BYTE". F_CODE maps to
                                ' BYTE; SIZE, PRECISION and F_SCALE map to INTEGER.
                                StrFields.AppendFormat("{0}@{1} BYTE", IIf(StrFields.ToString.Trim <> String.Empty, ",", String.Empty), Rw("NAME").ToString.Trim, IIf(String.Compare(Rw("NULLABLE").ToString, "no", True) = 0, String.Empty, " NOT NULL"))
                            Case "SIZE"
                                StrFields.AppendFormat("{0}@{1} INTEGER", IIf(StrFields.ToString.Trim <> String.Empty, ",", String.Empty), Rw("NAME").ToString.Trim, IIf(String.Compare(Rw("NULLABLE").ToString, "no", True) = 0, String.Empty, " NOT NULL"))
                            Case "PRECISION"
                                StrFields.AppendFormat("{0}@{1} INTEGER", IIf(StrFields.ToString.Trim <> String.Empty, ",", String.Empty), Rw("NAME").ToString.Trim, IIf(String.Compare(Rw("NULLABLE").ToString, "no", True) = 0, String.Empty, " NOT NULL"))
                            Case "F_SCALE"
                                StrFields.AppendFormat("{0}@{1} INTEGER", IIf(StrFields.ToString.Trim <> String.Empty, ",", String.Empty), Rw("NAME").ToString.Trim, IIf(String.Compare(Rw("NULLABLE").ToString, "no", True) = 0, String.Empty, " NOT NULL"))
                        End Select
                    End If
                Next
            End If
            ' The schema rows for this procedure name are removed after they have been read into
            ' StrFields. The deleted count then decides the header form below.
            Str = "DELETE FROM ProcedureSchema WHERE CODE = '" & Funciones.sqlEscape(ProcedureInfo.Name.Trim.ToUpper) & "'"
            Dim cnt As Integer = SqlHelper.ExecuteNonQuery(Str, ConnectionString)
            Dim ResType As String = String.Empty
            ' When at least one schema row was deleted, the header uses CREATE OR ALTER; otherwise
            ' it uses CREATE. For example, Name " myProc " with no rows deleted gives "CREATE
            ' PROCEDURE MYPROC RESULT(@RESULT = 1)".
            If cnt >= 1 Then ResType = String.Format("CREATE OR ALTER PROCEDURE {1} {0}", "RESULT(@RESULT = 1)", ProcedureInfo.Name.Trim.ToUpper) Else ResType = String.Format("CREATE PROCEDURE {1} {0}", "RESULT(@RESULT = 1)", ProcedureInfo.Name.Trim.ToUpper)
            Dim RtSP As New System.Text.StringBuilder()
            RtSP.AppendLine()
            ' The script starts with comment lines carrying the current timestamp, so every
            ' generated text differs.
            RtSP.AppendLine(String.Format("-- {0} ", Now))
            RtSP.AppendLine("-- Inserta Elementos en la Table Procedures")
            RtSP.AppendLine("-- PARAMETROS")
            RtSP.AppendLine(ResType)
            ' The parameter line is written only when at least one schema row produced a
            ' parameter.
            If StrFields.ToString.Trim <> String.Empty Then RtSP.AppendLine(StrFields.ToString)
            RtSP.AppendLine("BEGIN")
            RtSP.AppendLine("Select 1 AS RESULT ")
            ' The stored procedure text is inserted verbatim between BEGIN and END, after the
            ' fixed "Select 1 AS RESULT" line.
            RtSP.Append(ProcedureInfo.StoredProcedure)
            RtSP.AppendLine()
            RtSP.AppendLine("END")

            ' When SqlHelper.CHKConnections is set, the script goes through SqlHelper. Otherwise
            ' it runs on a dedicated connection inside a transaction.
            If Not SqlHelper.CHKConnections Is Nothing Then
                SqlHelper.ExecuteNonQuery(RtSP.ToString, ConnectionString)
            Else
                Using connection As New SqlClient.SqlConnection(ConnectionString)
                    connection.Open()
                    ' The script runs under ReadCommitted. Any failure rolls the transaction back
                    ' and is rethrown unchanged, so nothing partial is committed.
                    Dim tran As SqlClient.SqlTransaction = connection.BeginTransaction(IsolationLevel.ReadCommitted)
                    Try
                        Using cmd As New SqlClient.SqlCommand(RtSP.ToString, connection, tran)
                            cmd.ExecuteNonQuery()
                        End Using
                        tran.Commit()
                    Catch
                        tran.Rollback()
                        Throw
                    Finally
                        If connection IsNot Nothing Then connection.Close()
                    End Try
                End Using
            End If
            Return True
        End Function
        ''' <summary>
        ''' Shared helper that returns the DROP TABLE and CREATE TABLE text for the header table
        ''' without running it. It returns Nothing when the table name is empty or any exception
        ''' occurs, because the empty Catch swallows the error and falls through.
        ''' </summary>
        Public Shared Function UpdateTableShema() As String
            Try
                Dim SBD As New System.Text.StringBuilder
                Dim BaseTable As String = Functions.GetHeaderTableName("ProceduresDb")
                If Not String.IsNullOrEmpty(BaseTable) Then
                    With SBD
                        .AppendLine(String.Format("DROP TABLE {0} ", BaseTable))
                        .AppendLine(String.Format("CREATE TABLE {0} ", BaseTable))
                    End With
                    Return SBD.ToString
                End If
            Catch
            End Try

        End Function
    End Class
End Namespace
