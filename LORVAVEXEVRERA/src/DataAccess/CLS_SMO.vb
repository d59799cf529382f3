' Copies a whole SQL Server database, schema and data, from one server to another with SMO. Both
' ends are described by CLS_SQLConnectionInfo. The target database is created first through
' SqlHelper. An SMO Transfer bound to the source database then writes the objects and their rows
' into it.
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common

Namespace DataAccess
Public Class CLS_SMO
    Public Function CopyDatabase(ByVal SourceConnectionInfo As EntityObjects.CLS_SQLConnectionInfo, ByVal TargetConnectionInfo As EntityObjects.CLS_SQLConnectionInfo) As Boolean
        If SourceConnectionInfo Is Nothing Then
            Throw (New Exception("La informacion de la conexion Fuente esta vacia"))
        ElseIf TargetConnectionInfo Is Nothing Then
            Throw (New Exception("La informacion de la conexion Destino esta vacia"))
        End If

        Dim dbSource As Database
        Dim server As Server

        ' Connects to the source with a SQL login built from the supplied user name and password.
        server = New Server(New ServerConnection(SourceConnectionInfo.Server, SourceConnectionInfo.UserName, SourceConnectionInfo.Password))

        dbSource = server.Databases(SourceConnectionInfo.Database)

        ' The target database is created before the transfer, which then writes into it by name.
        SqlHelper.CreateDatabase(TargetConnectionInfo.Server, TargetConnectionInfo.UserName, TargetConnectionInfo.Password, TargetConnectionInfo.Database)

        Dim transfer As New Transfer(dbSource)

        With transfer
            .CopyAllObjects = True                          ' Debe leerse como copia todos los objetos 
            .Options.WithDependencies = True                ' Debe leerse incluir dependencias de objetos 
            .Options.ContinueScriptingOnError = True        ' Debe leerse continuar el procesamiento al concurrir un error 
            .CopyAllObjects = True
            .CopyData = True
            .CopyAllSchemas = True
            .DestinationServer = TargetConnectionInfo.Server
            .DestinationDatabase = TargetConnectionInfo.Database
            .DestinationLogin = TargetConnectionInfo.UserName
            .DestinationPassword = TargetConnectionInfo.Password
            .CopySchema = True
            ' Runs synchronously and blocks until the copy ends; only an exception keeps the
            ' method from returning True.
            .TransferData()
        End With


        Return True
    End Function
End Class
End Namespace
