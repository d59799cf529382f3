' Stand-in for Oracle.ManagedDataAccess.Client (OracleConnection, OracleDataAdapter) as CLS_BookVirtual uses
' them to read "Select * from schema.table" from an Oracle source. No Oracle server can be had here: the
' statements run unchanged on the local MariaDB server, where an Oracle schema is a MariaDB database. The
' connection string's HOST and PORT give the MariaDB address, SERVICE_NAME the default database, and
' User Id / Password the MariaDB login.
Imports System.Text.RegularExpressions
Imports MySqlConnector

Namespace Oracle.ManagedDataAccess.Client

    Public NotInheritable Class OracleConnection
        Implements IDisposable

        Private mConnectionString As String
        Friend Connection As MySqlConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' An Oracle connection string with a connect descriptor:
        ''' "Data Source=(DESCRIPTION = (ADDRESS = (PROTOCOL = TCP) (HOST = h) (PORT = p)) (CONNECT_DATA = (SERVICE_NAME = s))); User Id=u;Password=pw".
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return mConnectionString
            End Get
            Set(ByVal value As String)
                mConnectionString = value
                If Connection IsNot Nothing Then Connection.Dispose()
                Connection = New MySqlConnection(MariaDbConnectionString(value))
            End Set
        End Property

        Public Sub Open()
            If Connection Is Nothing Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            Connection.Open()
        End Sub

        Public Sub Close()
            If Connection IsNot Nothing Then Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Connection IsNot Nothing Then Connection.Dispose()
        End Sub

        Private Shared Function MariaDbConnectionString(ByVal oracle As String) As String
            Dim b As New MySqlConnectionStringBuilder()
            b.Server = Part(oracle, "\(\s*HOST\s*=\s*([^)\s]+)")
            Dim port As String = Part(oracle, "\(\s*PORT\s*=\s*(\d+)")
            If port <> String.Empty Then b.Port = CUInt(port)
            b.Database = Part(oracle, "\(\s*SERVICE_NAME\s*=\s*([^)\s]+)")
            b.UserID = Part(oracle, "(?:^|;)\s*User\s*Id\s*=\s*([^;]*)").Trim()
            b.Password = Part(oracle, "(?:^|;)\s*Password\s*=\s*([^;]*)").Trim()
            Return b.ConnectionString
        End Function

        Private Shared Function Part(ByVal text As String, ByVal pattern As String) As String
            Dim m As Match = Regex.Match(If(text, String.Empty), pattern, RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value, String.Empty)
        End Function
    End Class

    Public NotInheritable Class OracleDataAdapter
        Implements IDisposable

        Private ReadOnly mAdapter As MySqlDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OracleConnection)
            mAdapter = New MySqlDataAdapter(selectCommandText, selectConnection.Connection)
        End Sub

        ''' <summary>Runs the select and fills (or adds) the DataSet table srcTable; returns the rows read.</summary>
        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return mAdapter.Fill(dataSet, srcTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mAdapter.Dispose()
        End Sub
    End Class

End Namespace
