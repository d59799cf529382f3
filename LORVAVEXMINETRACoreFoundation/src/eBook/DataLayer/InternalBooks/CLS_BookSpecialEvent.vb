' Reads and writes the special-event book, whose rows become BookSpecialEventInfo objects. Both
' readers turn the book name into a physical header table name through
' Functions.GetHeaderTableName, run a SELECT on the system connection string, and hand each
' DataRow to the row overload of GetEntityObject. Insert and Update build no SQL of their own:
' they pass a list of column, value and type entries to Functions.InsertinBook and
' Functions.UpdateinBook. FindBy is query-by-example: each property of the sample that differs
' from a freshly constructed object adds an equality condition.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Enums
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_BookSpecialEvent

#Region "Constantes"
        ''' <summary>
        ''' Logical book name, not a table name: the readers resolve it to the header table, and the
        ''' insert and update helpers receive it unchanged.
        ''' </summary>
        Public Const BookName As String = "iSpecialEvent_Sist"
        ''' <summary>
        ''' Key column matched against Info.Id by the readers and used by Update to pick the row.
        ''' </summary>
        Public Const IdField As String = "num_doc"
        Public Const BookIdField As String = "BookId"
        Public Const ViewIdField As String = "ViewId"
        Public Const EventTypeIdField As String = "EventTypeId"
        Public Const xBookDelegateNameField As String = "xBookDelegateName"
        ''' <summary>
        ''' Only Insert and the readers use these two parameter columns; Update's field list does
        ''' not include them.
        ''' </summary>
        Public Const InParameters As String = "InParameters"
        Public Const OutParameters As String = "OutParameters"
#End Region

#Region "Metodos"

#Region "Get DTO Info"

#Region "GetEntity"

        ''' <summary>
        ''' Returns Nothing when the table name cannot be resolved or no row has this key; errors
        ''' are written to the console and rethrown.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Id As Long) As BookSpecialEventInfo
            Try
                Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName)
                ' An unresolved name that is Nothing or only whitespace skips the query and ends
                ' at Return Nothing.
                Dim [Continue] As Boolean = HeaderTableName IsNot Nothing AndAlso HeaderTableName.Trim <> String.Empty

                If [Continue] Then
                    'Select Query
                    Dim SqlQuery As String = String.Format("SELECT * FROM {0} WHERE {1} = {2}", HeaderTableName, IdField, Id)

                    Dim MyDataTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(SqlQuery, [GLOBAL].CONFIG.SystemConnectionString)
                    If MyDataTable IsNot Nothing AndAlso MyDataTable.Rows.Count > 0 Then
                        ' Only the first row is used, even if several share the key.
                        Dim DataRow As DataRow = MyDataTable.Rows(0)
                        Return GetEntityObject(DataRow)
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al Traer el Objeto Info: {0}", ex.Message))
                Throw ex
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Any column holding DBNull leaves that property at its default. A Nothing row throws, and
        ''' the row must contain all seven columns, because DataRow indexing by an unknown column
        ''' name throws.
        ''' </summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As BookSpecialEventInfo
            Try
                Dim Result As New BookSpecialEventInfo

                If Row IsNot Nothing Then
                    If Not IsDBNull(Row(IdField)) Then
                        Result.Id = Row(IdField)
                    End If

                    If Not IsDBNull(Row(BookIdField)) Then
                        Result.BookId = Row(BookIdField)
                    End If

                    If Not IsDBNull(Row(ViewIdField)) Then
                        Result.ViewId = Row(ViewIdField)
                    End If

                    If Not IsDBNull(Row(EventTypeIdField)) Then
                        ' The stored number is cast straight to eEventType, so a value matching no
                        ' member is kept rather than rejected.
                        Result.EventTypeId = CType(Row(EventTypeIdField), BookSpecialEventInfo.eEventType)
                    End If

                    ' No DBNull check is needed here: DBNull.ToString gives an empty string, so a
                    ' null name becomes "".
                    Result.xBookDelegateName = Row(xBookDelegateNameField).ToString.Trim()

                    If Not IsDBNull(Row(InParameters)) Then
                        Result.InParameters = Row(InParameters)
                    End If

                    If Not IsDBNull(Row(OutParameters)) Then
                        Result.OutParameters = Row(OutParameters)
                    End If
                Else
                    Throw New Exception("El Objeto Fila es Invalido o no tiene Datos.")
                End If

                Return Result
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al Traer el Objeto Info: {0}", ex.Message))
                Throw ex
            End Try
        End Function

#End Region 'GetEntity

#End Region

#Region "CRUD"

        ''' <summary>
        ''' Returns whatever InsertinBook returns. Id is not in the list and is not set on the
        ''' object by this method.
        ''' </summary>
        Public Shared Function Insert(ByVal SpecialEventInfo As BookSpecialEventInfo) As Integer
            Try
                Dim ListFieldValues As New List(Of CLS_FieldValues)
                With SpecialEventInfo
                    ' Each entry pairs a column name and its value with a ModEnums.FieldType tag,
                    ' Numero here and Texto for the string columns.
                    ListFieldValues.Add(New CLS_FieldValues(BookIdField, SpecialEventInfo.BookId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(ViewIdField, SpecialEventInfo.ViewId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(EventTypeIdField, SpecialEventInfo.EventTypeId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(xBookDelegateNameField, SpecialEventInfo.xBookDelegateName, ModEnums.FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(InParameters, SpecialEventInfo.InParameters, ModEnums.FieldType.Texto))
                    ListFieldValues.Add(New CLS_FieldValues(OutParameters, SpecialEventInfo.OutParameters, ModEnums.FieldType.Texto))
                End With

                ' The third argument is passed as Nothing here and in Update.
                Return Functions.InsertinBook(BookName, ListFieldValues, Nothing)

            Catch ex As Exception
                Console.WriteLine(String.Format("Error al Insertar el Objeto INfo: {0}", ex.Message))
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Unlike the other methods, it does not rethrow: any exception is logged and -1 is
        ''' returned, so callers must test for -1 to detect failure.
        ''' </summary>
        Public Shared Function Update(ByVal SpecialEventInfo As BookSpecialEventInfo) As Long
            Try
                Dim ListFieldValues As New List(Of CLS_FieldValues)
                With SpecialEventInfo
                    ListFieldValues.Add(New CLS_FieldValues(BookIdField, SpecialEventInfo.BookId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(ViewIdField, SpecialEventInfo.ViewId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(EventTypeIdField, SpecialEventInfo.EventTypeId, ModEnums.FieldType.Numero))
                    ListFieldValues.Add(New CLS_FieldValues(xBookDelegateNameField, SpecialEventInfo.xBookDelegateName, ModEnums.FieldType.Texto))
                End With

                ' The row to change is chosen by SpecialEventInfo.Id, which is not itself written.
                Return Functions.UpdateinBook(BookName, ListFieldValues, Nothing, SpecialEventInfo.Id)

            Catch ex As Exception
                Console.WriteLine(String.Format("Error al Actualizar el Objeto INfo: {0}", ex.Message))
                Return -1
            End Try
        End Function

#End Region

#Region "FindBy"

        ''' <summary>
        ''' Returns the matching objects, or Nothing when the query finds no rows. A Nothing
        ''' argument or an unresolved table throws.
        ''' </summary>
        Public Shared Function FindBy(ByVal SpecialEvent As BookSpecialEventInfo) As List(Of BookSpecialEventInfo)
            Try
                If SpecialEvent IsNot Nothing Then
                    Dim HeaderTableName As String = Functions.GetHeaderTableName(BookName)
                    Dim [Continue] As Boolean = Not String.IsNullOrEmpty(HeaderTableName)

                    If [Continue] Then
                        ' This default instance is the baseline. A property still equal to its
                        ' default adds no condition, so a search can never filter on the default
                        ' value itself.
                        Dim NewBookStageInfo As New BookSpecialEventInfo
                        Dim SqlWhere As New Text.StringBuilder
                        With NewBookStageInfo
                            If SpecialEvent.BookId <> .BookId Then
                                ' " AND " is written only once the builder already holds a
                                ' condition, so the first condition has no leading joiner.
                                If SqlWhere.ToString.Trim <> String.Empty Then
                                    SqlWhere.Append(" AND ")
                                End If
                                SqlWhere.Append(String.Format("{0}={1}", BookIdField, SpecialEvent.BookId))
                            End If
                            If SpecialEvent.ViewId <> .ViewId Then
                                If SqlWhere.ToString.Trim <> String.Empty Then
                                    SqlWhere.Append(" AND ")
                                End If
                                SqlWhere.Append(String.Format("{0}={1}", ViewIdField, SpecialEvent.ViewId))
                            End If
                            If SpecialEvent.EventTypeId <> .EventTypeId Then
                                If SqlWhere.ToString.Trim <> String.Empty Then
                                    SqlWhere.Append(" AND ")
                                End If
                                ' CInt writes the enum as its number; formatting the enum directly
                                ' would write its member name.
                                SqlWhere.Append(String.Format("{0}={1}", EventTypeIdField, CInt(SpecialEvent.EventTypeId)))
                            End If
                            If SpecialEvent.Id <> .Id Then
                                If SqlWhere.ToString.Trim <> String.Empty Then
                                    SqlWhere.Append(" AND ")
                                End If
                                SqlWhere.Append(String.Format("{0}={1}", IdField, SpecialEvent.Id))
                            End If
                            ' VB string inequality treats Nothing and "" as equal, so an empty
                            ' name adds no condition either way.
                            If SpecialEvent.xBookDelegateName <> .xBookDelegateName Then
                                If SqlWhere.ToString.Trim <> String.Empty Then
                                    SqlWhere.Append(" AND ")
                                End If
                                ' The only text condition is quoted, and its value passes through
                                ' Funciones.sqlEscape first.
                                SqlWhere.Append(String.Format("{0}='{1}'", xBookDelegateNameField, Funciones.sqlEscape(SpecialEvent.xBookDelegateName)))
                            End If
                        End With

                        If SqlWhere.ToString.Trim <> String.Empty Then
                            SqlWhere.Append(" AND ")
                        End If
                        ' This condition is always added, so the WHERE clause is never empty. A
                        ' sample with only BookId 5 and ViewId 3 set gives "BookId=5 AND ViewId=3
                        ' AND num_doc IS NOT NULL", and an all-default sample returns every row
                        ' with a key.
                        SqlWhere.Append(String.Format("{0} IS NOT NULL", IdField))

                        'Select Query
                        Dim SqlQuery As String = String.Format("SELECT * FROM {0} WHERE {1}", HeaderTableName, SqlWhere.ToString)

                        Dim MyDataTable As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(SqlQuery, [GLOBAL].CONFIG.SystemConnectionString)
                        If MyDataTable IsNot Nothing AndAlso MyDataTable.Rows.Count > 0 Then
                            Dim ListBookStageInfo As New List(Of BookSpecialEventInfo)
                            For Each Row As DataRow In MyDataTable.Rows
                                Dim BookCloseEventInfo As BookSpecialEventInfo = GetEntityObject(Row)

                                ' Rows whose Id is 0 or less are dropped, including a DBNull key
                                ' left at its default.
                                If BookCloseEventInfo IsNot Nothing AndAlso BookCloseEventInfo.Id > 0 Then
                                    ListBookStageInfo.Add(BookCloseEventInfo)
                                End If
                            Next
                            Return ListBookStageInfo
                        End If
                    Else
                        Throw New Exception(String.Format("No Existe la Tabla Cabecera en la DB: {0}", BookName))
                    End If
                Else
                    Throw New Exception("Paraemetro SpecialEvent Invalido")
                End If

            Catch ex As Exception
                Dim MyError As String = String.Format("Error al buscar objeto: {0}", ex.Message)
                Console.WriteLine(MyError)
                ' Callers get a new plain Exception whose message starts with "Error al buscar
                ' objeto:", including for the two messages thrown above.
                Throw New Exception(MyError)
            End Try

            ' Reached when the table is Nothing or has no rows, so callers get Nothing instead of
            ' an empty list.
            Return Nothing
        End Function

#End Region

#End Region
    End Class
End Namespace
