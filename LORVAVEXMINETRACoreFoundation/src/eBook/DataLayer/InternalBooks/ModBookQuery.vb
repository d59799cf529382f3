Imports System.Data.SqlClient

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Statements of the internal books' data access with their values as parameters: the i-th
    ''' value is @p{i} in the statement.
    ''' </summary>
    Friend Module ModBookQuery
        Private Function NewCommand(ByVal Sql As String, ByVal Connection As SqlConnection, ByVal Values() As Object) As SqlCommand
            Dim Command As New SqlCommand(Sql, Connection)
            For idx As Integer = 0 To Values.Length - 1
                ' The two-argument If returns DBNull.Value only when the value is Nothing, so an
                ' unset argument reaches SQL Server as NULL. AddWithValue infers the SQL type from
                ' the runtime type of the value.
                Command.Parameters.AddWithValue("@p" & idx, If(Values(idx), DBNull.Value))
            Next
            Return Command
        End Function

        ''' <summary>
        ''' Each call opens and closes its own connection. Returning from inside both Using blocks
        ''' disposes the adapter and the connection after the table is filled, even if Fill throws.
        ''' </summary>
        Friend Function QueryTable(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Values() As Object) As DataTable
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                Using Adapter As New SqlDataAdapter(NewCommand(Sql, Connection, Values))
                    Dim Table As New DataTable
                    ' A query that returns no rows leaves the table with its columns and
                    ' Rows.Count of 0.
                    Adapter.Fill(Table)
                    Return Table
                End Using
            End Using
        End Function

        Friend Function Execute(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Values() As Object) As Integer
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                ' Returns the row count that ExecuteNonQuery reports for the statement.
                Return NewCommand(Sql, Connection, Values).ExecuteNonQuery()
            End Using
        End Function

        Friend Function Scalar(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Values() As Object) As Object
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                ' ExecuteScalar returns the first column of the first row, Nothing when there are
                ' no rows, and DBNull.Value when that cell is NULL.
                Return NewCommand(Sql, Connection, Values).ExecuteScalar()
            End Using
        End Function
    End Module
End Namespace
