Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Text

Namespace eBOOK.DataLayer.DefaultBooks
''' <summary>
''' Data access for product categories: reads rows from the table that
''' CLS_MAESTRA.GetHeaderTableName resolves for a book, maps them to CLS_ProductCategoryInfo, and
''' writes through InsertinBook and UpdateinBook using lists of CLS_FieldValues. Each reading method
''' creates its own CLS_MAESTRA and gives it this instance's connection string.
''' </summary>
Public Class CLS_ProductCategoryDAO

#Region " Declarations "
    ''' <summary>
    ''' Book key passed to GetHeaderTableName, InsertinBook and UpdateinBook by the overloads that
    ''' take no BookId; the BookId overloads pass a number instead.
    ''' </summary>
    Public Const BookName As String = "eProductCategory"
#End Region

#Region " Properties "
    ''' <summary>
    ''' Used by every query and write; it stays Nothing when the constructor finds no system
    ''' connection string, so callers must set it before using any method in that case.
    ''' </summary>
    Public Property ConnectionString As String
#End Region

#Region " Constructors "
    Sub New()
        ' The global value is copied only when the config object exists and its string is
        ' non-empty; otherwise ConnectionString keeps its default of Nothing.
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub
#End Region

#Region " Functions "

    ''' <summary>
    ''' Looks up one category by Id. Returns Nothing when the table name is missing or blank, or
    ''' when no row matches. Only the first row is mapped if several share the Id. Any exception is
    ''' written to the console and rethrown.
    ''' </summary>
    Public Overridable Function GetEntityObject(ByVal Id As Integer) As CLS_ProductCategoryInfo

        Dim result As CLS_ProductCategoryInfo = Nothing

        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim TableName As String = maestra.GetHeaderTableName(BookName)
            If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty Then
                ' Id is an Integer, so it is formatted straight into the text; Id 5 gives "Select
                ' * From <table> Where Id = 5".
                Dim sql As String = String.Format("Select * From {0} Where {1} = {2}", TableName, "Id", Id)
                Dim ds As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    ' Delegates the column mapping to the DataRow overload below.
                    result = GetEntityObject(ds.Rows(0))
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("Error message : " & ex.Message)
            Throw ex
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Maps one row to an entity. Id and ParentId are copied only when not DBNull, so otherwise
    ''' they keep the entity's defaults. Code, Description and Name go through ToString and Trim, so
    ''' a DBNull becomes an empty string. Every failure, including a Nothing row, is rethrown as a
    ''' plain Exception with the EntityObject tag in front, so the original exception type is lost.
    ''' </summary>
    Protected Overridable Function GetEntityObject(ByVal Row As DataRow) As CLS_ProductCategoryInfo

        Try

            If Row IsNot Nothing Then
                Dim value As New CLS_ProductCategoryInfo

                With value

                    If Not IsDBNull(Row("Id")) Then
                        .Id = Row("Id")
                    End If
                    .Code = Row("Code").ToString.Trim
                    .Description = Row("Description").ToString.Trim
                    .Name = Row("Name").ToString.Trim
                    If Not IsDBNull(Row("Id_Cat_PadreP01")) Then
                        .ParentId = Row("Id_Cat_PadreP01")
                    End If
                    ' IsActive is only ever set to True here. A DBNull, 0 or any value other than
                    ' 1 leaves whatever default the new object carries.
                    If Not IsDBNull(Row("Activo")) AndAlso Row("Activo") = 1 Then
                        .IsActive = True
                    End If

                End With

                Return value
            Else
                ' Caught just below and rewrapped with the tag prefix.
                Throw New Exception("ENTITY_ROW_EMPTYO")
            End If

        Catch ex As Exception
            Dim msje As String = "Error message (EntityObject@eProductCategory) : " & ex.Message
            Console.WriteLine(msje)
            Throw New Exception(msje)
        End Try

    End Function

    ''' <summary>
    ''' Builds the column list for a new row without Id, leaving the key to InsertinBook, and
    ''' returns whatever InsertinBook returns. A Nothing entity throws ENTITY_EMPTY unwrapped,
    ''' because this method has no Try.
    ''' </summary>
    Public Function Insert(ByVal ProductCategoryInfo As CLS_ProductCategoryInfo) As Integer

        If ProductCategoryInfo IsNot Nothing Then

            Dim lstValues As New List(Of CLS_FieldValues)
            With ProductCategoryInfo
                lstValues.Add(New CLS_FieldValues("Code", .Code, FieldType.Clave))
                lstValues.Add(New CLS_FieldValues("Description", .Description, FieldType.Texto))
                lstValues.Add(New CLS_FieldValues("Name", .Name, FieldType.Texto))
                lstValues.Add(New CLS_FieldValues("Id_Cat_PadreP01", .ParentId, FieldType.Numero))
                ' The Boolean is stored as 1 or 0, which matches the read in GetEntityObject,
                ' where only 1 yields True.
                lstValues.Add(New CLS_FieldValues("Activo", IIf(.IsActive, 1, 0), FieldType.Numero))
            End With

            Return InsertinBook(BookName, lstValues, Nothing, Me.ConnectionString)
        Else
            Throw New Exception("ENTITY_EMPTY")
        End If

    End Function

    ''' <summary>
    ''' Sends the same columns as Insert plus Id, and passes the Id again separately to identify the
    ''' row. All errors, ENTITY_EMPTY included, are rewrapped with the Update tag prefix.
    ''' </summary>
    Public Function Update(ByVal ProductCategoryInfo As CLS_ProductCategoryInfo) As Integer

        Try

            If ProductCategoryInfo IsNot Nothing Then

                Dim lstValues As New List(Of CLS_FieldValues)
                With ProductCategoryInfo

                    lstValues.Add(New CLS_FieldValues("Id", .Id, FieldType.Numero))
                    lstValues.Add(New CLS_FieldValues("Code", .Code, FieldType.Clave))
                    lstValues.Add(New CLS_FieldValues("Description", .Description, FieldType.Texto))
                    lstValues.Add(New CLS_FieldValues("Name", .Name, FieldType.Texto))
                    lstValues.Add(New CLS_FieldValues("Id_Cat_PadreP01", .ParentId, FieldType.Numero))
                    lstValues.Add(New CLS_FieldValues("Activo", IIf(.IsActive, 1, 0), FieldType.Numero))

                End With

                Return UpdateinBook(BookName, lstValues, Nothing, ProductCategoryInfo.Id, ConnectionString)
            Else
                Throw New Exception("ENTITY_EMPTY")
            End If

        Catch ex As Exception
            Dim msje As String = String.Format("Error message (Update@eProductCategory) : {0}", ex.Message)
            Console.WriteLine(msje)
            Throw New Exception(msje)
        End Try

    End Function

    ''' <summary>
    ''' Elimina un registro de la tabla maestra
    ''' </summary>
    ''' <param name="BookId">Id del Libro que define la tabla</param>
    ''' <param name="CategoryId">Id de la categoria</param>
    Public Function Delete(ByVal BookId As Integer, ByVal CategoryId As Integer) As Integer

        ' Unlike the other readers, this resolves the table from a numeric BookId and filters on
        ' IdCategory. The batch deletes and then runs SELECT @@ROWCOUNT, so ExecuteScalar returns
        ' the number of rows removed.
        Try

            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim TableName As String = maestra.GetHeaderTableName(BookId)
            If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty Then
                Dim sql As String = String.Format("DELETE {0} WHERE IdCategory = {1}; SELECT @@ROWCOUNT", TableName, CategoryId)

                Dim totaldeleted As Integer = SqlHelper.ExecuteScalar(sql, ConnectionString)

                Return totaldeleted
            End If

        Catch ex As Exception
            Dim msje As String = ex.Message
            Console.WriteLine(msje)
            Throw New Exception(String.Format("ERROR_DELETE_maestraENTITY: {0}", msje))
        End Try

        ' Reached only when the table name came back Nothing or blank; in that case no statement
        ' is run.
        Return 0
    End Function

    ''' <summary>
    ''' Query by example: each field of Category that differs from a new entity's default becomes an
    ''' equality filter. Returns Nothing, not an empty list, when Category is Nothing or when no row
    ''' matches.
    ''' </summary>
    Public Function FindBy(ByVal Category As CLS_ProductCategoryInfo) As List(Of CLS_ProductCategoryInfo)

        Dim result As List(Of CLS_ProductCategoryInfo) = Nothing

        Try

            If Category IsNot Nothing Then

                Dim maestra As New CLS_MAESTRA
                maestra.ConnectionString = Me.ConnectionString
                Dim TableName As String = maestra.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(TableName) Then
                    ' A freshly built entity supplies the defaults. String fields are compared
                    ' case-insensitively and numbers directly. For example, Code "A1" and Name
                    ' "Pens" with everything else at its default gives "Code = 'A1' AND Name =
                    ' 'Pens' AND 1=1". The filters are appended in the order Code, Description,
                    ' Id, Name, ParentId.
                    Dim emptyCategory As New CLS_ProductCategoryInfo
                    Dim builder As New StringBuilder
                    With Category
                        If String.Compare(.Code, emptyCategory.Code, True) <> 0 Then
                            ' " AND " is added only after the first filter, so the clause never
                            ' starts with AND.
                            If builder.ToString.Trim <> String.Empty Then builder.Append(" AND ")
                            ' Single quotes inside the value are doubled to keep the SQL literal
                            ' intact; O'Neil becomes O''Neil.
                            builder.AppendFormat("{0} = '{1}'", "Code", Replace(.Code, "'", "''"))
                        End If
                        If String.Compare(.Description, emptyCategory.Description, True) <> 0 Then
                            If builder.ToString.Trim <> String.Empty Then builder.Append(" AND ")
                            builder.AppendFormat("{0} = '{1}'", "Description", Replace(.Description, "'", "''"))
                        End If
                        If .Id <> emptyCategory.Id Then
                            If builder.ToString.Trim <> String.Empty Then builder.Append(" AND ")
                            builder.AppendFormat("{0} = {1}", "Id", .Id)
                        End If
                        If String.Compare(.Name, emptyCategory.Name, True) <> 0 Then
                            If builder.ToString.Trim <> String.Empty Then builder.Append(" AND ")
                            builder.AppendFormat("{0} = '{1}'", "Name", Replace(.Name, "'", "''"))
                        End If
                        If .ParentId <> emptyCategory.ParentId Then
                            If builder.ToString.Trim <> String.Empty Then builder.Append(" AND ")
                            builder.AppendFormat("{0} = {1}", "Id_Cat_PadreP01", .ParentId)
                        End If
                    End With

                    ' The trailing 1=1 keeps the WHERE clause valid when no field differs. An
                    ' all-default example gives "Where 1=1" and returns the whole table ordered by
                    ' Name.
                    If builder.ToString.Trim <> String.Empty Then
                        builder.Append(" AND 1=1")
                    Else
                        builder.Append("1=1")
                    End If

                    Dim sql As String = String.Format("Select * From {0} Where {1} Order By {2}" _
                                                          , TableName, builder.ToString, "Name")
                    Dim ds As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                        result = New List(Of CLS_ProductCategoryInfo)
                        For Each row As DataRow In ds.Rows
                            ' Rows whose Code is DBNull are left out of the result.
                            If Not IsDBNull(row("Code")) Then
                                result.Add(GetEntityObject(row))
                            End If
                        Next
                        Return result
                    End If

                Else
                    ' Thrown when no table name is found; the Catch below rethrows it unchanged.
                    Throw New Exception("NO_EXISTE_ENTIDAD")
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try

        Return result
    End Function

