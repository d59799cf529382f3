' Runs SQL text against SQL Server with optional named parameters, each call opening its own
' SqlConnection from ConnectionString and closing and disposing it in a Finally block.
' ExecuteNonQuery, ExecuteScalar and ExecuteDatatable share this shape and hand parameter binding
' to AddParametersToCommand. The constructor fills ConnectionString from the global config, and
' callers can replace it before any call.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Public Class CLS_BaseDataObject

    Public Property ConnectionString As String
    ''' <summary>
    ''' The property stays Nothing when the config is missing or its connection string is empty, and
    ''' must then be set before any Execute call.
    ''' </summary>
    Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            If String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) = False Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString.ToString()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns the rows-affected count from SqlCommand.ExecuteNonQuery; the command times out after
    ''' 120 seconds.
    ''' </summary>
    Public Function ExecuteNonQuery(CommandText As String, ParamNames As String(), ParamValues As Object()) As Integer
        Dim rowsAffected As Integer

        Dim con As New SqlConnection(ConnectionString)
        con.Open()

        Dim cmd As New SqlCommand(CommandText, con)
        Try
        cmd.CommandTimeout = 120

        ' If ParamNames is Nothing, CommandText is sent with no parameters.
        If ParamNames IsNot Nothing Then
            AddParametersToCommand(cmd, ParamNames, ParamValues)
        End If

        rowsAffected = cmd.ExecuteNonQuery()
        Finally
        con.Close()
        If con IsNot Nothing Then
            con.Dispose()
        End If
        If cmd IsNot Nothing Then
            cmd.Dispose()
        End If
        End Try


        Return rowsAffected
    End Function


    Public Function ExecuteScalar(CommandText As String, ParamNames As String(), ParamValues As Object()) As Object
        Dim obj As Object

        Dim con As New SqlConnection(ConnectionString)
        con.Open()

        Dim cmd As New SqlCommand(CommandText, con)
        Try
        cmd.CommandTimeout = 120
        If ParamNames IsNot Nothing Then
            AddParametersToCommand(cmd, ParamNames, ParamValues)
        End If

        ' Returns the first column of the first row, or Nothing when the result set is empty.
        obj = cmd.ExecuteScalar()
        Finally
        con.Close()
        If con IsNot Nothing Then
            con.Dispose()
        End If
        If cmd IsNot Nothing Then
            cmd.Dispose()
        End If
        End Try
        Return obj
    End Function


    Public Function ExecuteDatatable(CommandText As String, ParamNames As String(), ParamValues As Object()) As DataTable
        Dim dt As New DataTable

        Dim con As New SqlConnection(ConnectionString)
        con.Open()

        Dim cmd As New SqlCommand(CommandText, con)
        ' Fills get a longer 480-second timeout. A query with no rows still returns a DataTable,
        ' never Nothing.
        cmd.CommandTimeout = 480
        If ParamNames IsNot Nothing Then
            AddParametersToCommand(cmd, ParamNames, ParamValues)
        End If

        Dim da As New SqlDataAdapter(cmd)
        Try
        da.Fill(dt)
        Finally
        con.Close()
        If con IsNot Nothing Then
            con.Dispose()
        End If
        If cmd IsNot Nothing Then
            cmd.Dispose()
        End If
        If da IsNot Nothing Then
            da.Dispose()
        End If
        End Try
        Return dt
    End Function


    Private Sub AddParametersToCommand(ByVal cmd As SqlCommand, ByVal ParamNames() As String, ByVal ParamValues() As Object)
        ' Names and values are paired by index. When the two arrays differ in length, no parameter
        ' is added at all. AddWithValue infers each SqlDbType from the value's runtime type.
        If ParamNames.Length = ParamValues.Length Then

            For i As Integer = 0 To ParamNames.Length - 1
                cmd.Parameters.AddWithValue(ParamNames(i), ParamValues(i))
            Next

        End If
    End Sub


End Class
