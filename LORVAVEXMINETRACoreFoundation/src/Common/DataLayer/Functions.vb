Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.V5

Namespace Common.DataLayer
    ''' <summary>
    ''' Three GetDataTable overloads that read a SQL Server query into a new DataTable that no
    ''' longer needs the connection. The field-list overload builds the SELECT text and passes it to
    ''' the progress overload; the two statement overloads differ only in the row count they report.
    ''' </summary>
    Public Module Functions

        ''' <summary>
        ''' Builds "SELECT fields FROM table [WHERE filter]". For example, Fields {"Id", "",
        ''' "Name"}, TableName "USERS" and FilterString "Id &gt; 5" give "SELECT Id,Name FROM USERS
        ''' WHERE Id &gt; 5". If TableName or ConnectionString is blank, it returns Nothing without
        ''' running any query.
        ''' </summary>
        Public Function GetDataTable(ByVal Fields As List(Of String), ByVal TableName As String, ByVal FilterString As String, _
                                ByVal ConnectionString As String, ByRef ProgressValue As Integer, _
                                ByRef ProgressMaximum As Integer) As DataTable
            Dim sentence As String
            Dim result As DataTable = Nothing
            Dim FieldsString As String

            Try

                If TableName IsNot Nothing AndAlso TableName.Trim <> String.Empty AndAlso _
                        ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> String.Empty Then

                    FieldsString = String.Empty
                    ' A Nothing or empty list selects every column with "*". A list whose entries
                    ' are all blank leaves FieldsString empty, so the check below skips the query
                    ' and the method returns Nothing.
                    If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                        For Each field As String In Fields
                            If field IsNot Nothing AndAlso field.Trim <> String.Empty Then
                                ' A comma goes in only once a name is already present, so blank
                                ' entries never leave an empty slot such as "Id,,Name".
                                FieldsString &= IIf(FieldsString.Trim <> String.Empty, "," & field, field)
                            End If
                        Next
                    Else
                        FieldsString = "*"
                    End If

                    If FieldsString.Trim <> String.Empty Then
                        sentence = String.Format("SELECT {0} FROM {1} {2}", FieldsString, _
                                                                            TableName, _
                                                                            IIf(FilterString IsNot Nothing AndAlso FilterString.Trim <> String.Empty, "WHERE " & FilterString, String.Empty))
                        ' ProgressValue and ProgressMaximum are passed through ByRef, so the
                        ' caller's variables get the row count and progress that the inner
                        ' overload sets.
                        result = GetDataTable(sentence, ConnectionString, ProgressValue, ProgressMaximum)
                    End If
                End If
            Catch ex As Exception
                ' The exception is logged to the console and then rethrown, so callers still see
                ' the failure.
                Console.WriteLine("[Error] GetDataTable " & ex.Message)
                Throw ex
            End Try
            Return result

        End Function

        ''' <summary>
        ''' Runs two commands on one connection. The first is a COUNT(*) over the statement's FROM
        ''' part, which sets ProgressMaximum. The second reads the rows and raises ProgressValue by
        ''' one for each row.
        ''' </summary>
        Public Function GetDataTable(ByVal SQLStatement As String, ByVal ConnectionString As String, _
                                        ByRef ProgressValue As Integer, ByRef ProgressMaximum As Integer) As DataTable

            Dim cn As SqlClient.SqlConnection = Nothing
            Dim cmd As SqlClient.SqlCommand
            Dim dr As SqlClient.SqlDataReader = Nothing
            Dim result As DataTable = Nothing
            Dim filteredResult As DataTable
            Dim drResult As DataTable
            Dim row As DataRow

            Try

                If SQLStatement IsNot Nothing AndAlso SQLStatement.Trim <> String.Empty AndAlso _
                        ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> String.Empty Then

                    cn = New SqlClient.SqlConnection(ConnectionString)
                    cn.Open()
                    ' Keeps the text after the first whole-word FROM, in any case; the +4 skips
                    ' the keyword itself. For example, "SELECT Id FROM USERS ORDER BY Id" gives "
                    ' USERS ORDER BY Id".
                    Dim FromPart As String = SQLStatement.Substring(System.Text.RegularExpressions.Regex.Match(SQLStatement, "\bFROM\b", System.Text.RegularExpressions.RegexOptions.IgnoreCase).Index + 4)
                    ' Cuts the text at the last ORDER BY, because an ORDER BY on a column that is
                    ' not aggregated makes a COUNT(*) query fail. With " USERS ORDER BY Id",
                    ' InStrRev returns 8 and Left keeps " USERS ".
                    Dim OrderPos As Integer = InStrRev(FromPart.ToUpper, "ORDER BY")
                    If OrderPos > 0 Then FromPart = Left(FromPart, OrderPos - 1)
                    ' The leading space that the FROM part keeps is what separates "FROM" from the
                    ' table name in this text.
                    cmd = New SqlClient.SqlCommand("SELECT COUNT (*) FROM" & FromPart, cn)
                    ProgressMaximum = CInt(cmd.ExecuteScalar)
                    ProgressValue = 0
                    cmd = New SqlClient.SqlCommand(SQLStatement, cn)
                    dr = cmd.ExecuteReader
                    ' The schema table has one row per result column, in column order. Each row
                    ' gives the column's name and its .NET type.
                    drResult = dr.GetSchemaTable

                    If drResult IsNot Nothing AndAlso drResult.Rows.Count > 0 Then
                        filteredResult = New DataTable
                        For Each dataRowColumn As DataRow In drResult.Rows
                            ' The columns are added in reader order, so the array that GetValues
                            ' fills below lines up with the row's ItemArray.
                            filteredResult.Columns.Add(DataAccess.SQL.SQLDisconectedSchema.ResultColumnName(filteredResult, dataRowColumn("ColumnName").ToString), System.Type.GetType(dataRowColumn("DataType").ToString))
                        Next
                    Else
                        ' A result with no column information is treated as an error. It is caught
                        ' below, logged and rethrown.
                        Throw New Exception("The result don't have columns information")
                    End If

                    While dr.Read
                        row = filteredResult.NewRow
                        ' The array is sized to the column count. GetValues fills it by ordinal,
                        ' and database nulls stay DBNull in the row.
                        Dim values(filteredResult.Columns.Count - 1) As Object
                        dr.GetValues(values)
                        row.ItemArray = values
                        filteredResult.Rows.Add(row)
                        ' Capped at the earlier count, so the progress never passes
                        ' ProgressMaximum even if more rows come back than were counted.
                        If ProgressValue < ProgressMaximum Then ProgressValue += 1
                    End While
                    dr.Close()
                    cn.Close()
                    cn.Dispose()
                    result = filteredResult

                Else
                    ' Unlike the field-list overload, which returns Nothing, a blank statement or
                    ' connection string raises an exception here.
                    Throw New Exception("SQLStatement = null")
                End If
            Catch ex As Exception
                Console.WriteLine("[Error] GetDataTable " & ex.Message)
                Throw ex
            Finally
                ' The Finally block closes the reader and disposes the connection on the error
                ' path as well. On the normal path they are already closed, and closing them again
                ' is allowed.
                If dr IsNot Nothing Then dr.Close()
                If cn IsNot Nothing Then cn.Dispose()
            End Try

            Return result

        End Function


        ''' <summary>
        ''' Same reading as the progress overload, but with one query and no COUNT(*) pass. The
        ''' whole statement, ORDER BY included, runs unchanged.
        ''' </summary>
        Public Function GetDataTable(ByVal SQLStatement As String, ByVal ConnectionString As String) As DataTable

            Dim cn As SqlClient.SqlConnection = Nothing
            Dim cmd As SqlClient.SqlCommand
            Dim dr As SqlClient.SqlDataReader = Nothing
            Dim result As DataTable = Nothing
            Dim filteredResult As DataTable
            Dim drResult As DataTable
            Dim row As DataRow

            Try

                If SQLStatement IsNot Nothing AndAlso SQLStatement.Trim <> String.Empty AndAlso _
                        ConnectionString IsNot Nothing AndAlso ConnectionString.Trim <> String.Empty Then

                    cn = New SqlClient.SqlConnection(ConnectionString)
                    cn.Open()
                    cmd = New SqlClient.SqlCommand(SQLStatement, cn)
                    dr = cmd.ExecuteReader
                    drResult = dr.GetSchemaTable

                    If drResult IsNot Nothing AndAlso drResult.Rows.Count > 0 Then
                        filteredResult = New DataTable
                        For Each dataRowColumn As DataRow In drResult.Rows
                            filteredResult.Columns.Add(DataAccess.SQL.SQLDisconectedSchema.ResultColumnName(filteredResult, dataRowColumn("ColumnName").ToString), System.Type.GetType(dataRowColumn("DataType").ToString))
                        Next
                    Else
                        Throw New Exception("The result don't have columns information")
                    End If

                    While dr.Read
                        row = filteredResult.NewRow
                        Dim values(filteredResult.Columns.Count - 1) As Object
                        dr.GetValues(values)
                        row.ItemArray = values
                        filteredResult.Rows.Add(row)
                    End While
                    dr.Close()
                    cn.Close()
                    cn.Dispose()
                    result = filteredResult
                Else
                    Throw New Exception("SQLStatement = null")
                End If
            Catch ex As Exception
                Console.WriteLine("[Error] GetDataTable " & ex.Message)
                Throw ex
            Finally
                If dr IsNot Nothing Then dr.Close()
                If cn IsNot Nothing Then cn.Dispose()
            End Try

            Return result

        End Function

    End Module
End Namespace