#Region "Simple metods (Default books)"

    ''' <summary>
    ''' Returns only the Name and Id_Cat_PadreP01 columns, ordered by Name. A missing table name
    ''' raises ENTIDAD_MAESTRA_ERRADA, which the Catch rewraps with the HELPTABLE_ERROR_MSG prefix,
    ''' as it does for any query failure.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable

        Dim ds As DataTable = Nothing

        Try
            Dim maestra As New CLS_MAESTRA
            maestra.ConnectionString = Me.ConnectionString
            Dim TableName As String = maestra.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim sql As String = String.Format("Select {0}, {1} From {2} Order By {0}", "Name", "Id_Cat_PadreP01", TableName)
                ds = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Else
                Throw New Exception("ENTIDAD_MAESTRA_ERRADA")
            End If

        Catch ex As Exception
            Dim msje As String = "HELPTABLE_ERROR_MSG: " & ex.Message
            Console.WriteLine(msje)
            Throw New Exception(msje)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same column list and ENTITY_EMPTY rule as the book-name Insert, but the target book is given
    ''' by a numeric BookId. No table-name lookup happens here.
    ''' </summary>
    Public Function Insert(ByVal BookId As Integer, ByVal ProductCategoryInfo As CLS_ProductCategoryInfo) As Integer

        If ProductCategoryInfo IsNot Nothing Then

            Dim lstValues As New List(Of CLS_FieldValues)
            With ProductCategoryInfo
                lstValues.Add(New CLS_FieldValues("Code", .Code, FieldType.Clave))
                lstValues.Add(New CLS_FieldValues("Description", .Description, FieldType.Texto))
                lstValues.Add(New CLS_FieldValues("Name", .Name, FieldType.Texto))
                lstValues.Add(New CLS_FieldValues("Id_Cat_PadreP01", .ParentId, FieldType.Numero))
                lstValues.Add(New CLS_FieldValues("Activo", IIf(.IsActive, 1, 0), FieldType.Numero))
            End With

            Return InsertinBook(BookId, lstValues, Nothing, Me.ConnectionString)
        Else
            Throw New Exception("ENTITY_EMPTY")
        End If

    End Function

    ''' <summary>
    ''' Same as the book-name Update, but it passes a numeric BookId to UpdateinBook. Errors get the
    ''' same Update tag prefix.
    ''' </summary>
    Public Function Update(ByVal BookId As Integer, ByVal ProductCategoryInfo As CLS_ProductCategoryInfo) As Integer

        Try

            If ProductCategoryInfo IsNot Nothing Then

                Dim lstValues As New List(Of CLS_FieldValues)
                With ProductCategoryInfo

                    lstValues.Add(New CLS_FieldValues("Id", .Id, FieldType.Numero))
                    lstValues.Add(New CLS_FieldValues("Code", .Code, FieldType.Clave))
                    lstValues.Add(New CLS_FieldValues("Description", .Description, FieldType.Texto))
                    lstValues.Add(New CLS_FieldValues("Name", .Name, FieldType.Texto))
                    lstValues.Add(New CLS_FieldValues("Id_Cat_PadreP01", .ParentId, FieldType.Numero))
                    lstValues.Add(New CLS_FieldValues("Activo", IIf(.IsActive, 1, 0), FieldType.Numero))

                End With

                Return UpdateinBook(BookId, lstValues, Nothing, ProductCategoryInfo.Id, ConnectionString)
            Else
                Throw New Exception("ENTITY_EMPTY")
            End If

        Catch ex As Exception
            Dim msje As String = String.Format("Error message (Update@eProductCategory) : {0}", ex.Message)
            Console.WriteLine(msje)
            Throw New Exception(msje)
        End Try

    End Function

#End Region

#End Region

End Class
End Namespace
