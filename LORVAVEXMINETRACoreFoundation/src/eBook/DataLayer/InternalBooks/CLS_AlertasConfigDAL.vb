' Reads and writes the alert configuration records of the eAviso book, looking up its physical
' table name through CLS_MAESTRA on every call. The lookups by Id and by title run a SELECT and
' pass the first row to the DataRow overload of GetEntityObject, which is the one place columns
' become a CLS_AlertasConfigInfo; VerifyNewAlerts reuses it for every row. Insert and Update go
' through Functions.InsertinBook and UpdateinBook, while Delete, GetId and the help-table queries
' build their SQL directly. Every method uses the ConnectionString property.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks

    Public Class CLS_AlertasConfigDAL

        ''' <summary>
        ''' Logical book name; GetHeaderTableName turns it into the real table name, and the error
        ''' messages quote it when that lookup returns an empty name.
        ''' </summary>
        Public Const BookName As String = "eAviso"

        ''' <summary>
        ''' Stays Nothing when the global configuration is missing or its system connection string
        ''' is empty, so it has to be assigned before any query in that case; every method passes it
        ''' unchanged to CLS_MAESTRA and SqlHelper.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub


        ''' <summary>
        ''' Returns Nothing when the query yields no rows, because the function then reaches its end
        ''' without a Return. Id is an Integer, so it is formatted straight into the SQL text.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_AlertasConfigInfo
            Try
                Dim obj As CLS_MAESTRA = New CLS_MAESTRA()
                obj.ConnectionString = ConnectionString
                Dim strTableName As String = obj.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(strTableName) Then
                    Dim strConsult As String = String.Format("SELECT * FROM {0} WHERE Id = {1}", strTableName, Id)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(strConsult, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Return GetEntityObject(dt.Rows(0))
                    End If
                Else
                    Throw New Exception($"No se encuentra la tabla de {BookName} en la base de datos")
                End If
            Catch ex As Exception
                ' Every failure, including the missing-table exception thrown inside this Try, is
                ' logged to the console and rethrown as a plain Exception carrying only the
                ' message, so the original type and stack are lost and a failure in the DataRow
                ' overload shows the prefix twice.
                Dim msg As String = $"Error GetEntityObject: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Only the first row with a matching Titulo is mapped; further duplicates are ignored, and
        ''' no match returns Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal Titulo As String) As CLS_AlertasConfigInfo
            Try
                Dim obj As CLS_MAESTRA = New CLS_MAESTRA()
                obj.ConnectionString = ConnectionString

                Dim strTableName As String = obj.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(strTableName) Then
                    ' Single quotes in the title are doubled so the value stays one SQL string
                    ' literal, e.g. it's becomes 'it''s'.
                    Dim strConsult As String = String.Format("SELECT * FROM {0} WHERE [{1}]='{2}'", strTableName, "Titulo", Replace(Titulo, "'", "''"))
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(strConsult, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Return GetEntityObject(dt.Rows(0))
                    End If
                Else
                    Throw New Exception($"No se encuentra la tabla de {BookName} en la base de datos")
                End If
            Catch ex As Exception
                Dim msg As String = $"Error GetEntityObject: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' A DBNull column is skipped and keeps the new object's default value. All six columns
        ''' must exist, since indexing a DataRow by a missing column name throws, so rows from the
        ''' three-column help queries cannot be passed here.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_AlertasConfigInfo
            Try
                If Not Row Is Nothing Then
                    Dim obj As CLS_AlertasConfigInfo = New CLS_AlertasConfigInfo()

                    If Not IsDBNull(Row("Id")) Then obj.Id = CInt(Row("Id"))
                    ' Activo is converted with CInt on the way in, and Insert and Update turn it
                    ' back into 1 or 0.
                    If Not IsDBNull(Row("Activo")) Then obj.Activo = CInt(Row("Activo"))
                    If Not IsDBNull(Row("IdProceso")) Then obj.IdProceso = CInt(Row("IdProceso"))
                    If Not IsDBNull(Row("Instrucciones")) Then obj.Instrucciones = Row("Instrucciones")
                    If Not IsDBNull(Row("Titulo")) Then obj.Titulo = Row("Titulo")
                    If Not IsDBNull(Row("Valor")) Then obj.Valor = Row("Valor")

                    Return obj
                Else
                    Throw New Exception("Verifique el dato obtenido en la base de datos")
                End If
            Catch ex As Exception
                Dim msg As String = $"Error GetEntityObject: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' The scalar result is converted to Integer. With no Try block, lookup and database errors
        ''' reach the caller unwrapped and without console logging.
        ''' </summary>
        Public Function GetId(ByVal titulo As String) As Integer
            Dim objMaestra As CLS_MAESTRA = New CLS_MAESTRA()
            objMaestra.ConnectionString = ConnectionString
            Dim strTableName As String = objMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(strTableName) Then
                Dim strConsult As String = String.Format("SELECT Id FROM {0} WHERE [{1}]='{2}'", strTableName, "Titulo", Replace(titulo, "'", "''"))
                Return SqlHelper.ExecuteScalar(strConsult, ConnectionString)
            Else
                Throw New Exception($"No se encuentra la tabla de {BookName} en la base de datos")
            End If
        End Function

        ''' <summary>
        ''' Id is left out of the field list, and the integer returned by InsertinBook is passed
        ''' back. A Nothing argument raises an exception that the Catch wraps with the Error
        ''' insertando prefix.
        ''' </summary>
        Public Function Insert(ByVal AvisoConfig As CLS_AlertasConfigInfo) As Integer
            Try
                If AvisoConfig IsNot Nothing Then
                    With AvisoConfig
                        Dim lstFieldValues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        ' Stored as 1 when the value evaluates as true and 0 otherwise.
                        lstFieldValues.Add(New CLS_FieldValues("Activo", IIf(.Activo, 1, 0), FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("IdProceso", .IdProceso, FieldType.Numero))
                        lstFieldValues.Add(New CLS_FieldValues("Instrucciones", .Instrucciones, FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("Titulo", .Titulo, FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("Valor", .Valor, FieldType.Texto))
                        Return Functions.InsertinBook(BookName, lstFieldValues, Nothing, ConnectionString)
                    End With
                Else
                    Throw New Exception("Configuración de alerta, vacia")
                End If
            Catch ex As Exception
                Dim msg As String = $"Error insertando: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same fields as Insert plus Id, with .Id also passed as the key of the row to change.
        ''' </summary>
        Public Function Update(ByVal AvisoConfig As CLS_AlertasConfigInfo) As Integer
            Try
                If AvisoConfig IsNot Nothing Then
                    With AvisoConfig
                        Dim lstFieldValues As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                        lstFieldValues.Add(New CLS_FieldValues("Activo", IIf(.Activo, 1, 0), FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("Id", .Id, FieldType.Numero))
                        lstFieldValues.Add(New CLS_FieldValues("IdProceso", .IdProceso, FieldType.Numero))
                        lstFieldValues.Add(New CLS_FieldValues("Instrucciones", .Instrucciones, FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("Titulo", .Titulo, FieldType.Texto))
                        lstFieldValues.Add(New CLS_FieldValues("Valor", .Valor, FieldType.Texto))
                        Return Functions.UpdateinBook(BookName, lstFieldValues, Nothing, .Id, ConnectionString)
                    End With
                Else
                    Throw New Exception("Configuración de alerta, vacia")
                End If
            Catch ex As Exception
                Dim msg As String = $"Error actualizando: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


        Public Function Delete(ByVal AvisoId As Integer) As Integer
            Dim objMaestra As CLS_MAESTRA = New CLS_MAESTRA()
            objMaestra.ConnectionString = ConnectionString
            Dim strTableName As String = objMaestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(strTableName) Then
                Dim strConsult As String = String.Format("DELETE FROM {0} WHERE [{1}]={2}; SELECT @@ROWCOUNT", strTableName, "Id", AvisoId)
                Return SqlHelper.ExecuteScalar(strConsult, ConnectionString)
            Else
                Throw New Exception($"No se encuentra la tabla de {BookName} en la base de datos")
            End If
        End Function


        ''' <summary>
        ''' ORDER BY 2 sorts by the second selected column, Titulo, so reordering the column list
        ''' changes the sort.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim _maestra As CLS_MAESTRA = New CLS_MAESTRA()
            _maestra.ConnectionString = ConnectionString
            With _maestra
                Dim HeaderTable As String = .GetHeaderTableName(BookName)
                Dim sSQL As String = String.Format("SELECT {0},{1},{2} FROM {3} ORDER BY 2", "Id", "Titulo",
                                                   "Valor", HeaderTable)
                Return SqlHelper.ExecuteDatatable(sSQL, ConnectionString)
            End With
        End Function


        ''' <summary>
        ''' Keeps only rows whose Activo is 1, the value Insert and Update store for a true Activo.
        ''' </summary>
        Public Function GetActiveAlerts() As DataTable
            Dim _maestra As CLS_MAESTRA = New CLS_MAESTRA()
            _maestra.ConnectionString = ConnectionString
            With _maestra
                Dim HeaderTable As String = .GetHeaderTableName(BookName)
                Dim sSQL As String = String.Format(
                    "SELECT {0},{1},{2} FROM {3} AS Main WHERE Main.Activo=1 ORDER BY 2", "Id", "Titulo", "Valor",
                    HeaderTable)
                Return SqlHelper.ExecuteDatatable(sSQL, ConnectionString)
            End With
        End Function

        ''' <summary>
        ''' Maps each row of the whole table through GetEntityObject(DataRow). An empty table
        ''' returns lstAlertas, which stays Nothing, and errors are rethrown with only their message
        ''' and no console output.
        ''' </summary>
        Public Function VerifyNewAlerts() As List(Of CLS_AlertasConfigInfo)
            Dim lstAlertas As List(Of CLS_AlertasConfigInfo) = Nothing
            Try
                Dim lstEntities As List(Of CLS_AlertasConfigInfo) = New List(Of CLS_AlertasConfigInfo)
                Dim entity As CLS_AlertasConfigInfo = New CLS_AlertasConfigInfo()
                Dim obj As CLS_MAESTRA = New CLS_MAESTRA()
                obj.ConnectionString = ConnectionString

                Dim strTableName As String = obj.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(strTableName) Then
                    Dim strConsult As String = String.Format("SELECT * FROM {0}", strTableName)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(strConsult, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            entity = GetEntityObject(row)
                            lstEntities.Add(entity)
                        Next
                        Return lstEntities
                    End If
                Else
                    Throw New Exception($"No se encuentra la tabla de {BookName} en la base de datos")
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            Return lstAlertas
        End Function

    End Class

End Namespace
