Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports System.Windows.Forms


Namespace eBook.DataLayer
    ''' <summary>
    ''' Reads and writes rows of the Tab_Est table by building SQL text and running it through
    ''' SqlHelper with the connection string picked up from global configuration at construction.
    ''' Insert and Update map each entity property to its column, turning Status into 'A' or 'I'.
    ''' Reads flow through the protected row mapper, which both GetTab_Est by id and FindBy use.
    ''' FindBy builds its WHERE clause only from properties that differ from a freshly constructed
    ''' entity. GetBindingId chains these into a get-or-create: it searches with FindBy and calls
    ''' Insert when nothing matches.
    ''' </summary>
    Public Class CLS_TAB_EST
        ''' <summary>
        ''' ConnectionString is left Nothing when the global configuration is missing or its
        ''' connection string is empty, so a caller must set the property before any query in that
        ''' case.
        ''' </summary>
        Public Sub New()
            If (Not LORVAVEX.EVRERA.[GLOBAL].CONFIG Is Nothing) Then

                If (Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString)) Then
                    Me.ConnectionString = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
                End If

            End If
        End Sub

        ''' <summary>
        ''' Every method passes this value to SqlHelper, so changing it after construction redirects
        ''' all later queries.
        ''' </summary>
        Public Property ConnectionString As String

        Public Function Insert(TabEstInfo As CLS_TabEstInfo) As Integer
            If Not TabEstInfo Is Nothing Then
                ' Text columns are wrapped in N'' literals for Unicode, the two id placeholders go
                ' in unquoted as numbers, and Status is written as 'A' for Active and 'I' for any
                ' other value; a Nothing argument skips the block and the function returns the
                ' Integer default 0.
                With TabEstInfo

                    ' The new help's Id (Tab_Est_Id) is returned.
                    Dim sql As String = _
                        String.Format("Insert into Tab_Est (Cod_Tab_Est, Tab_Est_Des, Tab_Nom, Valor1, Valor2, Valor3, Valor4, Valor5, Valor6, Marco1, Marco2, Marco3" & _
                                      ", Marco4, Marco5, Marco6, Libro_Id, Status, Filtro_Id) " & _
                                      "values (N'{0}', N'{1}', N'{2}', N'{3}', N'{4}', N'{5}', N'{6}', N'{7}', N'{8}', N'{9}', N'{10}', N'{11}', N'{12}', N'{13}', N'{14}', {15}, '{16}', {17}); SELECT CAST(SCOPE_IDENTITY() AS int)", _
                        sqlEscape(.Code),
                        sqlEscape(.Description),
                        sqlEscape(.TableName),
                        sqlEscape(.Field1),
                        sqlEscape(.Field2),
                        sqlEscape(.Field3),
                        sqlEscape(.Field4),
                        sqlEscape(.Field5),
                        sqlEscape(.Field6),
                        sqlEscape(.Header1),
                        sqlEscape(.Header2),
                        sqlEscape(.Header3),
                        sqlEscape(.Header4),
                        sqlEscape(.Header5),
                        sqlEscape(.Header6),
                        .MultipleBookId,
                        IIf(.Status = CLS_TabEstInfo.eStatus.Active, "A", "I"),
                        .FilterId)
                    ' The batch ends with SELECT CAST(SCOPE_IDENTITY() AS int), so the scalar
                    ' result is the identity value generated by this insert, i.e. the new
                    ' Tab_Est_Id.
                    Return SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                End With
            End If
        End Function
        Public Function Update(TabEstInfo As CLS_TabEstInfo) As Integer
            If Not TabEstInfo Is Nothing Then
                With TabEstInfo
                    Dim sql As String = "Update Tab_Est set " & _
                         "Cod_Tab_Est = N'" & sqlEscape(.Code) & "'" &
                         ", Tab_Est_Des = N'" & sqlEscape(.Description) & "'" &
                         ", Tab_Nom = N'" & sqlEscape(.TableName) & "'" &
                         ", Valor1 = N'" & sqlEscape(.Field1) & "'" &
                         ", Valor2 = N'" & sqlEscape(.Field2) & "'" &
                         ", Valor3 = N'" & sqlEscape(.Field3) & "'" &
                         ", Valor4 = N'" & sqlEscape(.Field4) & "'" &
                         ", Valor5 = N'" & sqlEscape(.Field5) & "'" &
                         ", Valor6 = N'" & sqlEscape(.Field6) & "'" &
                         ", Marco1 = N'" & sqlEscape(.Header1) & "'" &
                         ", Marco2 = N'" & sqlEscape(.Header2) & "'" &
                         ", Marco3 = N'" & sqlEscape(.Header3) & "'" &
                         ", Marco4 = N'" & sqlEscape(.Header4) & "'" &
                         ", Marco5 = N'" & sqlEscape(.Header5) & "'" &
                         ", Marco6 = N'" & sqlEscape(.Header6) & "'" &
                         ", Libro_Id = " & .MultipleBookId &
                         ", Status = '" & IIf(.Status = CLS_TabEstInfo.eStatus.Active, "A", "I") &
                         "', Filtro_Id = " & .FilterId &
                         "  WHERE Tab_Est_Id = " & .Id &
                         "; SELECT @@ROWCOUNT"
                    Return SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
                End With

            End If
        End Function
        ''' <summary>
        ''' Physically removes the row and returns the affected row count, 0 when the id does not
        ''' exist.
        ''' </summary>
        Public Function Delete(TabEstId As Integer) As Integer
            Dim Sql As String = "Delete From dbo.Tab_Est where Tab_Est_Id = " & TabEstId & " SELECT @@ROWCOUNT"
            Return SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        End Function
        ''' <summary>
        ''' Keeps the row but sets Status to 'E'; the row mapper only recognizes 'I', so such a row
        ''' reads back with the entity's default status, and neither GetTab_Est nor FindBy filters
        ''' it out.
        ''' </summary>
        Public Function DeleteLogic(TabEstId As Integer) As Integer
            Dim Sql As String = "UPDATE dbo.Tab_Est SET Status = 'E' where Tab_Est_Id = " & TabEstId & " SELECT @@ROWCOUNT"
            Return SqlHelper.ExecuteScalar(Sql, Me.ConnectionString)
        End Function

        ''' <summary>
        ''' Returns Nothing when no row has this id; otherwise the first row is mapped by the
        ''' DataRow overload.
        ''' </summary>
        Public Function GetTab_Est(Tab_Id As Integer) As CLS_TabEstInfo
            Dim result As CLS_TabEstInfo = Nothing
            Dim Sql As String = "SELECT * FROM dbo.tab_est where tab_est_id = " & Tab_Id
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                result = GetTab_Est(dt.Rows(0))
            End If
            Return result
        End Function

        ''' <summary>
        ''' The argument is compared with LIKE but no wildcards are added, so a plain value behaves
        ''' as an exact match while any % or _ it contains still act as patterns; returns the first
        ''' matching Tab_Est_Id, or 0 when none matches.
        ''' </summary>
        Public Function GetTab_Est_(descripcion As String) As Integer
            Dim result As Integer = 0
            Dim Sql As String = "SELECT * FROM dbo.tab_est where cod_tab_est like '" & SqlText(descripcion) & "'"
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, Me.ConnectionString)
            If (Not dt Is Nothing AndAlso dt.Rows.Count > 0) Then
                result = CInt(dt.Rows(0)("Tab_Est_Id"))
            End If
            Return result
        End Function
        ''' <summary>
        ''' Id, Libro_Id and Filtro_Id keep the entity defaults when the column is DBNull, while
        ''' text columns become empty strings because DBNull.ToString returns "". Status is only
        ''' changed when the column holds 'I', so 'A', 'E' or anything else leaves the default. A
        ''' Nothing row throws ArgumentException.
        ''' </summary>
        Protected Function GetTab_Est(Row As DataRow) As CLS_TabEstInfo
            If Not Row Is Nothing Then
                Dim TabEstInfo As New CLS_TabEstInfo
                With TabEstInfo
                    If Not IsDBNull(Row("Tab_Est_Id")) Then .Id = CInt(Row("Tab_Est_Id"))
                    .Code = Row("Cod_Tab_Est").ToString.Trim
                    .Description = Row("Tab_Est_Des").ToString.Trim
                    .TableName = Row("Tab_Nom").ToString.Trim
                    .Field1 = Row("Valor1").ToString.Trim
                    .Field2 = Row("valor2").ToString.Trim
                    .Field3 = Row("valor3").ToString.Trim
                    .Field4 = Row("valor4").ToString.Trim
                    .Field5 = Row("valor5").ToString.Trim
                    .Field6 = Row("valor6").ToString.Trim
                    .Header1 = Row("Marco1").ToString.Trim
                    .Header2 = Row("Marco2").ToString.Trim
                    .Header3 = Row("Marco3").ToString.Trim
                    .Header4 = Row("Marco4").ToString.Trim
                    .Header5 = Row("Marco5").ToString.Trim
                    .Header6 = Row("Marco6").ToString.Trim
                    If Not IsDBNull(Row("Libro_Id")) Then .MultipleBookId = CInt(Row("Libro_Id"))
                    If Row("Status").ToString.Trim = "I" Then .Status = CLS_TabEstInfo.eStatus.Inactive
                    If Not IsDBNull(Row("Filtro_Id")) Then .FilterId = CInt(Row("Filtro_Id"))
                End With
                Return TabEstInfo
            Else
                Throw New ArgumentException("Parameter cannot be null")
            End If
        End Function
        ''' <summary>
        ''' Only MultipleBookId, Field1, Code, Description, Header1, Id, TableName and FilterId are
        ''' considered, text ones compared case-insensitively against a default entity. Text values
        ''' match with LIKE '%value%' and numbers by equality. Returns Nothing both when no row
        ''' matches and when the argument is Nothing; the latter also shows a message box.
        ''' </summary>
        Public Overridable Function FindBy(TabEst As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Dim Result As List(Of CLS_TabEstInfo) = Nothing
            If Not TabEst Is Nothing Then
                Dim TabEstDefault As New CLS_TabEstInfo

                '============================================================
                'At the end I got the sqlQuery, in this way you call the DB
                '============================================================
                Dim SqlConditions As String = String.Empty
                '============================================================
                'I check field by field my entity option, and I check for changes to create the "condition" of the query.    
                '============================================================
                With TabEst
                    If .MultipleBookId <> TabEstDefault.MultipleBookId Then
                        ' The first condition is added with AND so it attaches to the "1 = 1"
                        ' prefix, and each later one is added with OR. AND binds tighter, so a row
                        ' matches when it satisfies any single condition. Example with Field1 "X"
                        ' and Code "7-X": WHERE 1 = 1 AND VALOR1 Like '%X%' OR COD_TAB_EST Like
                        ' '%7-X%'.
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND LIBRO_ID = " & .MultipleBookId
                        Else
                            SqlConditions &= " OR LIBRO_ID = " & .MultipleBookId
                        End If
                    End If
                    If String.Compare(.Field1, TabEstDefault.Field1, True) <> 0 Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND VALOR1 Like '%" & SqlText(.Field1) & "%'"
                        Else
                            SqlConditions &= " OR VALOR1 Like '%" & SqlText(.Field1) & "%'"
                        End If
                    End If
                    If String.Compare(.Code, TabEstDefault.Code, True) <> 0 Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND COD_TAB_EST Like '%" & SqlText(.Code) & "%'"
                        Else
                            SqlConditions &= " OR COD_TAB_EST Like '%" & SqlText(.Code) & "%'"
                        End If
                    End If
                    If String.Compare(.Description, TabEstDefault.Description, True) <> 0 Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND TAB_EST_DES Like '%" & SqlText(.Description) & "%'"
                        Else
                            SqlConditions &= " OR TAB_EST_DES Like '%" & SqlText(.Description) & "%'"
                        End If
                    End If
                    If String.Compare(.Header1, TabEstDefault.Header1, True) <> 0 Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND MARCO1 Like '%" & SqlText(.Header1) & "%'"
                        Else
                            SqlConditions &= " OR MARCO1 Like '%" & SqlText(.Header1) & "%'"
                        End If
                    End If
                    If (.Id <> TabEstDefault.Id) Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND TAB_EST_ID = " & .Id
                        Else
                            SqlConditions &= " OR TAB_EST_ID = " & .Id
                        End If
                    End If
                    If String.Compare(.TableName, TabEstDefault.TableName, True) <> 0 Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= " AND TAB_NOM Like '%" & SqlText(.TableName) & "%'"
                        Else
                            SqlConditions &= " OR TAB_NOM Like '%" & SqlText(.TableName) & "%'"
                        End If
                    End If
                    If (.FilterId <> TabEstDefault.FilterId) Then
                        If SqlConditions.Trim = String.Empty Then
                            SqlConditions &= String.Format(" AND FILTRO_ID = {0}", .FilterId)
                        Else
                            SqlConditions &= String.Format(" OR FILTRO_ID = {0}", .FilterId)
                        End If
                    End If
                End With
                ' The "1 = 1" keeps the WHERE clause valid when no property differed, in which
                ' case every row of the table is returned.
                SqlConditions = " WHERE 1 = 1 " & SqlConditions
                Dim SQL As String = "SELECT * FROM dbo.TAB_EST " & SqlConditions
                Dim Table As DataTable = SqlHelper.ExecuteDatatable(SQL, Me.ConnectionString)
                If Not Table Is Nothing AndAlso Table.Rows.Count > 0 Then
                    Dim List As New List(Of CLS_TabEstInfo)
                    For Each Row As DataRow In Table.Rows
                        ' Each row goes through the same mapper as GetTab_Est, so the DBNull and
                        ' Status rules apply to search results too.
                        List.Add(GetTab_Est(Row))
                    Next
                    Result = List
                End If
            Else
                MessageBox.Show("Hubo un error al realizar la busqueda.")
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Throws when BookName or FieldName is empty. When the book id lookup gives 0 or less, no
        ''' Return is reached and the function yields 0. Example: book id 12, field "Total", book
        ''' "Ventas" gives Code "12-Total" and Description "TABLERO Ventas", plus the header table
        ''' name, Field1 and Header1.
        ''' </summary>
        Public Function GetBindingId(BookName As String, FieldName As String, FieldDescription As String) As Integer
            If Not String.IsNullOrEmpty(BookName) AndAlso Not String.IsNullOrEmpty(FieldName) Then
                Dim BookId As Integer = New CLS_Conf_Bloq().GetBookId(BookName)
                If BookId > 0 Then
                    Dim en As New CLS_TabEstInfo
                    With en
                        .Code = CStr(BookId) & "-" & FieldName
                        .Description = String.Format("TABLERO {0}", BookName)
                        .TableName = Functions.GetHeaderTableName(BookName)
                        .Field1 = FieldName
                        .Header1 = FieldDescription
                    End With
                    ' Because FindBy joins its conditions with OR, the first result may be any row
                    ' matching just one of the set properties, such as the description or table
                    ' name. Its Id is returned as is; only an empty result causes Insert, whose
                    ' return value is the new row's id.
                    Dim result = FindBy(en)
                    If Not result Is Nothing AndAlso result.Count > 0 Then
                        Return result(0).Id
                    Else
                        Return Me.Insert(en)
                    End If
                End If
            Else
                Throw New Exception("Error to obtain de Id del binding")
            End If
        End Function

        ''' <summary>
        ''' Turns Nothing into an empty string and doubles single quotes so the value stays inside
        ''' its literal, e.g. it's becomes it''s. The LIKE wildcards % and _ pass through unchanged.
        ''' </summary>
        Private Shared Function SqlText(Value As String) As String
            Return If(Value, String.Empty).Replace("'", "''")
        End Function

    End Class
End Namespace
