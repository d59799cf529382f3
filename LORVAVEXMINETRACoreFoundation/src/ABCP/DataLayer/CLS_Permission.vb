' Reads and writes rows of the Security table, where a permission has an Id and is also identified
' by the pair SystemId plus [Index]. Lookups build a SELECT, fetch a DataTable through SqlHelper
' and map its first row with the DataRow overload of GetEntityObject. GetInsertScript and
' GetUpdateScript only build SQL text. Insert, Update and CreateSystemPermission add a trailing
' SELECT to that text and run it with ExecuteScalar. Each non-constructor method that fails writes
' the message to the console and throws a new plain Exception that carries only that message text.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Namespace ABCP.DataLayer
Public Class CLS_Permission
    Public Sub New()
        If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing) Then
            Me._ConnectionString = PROCNASA.GLOBAL.CONFIG.PassConnectionString
        End If
    End Sub
    ''' <summary>
    ''' Sets the backing field of the ConnectionString auto-property directly and ignores the global
    ''' configuration.
    ''' </summary>
    Public Sub New(ConnectionString As String)
        Me._ConnectionString = ConnectionString
    End Sub

    ''' <summary>
    ''' Every query in the class reads this value, so it stays empty unless a constructor or caller
    ''' assigns it.
    ''' </summary>
    Public Property ConnectionString As String = String.Empty

    ''' <summary>
    ''' Description is trimmed. Id is read without a DBNull check, so a null Id fails the
    ''' conversion. Index and SystemId keep their type defaults when the column is DBNull. A Nothing
    ''' row returns Nothing.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As CLS_PermissionInfo
        Try
            If (Row IsNot Nothing) Then
                Dim objCLS_PermissionInfo As New EntityObjects.CLS_PermissionInfo
                With objCLS_PermissionInfo
                    .Description = Row("Description").ToString.Trim
                    .Id = Row("Id")
                    If (Not IsDBNull(Row("Index"))) Then .Index = Row("Index")
                    If (Not IsDBNull(Row("SystemId"))) Then .SystemId = Row("SystemId")
                End With
                Return objCLS_PermissionInfo
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to get CLS_PermissionInfo object: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function GetEntityObject(Id As Integer) As CLS_PermissionInfo
        Try
            ' Id is an Integer, so it is formatted as plain digits: Id 15 gives "SELECT * FROM
            ' Security WHERE Id=15". When no row matches, the function returns Nothing.
            Dim strSQL As String = String.Format("SELECT * FROM Security WHERE {0}={1}", "Id", Id)
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, _ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return GetEntityObject(dt.Rows(0))
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to get CLS_PermissionInfo object: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function GetEntityObject(SystemId As Integer, Index As Integer) As CLS_PermissionInfo
        Try
            ' INDEX is a T-SQL reserved word, so it needs brackets. SystemId 3 and Index 7 give
            ' "WHERE SystemId=3 AND [Index]=7". If several rows match, only the first is mapped.
            Dim strSQL As String = String.Format("SELECT * FROM Security WHERE {0}={1} AND {2}={3}", "SystemId", SystemId, "[Index]", Index)
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, _ConnectionString)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Return GetEntityObject(dt.Rows(0))
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to get CLS_PermissionInfo object: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function GetInsertScript(PermissionInfo As CLS_PermissionInfo) As String
        Try
            If (PermissionInfo IsNot Nothing) Then
                Dim strSQL As New System.Text.StringBuilder
                ' The IF NOT EXISTS guard makes the INSERT a no-op when the SystemId and Index
                ' pair is already present.
                strSQL.AppendLine(String.Format("IF NOT EXISTS(SELECT * FROM Security WHERE {0}={1} AND {2}={3})", "SystemId", PermissionInfo.SystemId, "[Index]", PermissionInfo.Index))
                ' Single quotes are doubled, so "it's" is written as 'it''s'. A Nothing
                ' description is written as ''.
                strSQL.Append(String.Format("INSERT INTO Security([Index], [Description], SystemId) VALUES ({0}, '{1}', {2});", PermissionInfo.Index, If(PermissionInfo.Description, String.Empty).Replace("'", "''"), PermissionInfo.SystemId))
                Return strSQL.ToString
            Else
                Throw New Exception("You must provide a valid PermissionInfo object")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to create SQL insert line: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function GetUpdateScript(PermissionInfo As CLS_PermissionInfo) As String
        Try
            If (PermissionInfo IsNot Nothing) Then
                Dim strSQL As New System.Text.StringBuilder
                ' Index 2, Description "it's", SystemId 4 and Id 10 give "UPDATE Security SET
                ' [Index]=2,Description='it''s',SystemId=4 WHERE Id=10;".
                strSQL.Append(String.Format("UPDATE Security SET {0}={1},", "[Index]", PermissionInfo.Index))
                strSQL.Append(String.Format("{0}='{1}',", "Description", If(PermissionInfo.Description, String.Empty).Replace("'", "''")))
                strSQL.Append(String.Format("{0}={1}", "SystemId", PermissionInfo.SystemId))
                strSQL.Append(String.Format(" WHERE {0}={1};", "Id", PermissionInfo.Id))
                Return strSQL.ToString
            Else
                Throw New Exception("You must provide a valid PermissionInfo object")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to create SQL update line: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function Insert(PermissionInfo As CLS_PermissionInfo) As Integer
        Try
            If (PermissionInfo IsNot Nothing) Then
                ' The insert script and SELECT @@IDENTITY run as one batch on one connection, and
                ' the scalar result is converted to Integer as the new Id.
                Dim strSQL As String = String.Format("{0}{1}", GetInsertScript(PermissionInfo), ";SELECT @@IDENTITY")
                Dim intId As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(strSQL, ConnectionString)
                Return intId
            Else
                Throw New Exception("You must provide a valid PermissionInfo object")
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to insert a new PermissionInfo: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function Update(PermissionInfo As CLS_PermissionInfo) As Integer
        Try
            ' There is no null check here. The exception from GetUpdateScript is wrapped again, so
            ' the message prefix appears twice. The result is the UPDATE's row count, which is 0
            ' when no row has that Id.
            Dim strSQL As String = String.Format("{0}{1}", GetUpdateScript(PermissionInfo), ";SELECT @@ROWCOUNT")
            Dim intRowCount As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(strSQL, ConnectionString)
            Return intRowCount
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to create SQL update line: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    Public Function CreateSystemPermission(SystemId As Integer, Index As Integer, Description As String, UserDefault As Boolean) As Integer
        Try
            ' If SystemId is 0 or less, Index is negative, or Description is empty, no SQL runs
            ' and the function returns 0, the Integer default.
            If (SystemId > 0 AndAlso Index >= 0 AndAlso Not String.IsNullOrEmpty(Description)) Then
                Dim objPermission As New CLS_PermissionInfo
                With objPermission
                    .SystemId = SystemId
                    .Index = Index
                    .Description = Description
                End With
                ' The transaction encloses both the existence check and the insert, so they commit
                ' together.
                Dim sql As New System.Text.StringBuilder("BEGIN TRAN")
                sql.AppendLine()
                ' This outer IS NULL check and the IF NOT EXISTS inside GetInsertScript both test
                ' the same pair before inserting.
                sql.AppendLine(String.Format("IF (SELECT {0} FROM Security WHERE {1}={2} AND {3}={4})IS NULL", "Id", "SystemId", SystemId, "[Index]", Index))
                sql.AppendLine("BEGIN")
                sql.AppendLine(GetInsertScript(objPermission))
                sql.AppendLine("END")
                If (UserDefault) Then
                    ' With UserDefault set, the batch also declares @SecurityId and fills it with
                    ' the pair's Id inside the transaction. The value the function returns is the
                    ' same either way.
                    sql.AppendLine("DECLARE @SecurityId INT")
                    sql.AppendLine(String.Format("SET @SecurityId=(SELECT Id FROM Security WHERE SystemId={0} AND [Index]={1})", SystemId, Index))
                End If
                sql.AppendLine("COMMIT TRAN")
                ' The batch answers the Id of the permission, whether just inserted or already there.
                sql.AppendLine(String.Format("SELECT Id FROM Security WHERE SystemId={0} AND [Index]={1}", SystemId, Index))
                Dim intId As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, ConnectionString)
                Return intId
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("Error when try to create a new permitino in to a sistem: {0}", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

End Class
End Namespace
