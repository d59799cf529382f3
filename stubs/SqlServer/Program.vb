' SQL Server stand-in for LORVAVEX MINETRA: a console program that listens for TDS (the SQL Server
' wire protocol) on 127.0.0.1 and runs the T-SQL it receives on MariaDB. It starts its own mariadbd
' with its own data folder, or uses a MariaDB that is already running. See README.md for the settings.
Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Threading
Imports MySqlConnector

''' <summary>
''' Reads each setting from a "--name value" argument pair, else from a SQLSTANDIN_ environment
''' variable, else from the field's default. It then uses the given MariaDB connection string, or
''' else initialises a private mariadbd data folder and starts mariadbd on a Unix socket. After
''' Catalog.Initialize it accepts clients on a loopback TCP port and runs each one in a Session on
''' its own background thread. Process exit, Ctrl+C and SIGTERM all call StopMariaDb, which sends
''' SHUTDOWN and kills the process if that fails, but only when this program started mariadbd
''' itself.
''' </summary>
Public Module Program
    Public Port As Integer = 14330
    Public User As String = "sa"
    Public Password As String = "StandIn.2024"
    Public DataDir As String = "/tmp/sqlserver-standin"
    Public MariaDbConnection As String = Nothing
    Public ServerName As String = "STANDIN"
    Public Verbose As Boolean = False
    Private _mariadbd As Process

    ''' <summary>Reads --name value pairs, falling back to SQLSTANDIN_NAME environment variables.</summary>
    Private Function Setting(args As String(), name As String, fallback As String) As String
        For i = 0 To args.Length - 2
            If args(i).Equals("--" & name, StringComparison.OrdinalIgnoreCase) Then Return args(i + 1)
        Next
        Dim env = Environment.GetEnvironmentVariable("SQLSTANDIN_" & name.ToUpperInvariant().Replace("-", "_"))
        Return If(String.IsNullOrEmpty(env), fallback, env)
    End Function

    Function Main(args As String()) As Integer
        Port = CInt(Setting(args, "port", Port.ToString()))
        User = Setting(args, "user", User)
        Password = Setting(args, "password", Password)
        DataDir = Path.GetFullPath(Setting(args, "datadir", DataDir))
        MariaDbConnection = Setting(args, "mariadb", Nothing)
        Verbose = Setting(args, "verbose", "0") = "1" OrElse args.Contains("--verbose")

        If String.IsNullOrEmpty(MariaDbConnection) Then
            MariaDbConnection = StartMariaDb()
        End If
        Catalog.Initialize()

        Dim listener As New TcpListener(IPAddress.Loopback, Port)
        listener.Start()
        Console.WriteLine($"SQL Server stand-in listening on 127.0.0.1,{Port} (user {User}); MariaDB: {MariaDbConnection}")
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() StopMariaDb()
        AddHandler Console.CancelKeyPress, Sub(s, e)
                                               StopMariaDb()
                                           End Sub
        PosixSignalRegistration.Create(PosixSignal.SIGTERM, Sub(c)
                                                                 StopMariaDb()
                                                                 Environment.Exit(0)
                                                             End Sub)
        While True
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub()
                                    Try
                                        Using session As New Session(client)
                                            session.Run()
                                        End Using
                                    Catch ex As Exception
                                        If Verbose Then Console.WriteLine("session ended: " & ex.ToString())
                                    End Try
                                End Sub)
            t.IsBackground = True
            t.Start()
        End While
        Return 0
    End Function

    Public ReadOnly Property SocketPath As String
        Get
            Return Path.Combine(DataDir, "mariadb.sock")
        End Get
    End Property

    ''' <summary>Initialises the data folder if needed and starts mariadbd on a Unix socket only.</summary>
    Private Function StartMariaDb() As String
        Directory.CreateDirectory(DataDir)
        Dim dbDir = Path.Combine(DataDir, "db")
        Dim isRoot = Environment.UserName = "root"
        If Not Directory.Exists(Path.Combine(dbDir, "mysql")) Then
            Directory.CreateDirectory(dbDir)
            RunTool("mariadb-install-db", $"--no-defaults --datadir=""{dbDir}"" --auth-root-authentication-method=normal --skip-test-db" & If(isRoot, " --user=root", ""))
        End If
        Dim conn = $"Server={SocketPath};Protocol=Unix;User ID=root"
        If File.Exists(SocketPath) AndAlso CanConnect(conn) Then Return conn
        Dim psi As New ProcessStartInfo(FindTool("mariadbd"),
            $"--no-defaults --datadir=""{dbDir}"" --socket=""{SocketPath}"" --skip-networking --tmpdir=""{DataDir}"" --pid-file=""{Path.Combine(DataDir, "mariadbd.pid")}"" " &
            $"--log-error=""{Path.Combine(DataDir, "mariadbd.err")}"" --lower_case_table_names=1 --skip-grant-tables " &
            "--character-set-server=utf8mb4 --collation-server=utf8mb4_general_ci --innodb-buffer-pool-size=128M --max-connections=4000" &
            If(isRoot, " --user=root", ""))
        psi.UseShellExecute = False
        _mariadbd = Process.Start(psi)
        For i = 1 To 300
            If CanConnect(conn) Then Return conn
            If _mariadbd.HasExited Then Exit For
            Thread.Sleep(100)
        Next
        Throw New Exception("mariadbd did not start; see " & Path.Combine(DataDir, "mariadbd.err"))
    End Function

    Private Function CanConnect(conn As String) As Boolean
        Try
            Using c As New MySqlConnection(conn)
                c.Open()
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function FindTool(name As String) As String
        For Each d In {"/usr/sbin", "/usr/bin", "/usr/local/sbin", "/usr/local/bin"}
            If File.Exists(Path.Combine(d, name)) Then Return Path.Combine(d, name)
        Next
        Return name
    End Function

    Private Sub RunTool(name As String, arguments As String)
        Dim psi As New ProcessStartInfo(FindTool(name), arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Dim out = p.StandardOutput.ReadToEndAsync()
            Dim err = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception(name & " failed: " & err & out.Result)
        End Using
    End Sub

    Private Sub StopMariaDb()
        Dim p = Interlocked.Exchange(_mariadbd, Nothing)
        If p Is Nothing OrElse p.HasExited Then Return
        Try
            Using c As New MySqlConnection(MariaDbConnection)
                c.Open()
                Using cmd As New MySqlCommand("SHUTDOWN", c)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            p.WaitForExit(20000)
        Catch
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub
End Module
