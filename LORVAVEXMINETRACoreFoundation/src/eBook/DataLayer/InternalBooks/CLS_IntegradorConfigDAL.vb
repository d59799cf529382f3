' Reads and writes the records of the book named by BookName through the shared SqlHelper and the
' book functions, and maps each row to a CLS_IntegradorConfigInfo. Every query first asks a
' CLS_MAESTRA, built on the same connection string, for the book's header table name, and throws
' when that name comes back empty. The Id and Code lookups build a query, keep only the first
' returned row and hand it to the DataRow overload for field mapping. Insert and Update turn the
' entity back into a field list that uses the same column keys. The constructor takes the
' connection string from the global configuration; failing that, callers must set ConnectionString
' before any call.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Tables
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_IntegradorConfigDAL
        ''' <summary>
        ''' Name under which this book is registered. It is passed to CLS_MAESTRA to resolve the
        ''' header table and to the insert and update helpers.
        ''' </summary>
        Public Const BookName As String = "iIntegradorConfig"

#Region "Propiedad Cadena de Conexión"
        ''' <summary>
        ''' Used both for the table name lookup and for the SQL itself. It stays Nothing when the
        ''' constructor finds no usable global value.
        ''' </summary>
        Public Property ConnectionString As String
#End Region

#Region "[ Constructor ]"
        Public Sub New()
            ' Guards against a missing configuration object or an empty string. In either case the
            ' property keeps its default of Nothing and must be assigned by the caller.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub
#End Region

