Imports LORVAVEX.EVRERA.DataAccess

Namespace Clases

    ''' <summary>
    ''' Holds one open connection and one ReadCommitted transaction per database, so the caller can
    ''' commit or roll back all three together. They are three separate local transactions,
    ''' committed one after another.
    ''' </summary>
    Public Class CLS_CHKConnections

        ''' <summary>
        ''' Conexión de bd Evrera a la bd Ebook
        ''' </summary>
        Public Property ConnectionEbook As SqlClient.SqlConnection
        ''' <summary>
        ''' Transacción de la sesion de SqlClient que está pasada por referencia a la conexion de Ebook (bd Evrera)
        ''' </summary>
        Public Property TransactionEbook As SqlClient.SqlTransaction

        ''' <summary>
        ''' Conexión de bd Evrera al servidor de Estudiantes
        ''' </summary>
        Public Property ConnectionWelravia As SqlClient.SqlConnection
        ''' <summary>
        ''' Transacción de la sesion de SqlClient que está pasada por referencia a la conexion de Estudiantes
        ''' </summary>
        Public Property TransactionWelravia As SqlClient.SqlTransaction

        ''' <summary>
        ''' Conexión de bd Evrera a la bd Contraseñas
        ''' </summary>
        Public Property ConnectionPassword As SqlClient.SqlConnection
        ''' <summary>
        ''' Transacción de la sesion de SqlClient que está pasada por referencia a la conexion de Password
        ''' </summary>
        Public Property TransactionPassword As SqlClient.SqlTransaction

        ''' <summary>
        ''' Iniciar todas las conexiones y transacciones asociadas a las mismas
        ''' </summary>
        Public Sub StartConnectionsAndTransactions()
            Try
                ' All three connections are opened before any transaction begins. If one fails,
                ' the ones already opened are disposed here, and the error is rewrapped with
                ' only its message.
                Me.ConnectionEbook = New SqlClient.SqlConnection([GLOBAL].CONFIG.SystemConnectionString) : Me.ConnectionEbook.Open()
                Me.ConnectionWelravia = New SqlClient.SqlConnection([GLOBAL].CONFIG.WelraviaConnectionString) : Me.ConnectionWelravia.Open()
                Me.ConnectionPassword = New SqlClient.SqlConnection([GLOBAL].CONFIG.PassConnectionString) : Me.ConnectionPassword.Open()

                'Iniciar transacciones
                Me.TransactionEbook = Me.ConnectionEbook.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                Me.TransactionWelravia = Me.ConnectionWelravia.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)
                Me.TransactionPassword = Me.ConnectionPassword.BeginTransaction(System.Data.IsolationLevel.ReadCommitted)

            Catch ex As Exception
                If Me.ConnectionEbook IsNot Nothing Then Me.ConnectionEbook.Dispose()
                If Me.ConnectionWelravia IsNot Nothing Then Me.ConnectionWelravia.Dispose()
                If Me.ConnectionPassword IsNot Nothing Then Me.ConnectionPassword.Dispose()
                Throw New Exception(String.Format("Error al iniciar las conexiones requeridas por operaciones distribuídas: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Cierra todas las conexiones y realiza acciones con el commit
        ''' </summary>
        Public Sub CloseWithCommit()
            Try
                ' Commits run in sequence. If a later one throws, earlier commits stay in effect;
                ' the connections are still closed and SqlHelper.CHKConnections is cleared.
                Me.TransactionEbook.Commit()
                Me.TransactionWelravia.Commit()
                Me.TransactionPassword.Commit()

            Catch ex2 As Exception
                Throw New Exception(String.Format("Error al cerrar las conexiones requeridas por operaciones distribuídas con la operación commit. Err.: {0}", ex2.Message))
            Finally
                If Me.ConnectionEbook IsNot Nothing Then Me.ConnectionEbook.Close() : Me.ConnectionEbook.Dispose()
                If Me.ConnectionWelravia IsNot Nothing Then Me.ConnectionWelravia.Close() : Me.ConnectionWelravia.Dispose()
                If Me.ConnectionPassword IsNot Nothing Then Me.ConnectionPassword.Close() : Me.ConnectionPassword.Dispose()

                'Ya que se han cerrado todas las conexiones a la BD, eliminar la variable que maneja esto.
                SqlHelper.CHKConnections = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Cierra todas las conexiones y realiza acciones con el rollback
        ''' </summary>
        Public Sub CloseWithRollBack()
            Try
                ' Rollbacks run in sequence. If one throws, closing the connections still ends
                ' the remaining transactions.
                Me.TransactionEbook.Rollback()
                Me.TransactionWelravia.Rollback()
                Me.TransactionPassword.Rollback()

            Catch ex2 As Exception
                Throw New Exception(String.Format("Error al cerrar las conexiones requeridas por operaciones distribuídas con la operación commit. Err.: {0}", ex2.Message))
            Finally
                If Me.ConnectionEbook IsNot Nothing Then Me.ConnectionEbook.Close() : Me.ConnectionEbook.Dispose()
                If Me.ConnectionWelravia IsNot Nothing Then Me.ConnectionWelravia.Close() : Me.ConnectionWelravia.Dispose()
                If Me.ConnectionPassword IsNot Nothing Then Me.ConnectionPassword.Close() : Me.ConnectionPassword.Dispose()

                'Ya que se han cerrado todas las conexiones a la BD, eliminar la variable que maneja esto.
                SqlHelper.CHKConnections = Nothing
            End Try
        End Sub

    End Class

End Namespace
