Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes

    Public Class CLS_DBMINETRA
        ''' <summary>
        ''' Guarda en BD la relación de proyecto de trabajo con respecto a la sucursal que esta registrando
        ''' </summary>
        ''' <param name="Initials">Iniciales de la sucursal</param>
        ''' <param name="UserId">Id del admin del sistema a conectar</param>
        ''' <param name="LocalId">Id local de la sucursal a conectar</param>
        ''' <param name="ServerId">Id en el servidor de la sucursal a conectar</param>
        Public Shared Function SaveRelationImport(ByVal Initials As String, ByVal UserId As Integer, ByVal LocalId As Integer, ByVal ServerId As Integer, ByVal ProjectId As Integer, ByVal License As String) As Integer
            Try
                Dim querystring As String = "INSERT INTO [Relation] (Initials, AdminId, BranchId, RemoteId, ProjectId, License) VALUES ('{0}', {1}, {2}, {3}, {4}, '{5}');"
                ' Single quotes in both text values are doubled so they stay inside their SQL
                ' literals, and Nothing becomes an empty string. The integers are formatted
                ' straight into the statement.
                Dim query As String = String.Format(querystring, If(Initials, String.Empty).Replace("'", "''"), UserId, LocalId, ServerId, ProjectId, If(License, String.Empty).Replace("'", "''"))
                Return SqlHelper.ExecuteNonQuery(query, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
            Catch ex As Exception
                ' The original exception is replaced, so only its message survives; its type and
                ' stack trace are lost.
                Throw New Exception(String.Format("Ha ocurrido un error al guardar el proceso de sincronización en la base de datos. Err. {0}", ex.Message))
            End Try
        End Function
    End Class

End Namespace