#Region "   Obtener Información "

        ''' <summary>
        ''' Looks up one record by its numeric Id. It returns Nothing when no row matches, and when
        ''' several rows match only the first is mapped.
        ''' </summary>
        Public Function GetEntityObject(Id As Integer) As CLS_IntegradorConfigInfo
            Dim Result As CLS_IntegradorConfigInfo = Nothing
            Try
                Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
                Dim HeaderTableName As String = BookLogic.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' Id is an Integer, so it is formatted straight into the query text with no
                    ' quoting or escaping step.
                    Dim QueryString As String = String.Format(p.a(112630891), HeaderTableName, Id)
                    Dim ResultData As DataTable = SqlHelper.ExecuteDatatable(QueryString, Me.ConnectionString)
                    If ResultData IsNot Nothing AndAlso ResultData.Rows.Count > 0 Then
                        Result = Me.GetEntityObject(ResultData.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format(p.a(112630815), BookName))
                End If
            Catch ex As Exception
                ' Every failure is reformatted into a new message, echoed to the console and
                ' rethrown as a plain Exception that carries only the Message text. That includes
                ' the exception thrown for an empty table name and any error from the row mapper.
                ' Because the row overload wraps its own errors with the same template, a mapping
                ' error reaches the caller wrapped twice.
                Dim ErrMsg As String = String.Format(p.a(112520001), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Looks up one record by its code column, the same column key that the Clave property is
        ''' read from and written to.
        ''' </summary>
        Public Function GetEntityObject(Code As String) As CLS_IntegradorConfigInfo
            Dim Result As CLS_IntegradorConfigInfo = Nothing
            Try
                Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
                Dim HeaderTableName As String = BookLogic.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' A Nothing code is treated as empty text, and each single quote is doubled so
                    ' it is matched literally inside the quoted SQL literal. For example, AB'C is
                    ' written into the query as AB''C.
                    Dim QueryString As String = String.Format(p.a(112661604), HeaderTableName, p.a(112629878), If(Code, String.Empty).Replace("'", "''"))
                    Dim ResultData As DataTable = SqlHelper.ExecuteDatatable(QueryString, Me.ConnectionString)
                    If ResultData IsNot Nothing AndAlso ResultData.Rows.Count > 0 Then
                        Result = Me.GetEntityObject(ResultData.Rows(0))
                    End If
                Else
                    Throw New Exception(String.Format(p.a(112630815), BookName))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112520001), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Maps one DataRow to a new entity. Unlike the lookup overloads, it throws when the row is
        ''' Nothing instead of returning Nothing.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As CLS_IntegradorConfigInfo


            Try
                If (Row IsNot Nothing) Then
                    Dim Result As New CLS_IntegradorConfigInfo

                    ' Nullable columns are copied only when they hold a value, so a NULL leaves
                    ' the entity's default for that property in place.
                    If Not IsDBNull(Row(p.a(112623990))) Then
                        Result.Id = Row(p.a(112623990))
                    End If

                    ' The three text columns are not checked for DBNull. DBNull.ToString yields an
                    ' empty string, so a NULL arrives as empty text, and surrounding spaces are
                    ' trimmed.
                    Result.Clave = Row(p.a(112629878)).ToString.Trim
                    Result.Nombre = Row(p.a(112628614)).ToString.Trim
                    Result.Descripcion = Row(p.a(112628617)).ToString.Trim
                    If Not IsDBNull(Row(p.a(112520062))) Then
                        ' Only a stored value equal to 1 becomes True; 0, 2 or any other number
                        ' becomes False. This matches the 1 or 0 that Insert and Update write.
                        Result.UsarAgenda = IIf(Row(p.a(112520062)) = 1, True, False)
                    End If
                    If Not IsDBNull(Row(p.a(112629566))) Then
                        Result.BookId = Row(p.a(112629566))
                    End If
                    If Not IsDBNull(Row(p.a(112628885))) Then
                        Result.ViewId = Row(p.a(112628885))
                    End If

                    If Not IsDBNull(Row(p.a(112519949))) Then
                        Result.ScheduleId = Row(p.a(112519949))
                    End If
                    If Not IsDBNull(Row(p.a(112519964))) Then
                        ' Assigned from the raw column value through late-bound conversion, so the
                        ' column's type must convert to the property's type or the mapping throws.
                        Result.ShowEmailButton = Row(p.a(112519964))
                    End If

                    ' The Sys and No pairs below are read the same way. Each is written back with
                    ' the numeric field type by Insert and Update.
                    If Not IsDBNull(Row(p.a(112519990))) Then
                        Result.SysAdd = Row(p.a(112519990))
                    End If

                    If Not IsDBNull(Row(p.a(112519993))) Then
                        Result.NoAdd = Row(p.a(112519993))
                    End If

                    If Not IsDBNull(Row(p.a(112519373))) Then
                        Result.SysEdit = Row(p.a(112519373))

                    End If
                    If Not IsDBNull(Row(p.a(112519391))) Then
                        Result.NoEdit = Row(p.a(112519391))
                    End If

                    If Not IsDBNull(Row(p.a(112519394))) Then
                        Result.SysDelete = Row(p.a(112519394))
                    End If

                    If Not IsDBNull(Row(p.a(112519410))) Then
                        Result.NoDelete = Row(p.a(112519410))
                    End If

                    If Not IsDBNull(Row(p.a(112519299))) Then
                        Result.SysTracing = Row(p.a(112519299))
                    End If
                    If Not IsDBNull(Row(p.a(112519314))) Then
                        Result.NoTracing = Row(p.a(112519314))
                    End If

                    If Not IsDBNull(Row(p.a(112519330))) Then
                        Result.SysTools = Row(p.a(112519330))
                    End If

                    If Not IsDBNull(Row(p.a(112519347))) Then
                        Result.NoTools = Row(p.a(112519347))
                    End If
                    If Not IsDBNull(Row(p.a(112519237))) Then
                        ' Read here as a plain value, although Insert and Update write it with the
                        ' SiNo field type rather than Numero.
                        Result.AutoSummaryTypeNum = Row(p.a(112519237))
                    End If
                    Return Result
                Else
                    Throw New Exception(p.a(112631169))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112520001), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try

        End Function

        ''' <summary>
        ''' Returns the Id for a code through a scalar query, and the scalar result is converted
        ''' implicitly to Integer. Unlike the other methods it has no Try block, so its errors reach
        ''' the caller unwrapped and are not echoed to the console.
        ''' </summary>
        Public Function GetId(Code As String) As Integer

            Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
            Dim HeaderTableName As String = BookLogic.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeaderTableName) Then
                ' Uses the same Nothing handling and quote doubling as GetEntityObject(Code).
                Dim QueryString As String = String.Format(p.a(112508258), HeaderTableName, p.a(112629878), If(Code, String.Empty).Replace("'", "''"))
                Return SqlHelper.ExecuteScalar(QueryString, Me.ConnectionString)
            Else
                Throw New Exception(String.Format(p.a(112630815), BookName))
            End If
        End Function
