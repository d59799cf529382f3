' Wraps one SQL Server connection and one transaction so that several statements commit or roll
' back together. The constructor opens the connection and starts a ReadCommitted transaction at
' once. Every Execute method passes that same connection and transaction to SqlHelper. Callers run
' their statements, then call CommitTransaction or RollBackTransaction once, which ends the
' transaction and closes the connection. Dispose releases whatever is still open, and disposing an
' uncommitted SqlTransaction rolls its work back.
Imports System.Data.SqlClient

Namespace DataAccess
Public Class CLS_SqlCommandWithTransaction
    Implements IDisposable

    Property Connection As SqlConnection

    Property Transaction As SqlTransaction
    Private _disposed As Boolean = False

    Public Sub New(ByVal ConnectionString As String)
        SetConnection(ConnectionString)
    End Sub

    ''' <summary>
    ''' If opening the connection or BeginTransaction fails, the message is written to the console
    ''' and rethrown as a plain Exception carrying the original message.
    ''' </summary>
    Private Sub SetConnection(ByVal ConnectionString As String)
        Try
            Me.Connection = New SqlConnection(ConnectionString)
            Me.Connection.Open()
            Me.Transaction = Me.Connection.BeginTransaction(IsolationLevel.ReadCommitted)
        Catch ex As Exception
            Dim msg = String.Format("Fallo Iniciar una transacion, Error: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' The select runs inside the open transaction, so it sees this transaction's uncommitted
    ''' changes.
    ''' </summary>
    Public Function ExecuteDatable(ByVal SelectStatement As String) As DataTable
        Return SqlHelper.ExecuteDatatable(SelectStatement, Me.Transaction)
    End Function

    Public Function ExecuteScalar(ByVal SqlStatement As String) As Object
        Return SqlHelper.ExecuteScalar(SqlStatement, Me.Connection, Me.Transaction)
    End Function

    Public Function ExecuteNonQuery(ByVal SqlStatement As String) As Integer
        Return SqlHelper.ExecuteNonQuery(SqlStatement, Me.Connection, Me.Transaction, 0)
    End Function

    ''' <summary>
    ''' Commit and dispose happen only when a transaction exists. The Finally closes the connection
    ''' even if Commit throws, so the object is finished after this call either way.
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            Dim IsNotNullAndCommittabble As Boolean = Me.Transaction IsNot Nothing
            If IsNotNullAndCommittabble Then
                Me.Transaction.Commit()
                Me.Transaction.Dispose()
            End If
        Catch ex As Exception
            Dim msg = String.Format("Fallo Iniciar una transacion, Error: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            CloseConnection()
        End Try
    End Sub

    Public Sub RollBackTransaction()
        Try
            Dim IsNotNullAndRollbackable As Boolean = Me.Transaction IsNot Nothing
            If IsNotNullAndRollbackable Then
                Me.Transaction.Rollback()
                Me.Transaction.Dispose()
            End If
        Catch ex As Exception
            Dim msg = String.Format("No ha sido posible realizar el Rollback de la transacion, Error: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        Finally
            CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Closes and disposes only an open connection; a closed one is left as it is.
    ''' </summary>
    Private Sub CloseConnection()
        If Me.Connection IsNot Nothing AndAlso Me.Connection.State = ConnectionState.Open Then
            Me.Connection.Close()
            Me.Connection.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The transaction is disposed only on an explicit Dispose, while the connection is closed and
    ''' disposed in either case. Setting _disposed makes any later call do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._disposed Then
            If disposing Then
                Dim HasTransactionToDispose As Boolean = Me.Transaction IsNot Nothing
                If HasTransactionToDispose Then
                    Me.Transaction.Dispose()
                End If
            End If
            Dim HasConnectionToDispose As Boolean = Me.Connection IsNot Nothing AndAlso Me.Connection.State = ConnectionState.Open
            If HasConnectionToDispose Then
                Me.Connection.Close()
            End If

            If Me.Connection IsNot Nothing Then
                Me.Connection.Dispose()
            End If
        End If
        Me._disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Finalization is suppressed because the resources have already been released.
        System.GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
