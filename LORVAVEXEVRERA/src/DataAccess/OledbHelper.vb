' Provides static shortcuts for running OLE DB statements; errors are reported in a message box
' instead of being thrown. Each operation has two overloads. One takes a connection string, opens
' its own connection, delegates to the other and disposes the connection afterwards. The other
' runs on a connection the caller supplies and owns. Failures return Nothing for tables and
' scalars, and -1 or 0 for row counts, depending on where the error happened.
Imports System.Data.OleDb

Namespace DataAccess
Public Class OledbHelper
    Public Shared Function ExecutaDatatable_(ByVal strconn As String, ByVal sql As String) As DataTable
        'cargar tras una consulta SQL tipo select:
        Dim TablaResultado As DataTable = Nothing
        ' Dispose in the Finally block releases the connection whether the query succeeds or
        ' fails.
        Dim Con As OleDbConnection = New OleDbConnection(strconn)
        Try
            Con.Open()
            TablaResultado = ExecutaDatatable_(Con, sql)
        Catch ex As Exception
            MessageBox.Show("ExecutaDataTable_ " & ex.Message)
        Finally
            Con.Dispose()
        End Try

        Return TablaResultado
    End Function
    ''' <summary>
    ''' Fill opens a closed connection itself and closes it again, so cn need not be open. On error,
    ''' the result is Nothing rather than an empty table.
    ''' </summary>
    Public Shared Function ExecutaDatatable_(ByVal cn As OleDbConnection, ByVal sql As String) As DataTable
        'cargar tras una consulta SQL tipo select:
        Dim TablaResultado As DataTable = Nothing
        Dim pMiTabla As DataTable = New DataTable
        Try
            Dim pMiAdaptador As OleDbDataAdapter = New OleDbDataAdapter(sql, cn)
            pMiAdaptador.Fill(pMiTabla)
            TablaResultado = pMiTabla
        Catch ex As Exception
            MessageBox.Show(String.Format("ExecutaDataTable_ {0}", ex.Message))
        End Try

        Return TablaResultado
    End Function
    Public Shared Function ExecutaNoQuery_(ByVal strconn As String, ByVal sql As String) As Integer
        Dim rowsaffected As Integer
        Dim Con As OleDbConnection = New OleDbConnection(strconn)
        Try
            Con.Open()
            ' If Open fails, rowsaffected keeps its default of 0. If the command fails, the inner
            ' overload returns -1, and that value is what comes back.
            rowsaffected = ExecutaNoQuery_(Con, sql)
        Catch ex As Exception
            MessageBox.Show("EXECUTA_NQ " & ex.Message)
        Finally
            Con.Dispose()
        End Try
        Return rowsaffected
    End Function
    ''' <summary>
    ''' Unlike the table overload, ExecuteNonQuery needs cn to be open already.
    ''' </summary>
    Public Shared Function ExecutaNoQuery_(ByVal cn As OleDbConnection, ByVal sql As String) As Integer
        Dim ret, rowsaffected As Integer
        Dim Cmd As OleDbCommand = New OleDbCommand

        Try
            Cmd.Connection = cn
            Cmd.CommandText = sql
            ' ExecuteNonQuery counts rows for INSERT, UPDATE and DELETE, and gives -1 for other
            ' statements.
            rowsaffected = Cmd.ExecuteNonQuery
            ret = rowsaffected
        Catch ex As Exception
            MessageBox.Show("EXECUTA_NQ " & ex.Message)
            ret = -1
        End Try

        Return ret
    End Function
    Public Shared Function ExecutaScalar_(ByVal strconn As String, ByVal sql As String) As Object
        Dim ob As Object = Nothing
        Dim cn As OleDbConnection = New OleDbConnection(strconn)
        Try
            cn.Open()
            ob = ExecutaScalar_(cn, sql)
        Catch ex As Exception
            MessageBox.Show("EXECUTA_S " & ex.Message)
        Finally
            cn.Dispose()
        End Try

        Return ob
    End Function
    ''' <summary>
    ''' Returns the first column of the first row, or Nothing when the query yields no rows or
    ''' fails; cn must be open.
    ''' </summary>
    Public Shared Function ExecutaScalar_(ByVal cn As OleDbConnection, ByVal sql As String) As Object
        Dim ob As Object = Nothing
        Try
            Dim cmd As OleDbCommand = New OleDbCommand(sql, cn)
            ob = cmd.ExecuteScalar

        Catch ex As Exception
            MessageBox.Show("EXECUTA_S " & ex.Message)
        End Try
        Return ob
    End Function
End Class
End Namespace