#End Region

#Region "	Insertar Información "
        ''' <summary>
        ''' Builds one CLS_FieldValues entry per column, each holding its value and field type, then
        ''' lets Functions.InsertinBook write the record for this book and passes through the
        ''' helper's return value.
        ''' </summary>
        Public Function Insert(Additional As CLS_IntegradorConfigInfo) As Integer
            Try
                If Additional IsNot Nothing Then
                    With Additional
                        Dim Fields As New List(Of CLS_FieldValues)

                        ' Id is not in this list, so the insert helper or the database supplies
                        ' it. Apart from that leading Id entry, the column keys and their order
                        ' match Update.
                        Fields.Add(New CLS_FieldValues(p.a(112629878), .Clave, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112628614), .Nombre, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112628617), .Descripcion, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112629566), .BookId, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112628885), .ViewId, ModEnums.FieldType.Numero))
                        ' The boolean is stored as 1 or 0 in a numeric column, which is the
                        ' encoding GetEntityObject(Row) reads back.
                        Fields.Add(New CLS_FieldValues(p.a(112520062), IIf(.UsarAgenda, 1, 0), ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519949), .ScheduleId, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519964), .ShowEmailButton, ModEnums.FieldType.SiNo))

                        Fields.Add(New CLS_FieldValues(p.a(112519990), .SysAdd, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519993), .NoAdd, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519373), .SysEdit, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519391), .NoEdit, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519394), .SysDelete, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519410), .NoDelete, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519299), .SysTracing, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519314), .NoTracing, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519330), .SysTools, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519347), .NoTools, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519237), .AutoSummaryTypeNum, ModEnums.FieldType.SiNo))

                        Return Functions.InsertinBook(BookName, Fields, Nothing, Me.ConnectionString)
                    End With
                Else
                    ' A Nothing entity is rejected inside the Try, so its message also goes
                    ' through the wrapping in the Catch below.
                    Throw New Exception(p.a(112631221))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112519260), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Sends the full field list, including Id, and also passes .Id on its own so that
        ''' Functions.UpdateinBook knows which record to change. Every column is rewritten, not only
        ''' the changed ones.
        ''' </summary>
        Public Function Update(Additional As CLS_IntegradorConfigInfo) As Integer
            Try
                If Additional IsNot Nothing Then
                    With Additional
                        Dim Fields As New List(Of CLS_FieldValues)
                        Fields.Add(New CLS_FieldValues(p.a(112623990), .Id, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112629878), .Clave, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112628614), .Nombre, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112628617), .Descripcion, ModEnums.FieldType.Texto))
                        Fields.Add(New CLS_FieldValues(p.a(112629566), .BookId, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112628885), .ViewId, ModEnums.FieldType.Numero))
                        ' Uses the same 1 or 0 encoding as Insert, so a record read back through
                        ' GetEntityObject(Row) keeps its flag.
                        Fields.Add(New CLS_FieldValues(p.a(112520062), IIf(.UsarAgenda, 1, 0), ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519949), .ScheduleId, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519964), .ShowEmailButton, ModEnums.FieldType.SiNo))

                        Fields.Add(New CLS_FieldValues(p.a(112519990), .SysAdd, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519993), .NoAdd, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519373), .SysEdit, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519391), .NoEdit, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519394), .SysDelete, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519410), .NoDelete, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519299), .SysTracing, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519314), .NoTracing, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519330), .SysTools, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519347), .NoTools, ModEnums.FieldType.Numero))
                        Fields.Add(New CLS_FieldValues(p.a(112519237), .AutoSummaryTypeNum, ModEnums.FieldType.SiNo))

                        Return Functions.UpdateinBook(BookName, Fields, Nothing, .Id, Me.ConnectionString)
                    End With
                Else
                    Throw New Exception(p.a(112631221))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112519170), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return Nothing
        End Function
