Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

Namespace Common.BusinessLayer
    Public Class CLS_SQL
        ''' <summary>
        ''' True when the SQL Server that answers the connection runs on this computer: the server's
        ''' own name (MACHINE or MACHINE\INSTANCE) names this machine.
        ''' </summary>
        Public Shared Function MachineIsDatabaseServer(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
            Dim ServerName As String = SQLFunctions.GetSQLServerName(Server, User, Password, Database)
            If String.IsNullOrEmpty(ServerName) Then Return False
            Return String.Equals(ServerName.Split("\"c)(0), Environment.MachineName, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class
End Namespace
