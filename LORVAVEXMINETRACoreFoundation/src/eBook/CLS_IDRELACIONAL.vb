' Saves and updates relational-ID records in the book database through two stored procedures, both
' taking integer arguments. Each call opens its own connection from CONFIG.CONN_STRING_BOOK, runs
' one command and releases everything in Finally, so the methods share no state and may be called
' in any order.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook
Public Class CLS_IDRELACIONAL

    Public Shared Sub GUARDAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer)
        Dim CONN_eBOOK As SqlConnection = Nothing
        Dim SP_eBOOK As SqlCommand = Nothing
        Try
            CONN_eBOOK = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            CONN_eBOOK.Open()
            SP_eBOOK = New SqlCommand
            SP_eBOOK.Connection = CONN_eBOOK
            Dim connTimeout = SP_eBOOK.Connection.ConnectionTimeout
            ' CommandTimeout is in seconds, so the procedure gets 99 seconds before a timeout
            ' exception reaches the Catch block.
            SP_eBOOK.CommandTimeout = 99
            SP_eBOOK.CommandText = "BookELE_1_ID_RELACIONAL_eBook_GUARDAR_"
            SP_eBOOK.CommandType = CommandType.StoredProcedure
            ' AddWithValue infers SQL int from the Integer arguments, and the names must match the
            ' procedure's parameters.
            SP_eBOOK.Parameters.AddWithValue("CVE_BLOQ", CVE_BLOQ)
            SP_eBOOK.Parameters.AddWithValue("NUM_DOC", NUM_DOC)
            SP_eBOOK.ExecuteNonQuery()
        Catch ex As Exception
            ' Errors are shown to the user and then rethrown, so callers can tell whether the
            ' save succeeded.
            MessageBox.Show("BOOK_ERROR" + ex.Message)
            Throw
        Finally
            ' The null checks cover a failing constructor or Open, where these objects were never
            ' assigned, and the command is disposed before its connection.
            If CONN_eBOOK IsNot Nothing Then CONN_eBOOK.Close()
            If SP_eBOOK IsNot Nothing Then SP_eBOOK.Dispose()
            If CONN_eBOOK IsNot Nothing Then CONN_eBOOK.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same connection, timeout and error handling as GUARDAR_, adding CVE_ENC as a
    ''' third parameter.
    ''' </summary>
    Public Shared Sub ACTUALIZAR_(ByVal CVE_BLOQ As Integer, ByVal NUM_DOC As Integer, ByVal CVE_ENC As Integer)
        Dim CONN_eBOOK As SqlConnection = Nothing
        Dim SP_eBOOK As SqlCommand = Nothing
        Try
            CONN_eBOOK = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            CONN_eBOOK.Open()
            SP_eBOOK = New SqlCommand
            SP_eBOOK.Connection = CONN_eBOOK
            Dim connTimeout = SP_eBOOK.Connection.ConnectionTimeout
            SP_eBOOK.CommandTimeout = 99
            SP_eBOOK.CommandText = "BookELE_1_ID_RELACIONAL_eBook_ACTUALIZAR_"
            SP_eBOOK.CommandType = CommandType.StoredProcedure
            ' The first argument reaches the procedure under the name CVE_ID_REL, not CVE_BLOQ as
            ' in GUARDAR_.
            SP_eBOOK.Parameters.AddWithValue("CVE_ID_REL", CVE_BLOQ)
            SP_eBOOK.Parameters.AddWithValue("NUM_DOC", NUM_DOC)
            SP_eBOOK.Parameters.AddWithValue("CVE_ENC", CVE_ENC)
            SP_eBOOK.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show("BOOK_ERROR" + ex.Message)
            Throw
        Finally
            If CONN_eBOOK IsNot Nothing Then CONN_eBOOK.Close()
            If SP_eBOOK IsNot Nothing Then SP_eBOOK.Dispose()
            If CONN_eBOOK IsNot Nothing Then CONN_eBOOK.Dispose()
        End Try
    End Sub
End Class
End Namespace