#End Region

#Region "   Reportes "
        ''' <summary>
        ''' Returns a listing of this book's records that holds Id and the three text columns, using
        ''' the header table resolved from BookName.
        ''' </summary>
        Public Function GetSimpleReport() As DataTable
            Try
                Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
                Dim HeaderTableName As String = BookLogic.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' Each AppendLine adds one line of the statement from its own template. The Id
                    ' column key fills the first and last lines, the three text column keys fill
                    ' the second, and the header table name fills the third.
                    With New StringBuilder
                        .AppendLine(String.Format(p.a(112519208), p.a(112623990)))
                        .AppendLine(String.Format(p.a(112519626), p.a(112629878), p.a(112628614), p.a(112628617)))
                        .AppendLine(String.Format(p.a(112519557), HeaderTableName))
                        .AppendLine(String.Format(p.a(112519578), p.a(112623990)))
                        Return SqlHelper.ExecuteDatatable(.ToString, Me.ConnectionString)
                    End With
                Else
                    Throw New Exception(String.Format(p.a(112624497), BookName))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112495233), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
        End Function

        ''' <summary>
        ''' Resolves the header table from the numeric book id it is given instead of from BookName.
        ''' It can therefore read whichever book the caller points at, and it returns the DataTable
        ''' the template query yields from that table.
        ''' </summary>
        Public Function GetViewTableIntegradorBook(IntegradorBookId As Integer) As DataTable
            Dim ResultData As DataTable = Nothing
            Try
                Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
                Dim HeaderTableName As String = BookLogic.GetHeaderTableName(IntegradorBookId)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' The header table name is the only value placed into this query, so the
                    ' caller's id affects only which table is read.
                    Dim QueryString As String = String.Format(p.a(112519610), HeaderTableName)
                    ResultData = SqlHelper.ExecuteDatatable(QueryString, Me.ConnectionString)
                Else
                    Throw New Exception(String.Format(p.a(112624497), BookName))
                End If
            Catch ex As Exception
                Dim ErrMsg As String = String.Format(p.a(112519537), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
            Return ResultData
        End Function

        ''' <summary>
        ''' Builds the same four-line statement as GetSimpleReport, but the column line also carries
        ''' the BookId key, so the result adds that column to Id and the three text columns.
        ''' </summary>
        Public Function GetSimpleIntegradorActualizarProyectobyBiblioteca() As DataTable
            Try
                Dim BookLogic = New CLS_MAESTRA() With
                    {
                    .ConnectionString = Me.ConnectionString
                    }
                Dim HeaderTableName As String = BookLogic.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    With New StringBuilder
                        .AppendLine(String.Format(p.a(112519208), p.a(112623990)))
                        .AppendLine(String.Format(p.a(112519475), p.a(112629878), p.a(112628614), p.a(112628617), p.a(112629566)))
                        .AppendLine(String.Format(p.a(112519557), HeaderTableName))
                        .AppendLine(String.Format(p.a(112519578), p.a(112623990)))
                        Return SqlHelper.ExecuteDatatable(.ToString, Me.ConnectionString)
                    End With
                Else
                    Throw New Exception(String.Format(p.a(112624497), BookName))
                End If
            Catch ex As Exception
                ' Failures here use their own message template, separate from the one used by
                ' GetSimpleReport, and are echoed and rethrown in the same way as elsewhere in
                ' this class.
                Dim ErrMsg As String = String.Format(p.a(112520958), ex.Message)
                Console.WriteLine(ErrMsg)
                Throw New Exception(ErrMsg)
            End Try
        End Function
#End Region

    End Class
End Namespace
