' SQL Server stand-in: one client connection (login, batches, RPC calls, transactions).
Imports System.Net.Sockets
Imports MySqlConnector

Public Class TSqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Integer
    Public ReadOnly State As Integer
    Public Sub New(number As Integer, message As String, Optional severity As Integer = 16, Optional state As Integer = 1)
        MyBase.New(message)
        Me.Number = number : Me.Severity = severity : Me.State = state
    End Sub
End Class

Public Class Session
    Implements IDisposable

    Private ReadOnly _client As TcpClient
    Public ReadOnly Channel As TdsChannel
    Public ReadOnly W As TdsWriter
    Public Db As MySqlConnection
    Private _meta As MySqlConnection

    ''' <summary>A second MariaDB connection for catalog look-ups while Db is reading rows.</summary>
    Public ReadOnly Property Meta As MySqlConnection
        Get
            If _meta Is Nothing Then
                _meta = New MySqlConnection(Db.ConnectionString)
                _meta.Open()
                Catalog.PrepareConnection(_meta)
            End If
            Return _meta
        End Get
    End Property
    Public Database As String = "master"
    Public LoginDatabase As String = "master"
    Public LoginName As String = ""
    Public NoCount As Boolean
    Public FmtOnly As Boolean
    Public Browse As Boolean
    Public Identity As Object = DBNull.Value
    Public RowCount As Long
    Public TranCount As Integer
    Public TranDescriptor As Long
    Public LastError As Integer
    Public DateFormat As String = "mdy"
    Public HasTempTables As Boolean
    Public TryDepth As Integer
    Public BatchFailed As Boolean
    Public ReadOnly Spid As Integer
    Private Shared _nextSpid As Integer = 51
    Private Shared _nextDescriptor As Long = 1

    Public Sub New(client As TcpClient)
        _client = client
        Channel = New TdsChannel(client.GetStream())
        W = New TdsWriter(Channel.Out)
        Spid = Threading.Interlocked.Increment(_nextSpid)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Db?.Dispose()
            _meta?.Dispose()
        Catch
        End Try
        _client.Dispose()
    End Sub

    Public Sub Run()
        Do
            Dim type As Byte
            Dim msg = Channel.ReadMessage(type)
            If msg Is Nothing Then Exit Do
            If Channel.ResetRequested AndAlso type <> TdsChannel.PktLogin7 AndAlso type <> TdsChannel.PktPreLogin Then ResetConnection()
            Select Case type
                Case TdsChannel.PktPreLogin : PreLogin()
                Case TdsChannel.PktLogin7 : If Not Login(msg) Then Exit Do
                Case TdsChannel.PktSqlBatch : SqlBatch(msg)
                Case TdsChannel.PktRpc : Rpc(msg)
                Case TdsChannel.PktTransMgr : TransMgr(msg)
                Case TdsChannel.PktAttention
                    W.Done(&HFD, &H20, 0, 0)
                    Channel.EndMessage()
                Case Else
                    Exit Do
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Every pre-login gets the same fixed reply, which always states that encryption is not
    ''' supported, whatever the client asked. SQL Server negotiates TLS, so a client that requires
    ''' encryption cannot connect here.
    ''' </summary>
    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (NOT_SUP), INSTOPT, THREADID, MARS, terminator, then the data.
        Dim opts As Byte() = {0, 0, 26, 0, 6, 1, 0, 32, 0, 1, 2, 0, 33, 0, 1, 3, 0, 34, 0, 0, 4, 0, 34, 0, 1, &HFF}
        W.Bytes(opts)
        W.Bytes({15, 0, 7, &HD0, 0, 0})
        W.B(2) : W.B(0) : W.B(0)
        Channel.EndMessage()
    End Sub

    Private Function Login(msg As Byte()) As Boolean
        Dim r As New TdsReader(msg)
        Dim packetSize = BitConverter.ToInt32(msg, 8)
        Dim field = Function(at As Integer) As String
                        Dim off = BitConverter.ToUInt16(msg, at), len = BitConverter.ToUInt16(msg, at + 2)
                        Return Encoding.Unicode.GetString(msg, off, len * 2)
                    End Function
        Dim user = field(40)
        Dim pwOff = BitConverter.ToUInt16(msg, 44), pwLen = BitConverter.ToUInt16(msg, 46)
        Dim pw(pwLen * 2 - 1) As Byte
        For i = 0 To pw.Length - 1
            Dim b = msg(pwOff + i) Xor &HA5
            pw(i) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim password = Encoding.Unicode.GetString(pw)
        Dim database = field(68)
        If String.IsNullOrEmpty(database) Then database = "master"

        ' Only the one configured user name, in any case, with its exact password is accepted,
        ' where SQL Server checks its own logins.
        If Not String.Equals(user, Program.User, StringComparison.OrdinalIgnoreCase) OrElse password <> Program.Password Then
            W.Message(True, 18456, 1, 14, $"Login failed for user '{user}'.", "", 1)
            W.Done(&HFD, 2, 0, 0)
            Channel.EndMessage()
            Return False
        End If
        LoginName = user
        Try
            Db = New MySqlConnection(Program.MariaDbConnection & ";AllowUserVariables=True;ConvertZeroDateTime=True;Pooling=False;DefaultCommandTimeout=0;IgnoreCommandTransaction=True;AllowLoadLocalInfile=False;UseAffectedRows=False;TreatTinyAsBoolean=True;GuidFormat=Char36")
            Db.Open()
            Catalog.PrepareConnection(Db)
            Dim real = Catalog.DatabaseName(Db, database)
            If real Is Nothing Then
                W.Message(True, 4060, 1, 11, $"Cannot open database ""{database}"" requested by the login. The login failed.", "", 1)
                W.Done(&HFD, 2, 0, 0)
                Channel.EndMessage()
                Return False
            End If
            Db.ChangeDatabase(Catalog.MariaName(real))
            Me.Database = real
            LoginDatabase = real
        Catch ex As Exception
            W.Message(True, 4060, 1, 11, "The stand-in could not reach MariaDB: " & ex.Message, "", 1)
            W.Done(&HFD, 2, 0, 0)
            Channel.EndMessage()
            Return False
        End Try
        Dim size = Math.Max(512, Math.Min(32767, If(packetSize = 0, 4096, packetSize)))
        W.LoginAck()
        W.EnvChangeString(1, Me.Database, "master")
        W.EnvChangeBytes(7, TdsWriter.Collation, Array.Empty(Of Byte)())
        W.EnvChangeString(4, size.ToString(), "4096")
        W.Done(&HFD, 0, 0, 0)
        Channel.EndMessage()
        Channel.PacketSize = size
        Return True
    End Function

    ''' <summary>Writes an error token; the message keeps the client's SqlException informative.</summary>
    Public Sub WriteError(ex As Exception, procName As String, Optional text As String = Nothing)
        Dim e = Engine.ToTSqlError(ex)
        ' MariaDB names objects in lower case; the message takes the spelling of the statement text.
        Dim m = RegularExpressions.Regex.Match(e.Message, "'([^']+)'")
        If text IsNot Nothing AndAlso m.Success Then
            Dim at = text.IndexOf(m.Groups(1).Value, StringComparison.OrdinalIgnoreCase)
            If at >= 0 Then e = New TSqlError(e.Number, e.Message.Replace("'" & m.Groups(1).Value & "'", "'" & text.Substring(at, m.Groups(1).Value.Length) & "'"), e.Severity, e.State)
        End If
        LastError = e.Number
        If Program.Verbose Then Console.WriteLine($"[{Spid}] error {e.Number}: {e.Message}")
        W.Message(True, e.Number, e.State, e.Severity, e.Message, procName, 1)
    End Sub

    Private Sub SqlBatch(msg As Byte())
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        Dim text = Encoding.Unicode.GetString(msg, r.Pos, msg.Length - r.Pos)
        If Program.Verbose Then Console.WriteLine($"[{Spid}] batch: {text}")
        Dim failed = False
        BatchFailed = False : TryDepth = 0
        Try
            Dim eng As New Engine(Me, New Scope())
            eng.RunBatchText(text)
        Catch ex As Exception
            WriteError(ex, "", text)
            failed = True
        End Try
        W.Done(&HFD, If(failed OrElse BatchFailed, 2, 0) Or If(TranCount > 0, 4, 0), 0, 0)
        Channel.EndMessage()
    End Sub

    Private Sub Rpc(msg As Byte())
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        While Not r.AtEnd
            Dim nameLen = r.U16()
            Dim procName As String
            If nameLen = &HFFFF Then
                Dim id = r.U16()
                procName = Select_ProcId(id)
            Else
                procName = r.Chars(nameLen)
            End If
            r.U16() ' option flags
            Dim params As New List(Of RpcParam)
            While Not r.AtEnd AndAlso r.Data(r.Pos) <> &H80 AndAlso r.Data(r.Pos) <> &HFF AndAlso r.Data(r.Pos) <> &HFE
                Dim p As New RpcParam()
                p.Name = r.BVarChar()
                Dim status = r.B()
                p.IsOutput = (status And 1) = 1
                p.Value = r.TypedValue(p.Type)
                params.Add(p)
            End While
            If Program.Verbose Then Console.WriteLine($"[{Spid}] rpc {procName}: " & String.Join(", ", params.Select(Function(x) $"{x.Name}={x.Value}")))
            Dim doneStatus = 0
            BatchFailed = False : TryDepth = 0
            Try
                Dim eng As New Engine(Me, New Scope() With {.InProc = True})
                eng.RunRpc(procName, params)
            Catch ex As Exception
                    WriteError(ex, procName)
                doneStatus = 2
            End Try
            Dim more = Not r.AtEnd
            If more Then r.B()
            W.Done(&HFE, doneStatus Or If(BatchFailed, 2, 0) Or If(more, 1, 0) Or If(TranCount > 0, 4, 0), 0, 0)
        End While
        Channel.EndMessage()
    End Sub

    Private Shared Function Select_ProcId(id As Integer) As String
        Select Case id
            Case 10 : Return "sp_executesql"
            Case 11 : Return "sp_prepare"
            Case 12 : Return "sp_execute"
            Case 13 : Return "sp_prepexec"
            Case 15 : Return "sp_unprepare"
            Case Else : Return "sp_procid_" & id
        End Select
    End Function

    Private Sub TransMgr(msg As Byte())
        Dim r As New TdsReader(msg)
        r.SkipAllHeaders()
        Dim kind = r.U16()
        Try
            Select Case kind
                Case 5
                    Dim iso = r.B()
                    Dim level = Select_Isolation(iso)
                    If level IsNot Nothing Then Exec("SET TRANSACTION ISOLATION LEVEL " & level)
                    BeginTran()
                ' The name and the begin-new-transaction flag that a commit or rollback request
                ' can carry are not read. A rollback therefore always ends the whole transaction,
                ' where SQL Server can roll back to a named savepoint or begin the next
                ' transaction.
                Case 7 : CommitTran()
                Case 8 : RollbackTran()
                Case Else
                    ' A save request (a savepoint) lands here and fails with error 8509, where SQL
                    ' Server sets the savepoint.
                    Throw New TSqlError(8509, "This transaction request is not supported by the stand-in.")
            End Select
            W.Done(&HFD, If(TranCount > 0, 4, 0), 0, 0)
        Catch ex As Exception
            WriteError(ex, "")
            W.Done(&HFD, 2, 0, 0)
        End Try
        Channel.EndMessage()
    End Sub

    Private Shared Function Select_Isolation(iso As Integer) As String
        Select Case iso
            Case 1 : Return "READ UNCOMMITTED"
            Case 2 : Return "READ COMMITTED"
            Case 3 : Return "REPEATABLE READ"
            Case 4 : Return "SERIALIZABLE"
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>What sp_reset_connection does: back to the login's database and options, no open transaction or temp tables.</summary>
    Private Sub ResetConnection()
        Try
            ' This runs for either reset bit, so a reset that asks to keep the open transaction
            ' still rolls it back here, where SQL Server keeps it.
            If TranCount > 0 Then Exec("ROLLBACK")
            TranCount = 0 : TranDescriptor = 0
            NoCount = False : FmtOnly = False : Browse = False : DateFormat = "mdy"
            Identity = DBNull.Value : RowCount = 0 : LastError = 0
            If HasTempTables Then
                Db.Close()
                Db.Open()
                Catalog.PrepareConnection(Db)
                HasTempTables = False
            End If
            Db.ChangeDatabase(Catalog.MariaName(LoginDatabase))
            Database = LoginDatabase
        Catch ex As Exception
            If Program.Verbose Then Console.WriteLine($"[{Spid}] reset failed: {ex.Message}")
        End Try
    End Sub

    ''' <summary>SET options made inside a procedure or dynamic SQL end with it, as on SQL Server.</summary>
    Public Function SaveOptions() As (NoCount As Boolean, FmtOnly As Boolean, Browse As Boolean)
        Return (NoCount, FmtOnly, Browse)
    End Function

    Public Sub RestoreOptions(o As (NoCount As Boolean, FmtOnly As Boolean, Browse As Boolean))
        NoCount = o.NoCount : FmtOnly = o.FmtOnly : Browse = o.Browse
    End Sub

    Public Sub Exec(sql As String)
        Using cmd As New MySqlCommand(sql, Db)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub BeginTran()
        If TranCount = 0 Then
            Exec("START TRANSACTION")
            TranDescriptor = Threading.Interlocked.Increment(_nextDescriptor)
            W.EnvChangeBytes(8, BitConverter.GetBytes(TranDescriptor), Array.Empty(Of Byte)())
        End If
        TranCount += 1
    End Sub

    Public Sub CommitTran()
        If TranCount = 0 Then Throw New TSqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount -= 1
        If TranCount = 0 Then
            Exec("COMMIT")
            W.EnvChangeBytes(9, Array.Empty(Of Byte)(), BitConverter.GetBytes(TranDescriptor))
            TranDescriptor = 0
        End If
    End Sub

    Public Sub RollbackTran()
        If TranCount = 0 Then Throw New TSqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        TranCount = 0
        Exec("ROLLBACK")
        W.EnvChangeBytes(10, Array.Empty(Of Byte)(), BitConverter.GetBytes(TranDescriptor))
        TranDescriptor = 0
    End Sub

    ''' <summary>Switches the current database and tells the client (ENVCHANGE 1).</summary>
    Public Sub UseDatabase(name As String)
        Dim real = Catalog.DatabaseName(Db, name)
        If real Is Nothing Then Throw New TSqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.")
        Db.ChangeDatabase(Catalog.MariaName(real))
        Dim old = Database
        Database = real
        W.EnvChangeString(1, real, old)
        W.Message(False, 5701, 2, 0, $"Changed database context to '{real}'.", "", 1)
    End Sub
End Class

Public Class RpcParam
    Public Name As String
    Public IsOutput As Boolean
    Public Type As TdsType
    Public Value As Object
End Class
