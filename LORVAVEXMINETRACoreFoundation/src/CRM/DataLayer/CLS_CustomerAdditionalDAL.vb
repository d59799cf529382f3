' Reads and writes customer additional-info records kept in the eBOOK book named by BookName. Read
' methods resolve the book's header table through GetHeaderTableName, fill SQL templates from the
' resources, run them on the system connection string, and turn each returned DataRow into an
' entity through GetEntityObject(DataRow). Write methods copy the entity's properties into a
' CLS_FieldValues list and pass it to InsertinBook or UpdateinBook. Every method catches any
' exception, prints a formatted message to the console and throws a new Exception that carries
' only that message text, so callers see neither the original exception type nor its stack.
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Namespace CRM.DataLayer
Public Class CLS_CustomerAdditionalDAL
    ''' <summary>
    ''' Every method here looks up or writes through this book name, so changing it moves all reads
    ''' and writes to another book.
    ''' </summary>
    Public Const BookName As String = "iCRM_AdditionalInfo"
    ''' <summary>
    ''' Returns Nothing when no row has the given Id. Throws when the book's table name cannot be
    ''' resolved.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Id As Integer) As CLS_CustomerAdditionalInfo
        Dim Additional As CLS_CustomerAdditionalInfo = Nothing
        Try
            Dim BookTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(BookTable) Then
                ' The template receives the header table name and the Id as positional arguments.
                ' The Id is an Integer, so it can only add digits and a sign to the SQL text.
                Dim Sql As String = String.Format(My.Resources.SQLGetCustomerAdditional_By_Id,
                                                  BookTable, Id)
                Dim Resul As DataTable = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(Sql, [GLOBAL].CONFIG.SystemConnectionString)
                If Resul IsNot Nothing AndAlso Resul.Rows.Count > 0 Then
                    ' Only the first row is mapped, even if the query returns more than one.
                    Additional = GetEntityObject(Resul.Rows(0))
                End If
            Else
                ' This throw is caught by the Catch below, so the caller gets
                ' Error_Obtener_Entidad wrapped around this message.
                Throw New Exception(String.Format(My.Resources.Error_No_Existe_Libro_Sistema, BookName))
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Obtener_Entidad, ex.Message)
            Console.WriteLine(msg)
            ' The new exception replaces the caught one and carries only its message.
            Throw New Exception(msg)
        End Try
        Return Additional
    End Function
    ''' <summary>
    ''' Maps one row to a new entity. A column checked with IsDBNull keeps the entity's default
    ''' value when the column is null. A text column uses ToString, so a null becomes an empty
    ''' string. A row that lacks any of the named columns makes the indexer throw, and that error
    ''' comes back wrapped in Error_Obtener_Entidad.
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_CustomerAdditionalInfo
        Try
            If Row IsNot Nothing Then
                Dim Additional As New CLS_CustomerAdditionalInfo
                With Additional
                    If Not IsDBNull(Row(My.Resources.FieldBookId)) Then
                        ' The Object value from the row is assigned straight to the property, so
                        ' it relies on VB's implicit conversion to the property's type.
                        .BookId = Row(My.Resources.FieldBookId)
                    End If

                    If Not IsDBNull(Row(My.Resources.FieldID)) Then
                        .Id = Row(My.Resources.FieldID)
                    End If


                    ' Leading and trailing spaces in stored text are dropped, so a value read back
                    ' can differ from the one that was saved.
                    .PageDescription = Row(My.Resources.FieldPageDescription).ToString.Trim
                    .PageName = Row(My.Resources.FieldPageName).ToString.Trim
                    .RelationFieldName = Row(My.Resources.FieldRelationFieldName).ToString.Trim

                    If Not IsDBNull(Row(My.Resources.FieldRelationType)) Then
                        .RelationType = Row(My.Resources.FieldRelationType)
                    End If


                    If Not IsDBNull(Row(My.Resources.FieldViewId)) Then
                        .ViewId = Row(My.Resources.FieldViewId)
                    End If

                End With
                Return Additional
            Else
                ' A Nothing row comes back to the caller wrapped twice: the Catch below formats
                ' Error_Obtener_Entidad around this message.
                Throw New Exception(My.Resources.Error_Datatable_Invalido)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Obtener_Entidad, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Sends every property except Id and ViewId's key role to the book; unlike Update, no Id field
    ''' is included. Returns whatever InsertinBook returns.
    ''' </summary>
    Public Shared Function Insert(ByVal Additional As CLS_CustomerAdditionalInfo) As Integer
        Dim Valores As List(Of CLS_FieldValues)
        Try
            If Additional IsNot Nothing Then
                With Additional
                    Valores = New List(Of CLS_FieldValues)
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldBookId, .BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldPageDescription, .PageDescription, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldPageName, .PageName, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldRelationFieldName, .RelationFieldName, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldRelationType, .RelationType, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldViewId, .ViewId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    ' The third argument is passed as Nothing, and Update does the same.
                    Return eBOOK.DataLayer.Functions.InsertinBook(BookName, Valores, Nothing)
                End With
            Else
                ' A Nothing entity is rejected before any database call, and the caller sees the
                ' message wrapped in Error_Insertar_Objeto_BD.
                Throw New Exception(My.Resources.Error_ObjetoNulo_Para_Insertar)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Insertar_Objeto_BD, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' The Id appears both in the field list and as the row key given to UpdateinBook as the last
    ''' argument.
    ''' </summary>
    Public Shared Function Update(ByVal Additional As CLS_CustomerAdditionalInfo) As Integer
        Dim Valores As List(Of CLS_FieldValues)
        Try
            If Additional IsNot Nothing Then
                With Additional
                    Valores = New List(Of CLS_FieldValues)
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldID, .Id, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldBookId, .BookId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldPageDescription, .PageDescription, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldPageName, .PageName, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldRelationFieldName, .RelationFieldName, eBOOK.DataLayer.ModEnums.FieldType.Texto))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldRelationType, .RelationType, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Valores.Add(New CLS_FieldValues(My.Resources.FieldViewId, .ViewId, eBOOK.DataLayer.ModEnums.FieldType.Numero))
                    Return eBOOK.DataLayer.Functions.UpdateinBook(BookName, Valores, Nothing, .Id)
                End With
            Else
                ' Uses the same null-object message resource as Insert, wrapped here in
                ' Error_Actualizar_Objeto_BD.
                Throw New Exception(My.Resources.Error_ObjetoNulo_Para_Insertar)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Actualizar_Objeto_BD, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Query by example: a property adds a condition only when its value differs from the same
    ''' property on a freshly built entity. ViewId never adds a condition. Returns Nothing when no
    ''' rows match or when the book table name is empty; unlike GetEntityObject(Id), this method
    ''' does not throw in that second case.
    ''' </summary>
    Public Shared Function FindBy(ByVal Additional As CLS_CustomerAdditionalInfo) As List(Of CLS_CustomerAdditionalInfo)
        Dim Resul As List(Of CLS_CustomerAdditionalInfo) = Nothing
        Try
            If Additional IsNot Nothing Then
                Dim BookTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(BookTable) Then
                    ' ent holds the default values. Because of this, a search whose value equals a
                    ' default, for example the default RelationType, adds no condition and cannot
                    ' be run.
                    Dim ent As New CLS_CustomerAdditionalInfo
                    Dim Restricciones As New System.Text.StringBuilder
                    With Additional
                        If .BookId <> ent.BookId Then
                            ' A separator is written only after a condition already exists, so the
                            ' restriction string never starts with one.
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            ' Numeric values are formatted straight into the equality template
                            ' without escaping.
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionIgualQue, My.Resources.FieldBookId, .BookId))
                        End If

                        If .Id <> ent.Id Then
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionIgualQue, My.Resources.FieldID, .Id))
                        End If
                        ' The check compares trimmed, upper-cased text, so a value that differs
                        ' from the default only in case or surrounding spaces adds no condition.
                        ' Trim is called on both objects, so PageDescription must not be Nothing
                        ' on either.
                        If Not .PageDescription.Trim.ToUpper = ent.PageDescription.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            ' Text values go through sqlEscape before entering the similarity
                            ' template, while numeric values do not.
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionSimilarA, My.Resources.FieldPageDescription, PROCNASA.Funciones.sqlEscape(.PageDescription)))
                        End If
                        If Not .PageName.Trim.ToUpper = ent.PageName.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionSimilarA, My.Resources.FieldPageName, PROCNASA.Funciones.sqlEscape(.PageName)))
                        End If
                        If Not .RelationFieldName.Trim.ToUpper = ent.RelationFieldName.Trim.ToUpper Then
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionSimilarA, My.Resources.FieldRelationFieldName, PROCNASA.Funciones.sqlEscape(.RelationFieldName)))
                        End If
                        If .RelationType <> ent.RelationType Then
                            If Not String.IsNullOrEmpty(Restricciones.ToString.Trim) Then
                                Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                            End If
                            Restricciones.Append(String.Format(My.Resources.SQLAsignacionIgualQue, My.Resources.FieldRelationType, .RelationType))
                        End If
                    End With

                    ' SQL1isEqual1 is always added, with a separator in front when conditions
                    ' exist. The restriction is therefore never empty: with no conditions it is
                    ' just that fragment, and every row of the book table matches.
                    If Not String.IsNullOrEmpty(Restricciones.ToString) Then
                        Restricciones.Append(My.Resources.SQLSeparadorRestricciones)
                    End If
                    Restricciones.Append(My.Resources.SQL1isEqual1)
                    ' The results are ordered by the page description column.
                    Dim Sql As String = String.Format(My.Resources.SQLSelectFiltradoConOrden, BookTable, Restricciones.ToString, My.Resources.FieldPageDescription)
                    Dim ds As DataTable = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(Sql, [GLOBAL].CONFIG.SystemConnectionString)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        Resul = New List(Of CLS_CustomerAdditionalInfo)
                        ' Each row goes through GetEntityObject(DataRow), so one row that fails to
                        ' map aborts the whole search.
                        For Each xRow As DataRow In ds.Rows
                            Resul.Add(GetEntityObject(xRow))
                        Next
                    End If
                End If
            Else
                Throw New Exception(My.Resources.Error_ObjetoNulo_Para_Buscar)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Buscar_Objetos, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Resul
    End Function
    ''' <summary>
    ''' Obtener reporte simple de Informacíon Adicional
    ''' </summary>
    Public Shared Function GetSimpleReport() As DataTable
        ' Every path either assigns Resul or throws, so the method never returns an unset table.
        Dim Resul As DataTable
        Try
            Dim BookTable As String = eBOOK.DataLayer.Functions.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(BookTable) Then
                Dim sql As New System.Text.StringBuilder
                With sql
                    ' The report SQL is built one line at a time from resource templates; each
                    ' template receives only column names or the table name, never user input.
                    .AppendLine(My.Resources.ReportInitSQL)
                    .AppendLine(String.Format(My.Resources.ReportSelectSQLstr, My.Resources.FieldID, My.Resources.ReportLibro))
                    .AppendLine(String.Format(My.Resources.ReportSelectSQLstrstr, My.Resources.FieldPageName, My.Resources.FieldPageDescription))
                    .AppendLine(String.Format(My.Resources.ReportSelectSQLstrnum, My.Resources.FieldRelationFieldName, My.Resources.FieldRelationType))
                    .AppendLine(String.Format(My.Resources.ReportFromSQL, BookTable))
                    ' Only the BookId column name is passed to this template, so any value it is
                    ' compared against comes from the resource itself.
                    .AppendLine(String.Format(My.Resources.ReportWhereSQL, My.Resources.FieldBookId))
                    ' The report is ordered by the ID column.
                    .AppendLine(String.Format(My.Resources.SQLSelectFiltradoOrdenSimple, My.Resources.FieldID))
                End With
                ' The DataTable is returned as is, with no entity mapping, so its columns are
                ' whatever the report templates select.
                Resul = Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sql.ToString, [GLOBAL].CONFIG.SystemConnectionString)
            Else
                ' Unlike FindBy, a missing book table makes this method throw, and the message
                ' comes back wrapped in Error_Obtener_datatable.
                Throw New Exception(String.Format(My.Resources.Error_No_Existe_Libro_Reporte, BookName))
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(My.Resources.Error_Obtener_datatable, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Resul
    End Function

End Class
End Namespace
