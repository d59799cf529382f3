' Builds replacement SqlCommands for a data adapter's insert, delete and update steps, starting
' from base commands that the caller supplies. Each operation has two overloads. The first takes
' its connection from the base command. The second takes the transaction held by a
' CLS_SqlCommandWithTransaction wrapper instead. The insert command appends a select of the new
' identity so the adapter can write the generated key back into the DataRow. The delete command is
' rebuilt around the CVE_ENC key, and the update command is a clone. On any failure, each method
' writes a message to the console and throws a new Exception carrying the original message.
Imports System.Data.SqlClient
Imports System.Text

Namespace eBook.DataLayer.Datasets

    Public Class CLS_BookDataAdapter

        ''' <summary>
        ''' The new text is the base insert followed by a select of the new header key (CVE_ENC),
        ''' which the adapter writes back into the inserted row.
        ''' </summary>
        Public Shared Function GetBookInsertCommand(ByVal BaseInsertCommand As SqlCommand) As SqlCommand
            Try
                With BaseInsertCommand
                    ' Starting from the base text keeps the base insert's column list and
                    ' parameter names unchanged. The appended select runs in the same batch, so
                    ' SCOPE_IDENTITY sees the identity generated by this insert.
                    Dim _InsertCommandAsText As New StringBuilder(.CommandText)

                    ' The semicolon ends the base statement so the select that follows is a
                    ' separate statement in the batch.
                    _InsertCommandAsText.AppendLine(";")
                    ' SCOPE_IDENTITY returns NULL when the insert generated no identity value, so
                    ' CVE_ENC would then come back as NULL.
                    _InsertCommandAsText.AppendLine("SELECT CAST(SCOPE_IDENTITY() AS numeric(9)) AS CVE_ENC;")

                    Dim NewInsertCommand As New SqlCommand
                    With NewInsertCommand
                        .CommandText = _InsertCommandAsText.ToString
                        .CommandTimeout = BaseInsertCommand.CommandTimeout
                        .CommandType = BaseInsertCommand.CommandType
                        .Connection = BaseInsertCommand.Connection
                        ' Both lets the adapter copy output parameters and the first returned row
                        ' into the DataRow. That way the selected CVE_ENC column and the
                        ' InputOutput ID parameter both flow back after the insert.
                        .UpdatedRowSource = UpdateRowSource.Both

                        ' Parameters are recreated rather than moved, because a SqlParameter can
                        ' belong to only one SqlParameterCollection. Only name, type, size and
                        ' source column are carried over, so any other setting on the base
                        ' parameters is not copied.
                        If BaseInsertCommand.Parameters.Count > 0 Then
                            For Each CurrentParametter As SqlParameter In BaseInsertCommand.Parameters
                                ' The match ignores case and surrounding blanks, so a source
                                ' column written as " Id " is treated as "ID".
                                Select Case CurrentParametter.SourceColumn.Trim.ToUpper
                                    Case "ID"
                                        Dim idParameter As New SqlParameter(CurrentParametter.ParameterName, CurrentParametter.SqlDbType, CurrentParametter.Size, CurrentParametter.SourceColumn)
                                        ' InputOutput sends the row's current ID and, after
                                        ' execution, copies the parameter's returned value back
                                        ' into the row's ID column.
                                        idParameter.Direction = ParameterDirection.InputOutput
                                        .Parameters.Add(idParameter)
                                    Case Else
                                        ' Every other parameter keeps the default Input direction.
                                        .Parameters.Add(New SqlParameter(CurrentParametter.ParameterName, CurrentParametter.SqlDbType, CurrentParametter.Size, CurrentParametter.SourceColumn))
                                End Select
                            Next CurrentParametter
                        End If
                    End With

                    ' The base command is left untouched and still owns its original parameters.
                    Return NewInsertCommand
                End With
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book insert command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Same as the overload above, except that the wrapper's transaction is assigned in place
        ''' of the base command's connection.
        ''' </summary>
        Public Shared Function GetBookInsertCommand(ByVal BaseInsertCommand As SqlCommand, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As SqlCommand
            Try
                With BaseInsertCommand
                    Dim _InsertCommandAsText As New StringBuilder(.CommandText)

                    _InsertCommandAsText.AppendLine(";")
                    _InsertCommandAsText.AppendLine("SELECT CAST(SCOPE_IDENTITY() AS numeric(9)) AS CVE_ENC;")

                    Dim NewInsertCommand As New SqlCommand
                    With NewInsertCommand
                        .CommandText = _InsertCommandAsText.ToString
                        .CommandTimeout = BaseInsertCommand.CommandTimeout
                        .CommandType = BaseInsertCommand.CommandType
                        .Transaction = Transaction.Transaction
                        .UpdatedRowSource = UpdateRowSource.Both

                        If BaseInsertCommand.Parameters.Count > 0 Then
                            For Each CurrentParametter As SqlParameter In BaseInsertCommand.Parameters
                                Select Case CurrentParametter.SourceColumn.Trim.ToUpper
                                    Case "ID"
                                        Dim idParameter As New SqlParameter(CurrentParametter.ParameterName, CurrentParametter.SqlDbType, CurrentParametter.Size, CurrentParametter.SourceColumn)
                                        idParameter.Direction = ParameterDirection.InputOutput
                                        .Parameters.Add(idParameter)
                                    Case Else
                                        .Parameters.Add(New SqlParameter(CurrentParametter.ParameterName, CurrentParametter.SqlDbType, CurrentParametter.Size, CurrentParametter.SourceColumn))
                                End Select
                            Next CurrentParametter
                        End If
                    End With

                    Return NewInsertCommand
                End With
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book insert command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Only the base command's connection is used, so the base command's text and parameters
        ''' are ignored.
        ''' </summary>
        Public Shared Function GetBookDeleteCommand(ByVal TableName As String, ByVal BaseDeleteCommand As SqlCommand) As SqlCommand
            Try
                Dim NewDeleteCommand As New SqlCommand
                With NewDeleteCommand
                    ' TableName is placed into the text as given. The row is matched on its key
                    ' CVE_ENC through @Id, read from the row's CVE_ENC column as BigInt.
                    .CommandText = String.Format("DELETE FROM {0} WHERE CVE_ENC=@Id;", TableName)
                    .Connection = BaseDeleteCommand.Connection
                    ' A size of 0 is harmless here because BigInt is a fixed-size type.
                    .Parameters.Add(New SqlParameter("@Id", SqlDbType.BigInt, 0, "CVE_ENC"))
                End With

                Return NewDeleteCommand
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book delete command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Same text and parameter as the overload above, but the command gets the wrapper's
        ''' transaction instead of the base command's connection.
        ''' </summary>
        Public Shared Function GetBookDeleteCommand(ByVal TableName As String, ByVal BaseDeleteCommand As SqlCommand, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As SqlCommand
            Try
                Dim NewDeleteCommand As New SqlCommand
                With NewDeleteCommand
                    .CommandText = String.Format("DELETE FROM {0} WHERE CVE_ENC=@Id;", TableName)
                    .Transaction = Transaction.Transaction
                    .Parameters.Add(New SqlParameter("@Id", SqlDbType.BigInt, 0, "CVE_ENC"))
                End With

                Return NewDeleteCommand
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book delete command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Shared Function GetBookUpdateCommand(ByVal BaseUpdateCommand As SqlCommand) As SqlCommand
            Try
                Dim NewUpdateCommand As New SqlCommand

                ' Clone gives a separate command with its own copies of the text, settings and
                ' parameters, so changing the result does not alter the base command.
                Dim _NewCommand As SqlCommand = BaseUpdateCommand.Clone
                NewUpdateCommand = _NewCommand

                Return NewUpdateCommand
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book update command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        Public Shared Function GetBookUpdateCommand(ByVal BaseUpdateCommand As SqlCommand, ByVal Transaction As PROCNASA.DataAccess.CLS_SqlCommandWithTransaction) As SqlCommand
            Try
                Dim NewUpdateCommand As New SqlCommand

                Dim _NewCommand As SqlCommand = BaseUpdateCommand.Clone
                NewUpdateCommand = _NewCommand
                ' This replaces whatever transaction the clone copied from the base command.
                NewUpdateCommand.Transaction = Transaction.Transaction

                Return NewUpdateCommand
            Catch ex As Exception
                Dim msg As String = String.Format("Error on process of the Book update command. Message: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
    End Class

End Namespace
