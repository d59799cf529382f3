Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.EVRERA.Data
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' EVRERA's SQL helpers against the SQL Server stand-in that .ci/servers starts (LORVAVEX_SQLSERVER,
''' LORVAVEX_SQLSERVER_USER, LORVAVEX_SQLSERVER_PASSWORD). Each test works in a database of its own.
''' </summary>
Public Class SqlHelperTests
    Implements IDisposable

    ''' <summary>
    ''' Each connection setting is read from the environment when a test instance is built, so an
    ''' unset variable leaves the field Nothing. Every connection string in this class is built from
    ''' these three fields.
    ''' </summary>
    Private ReadOnly Server As String = Environment.GetEnvironmentVariable("LORVAVEX_SQLSERVER")
    Private ReadOnly User As String = Environment.GetEnvironmentVariable("LORVAVEX_SQLSERVER_USER")
    Private ReadOnly Password As String = Environment.GetEnvironmentVariable("LORVAVEX_SQLSERVER_PASSWORD")
    ''' <summary>
    ''' The name is "Prueba_" plus the first 12 of the 32 digits of a GUID formatted with "N", so it
    ''' is 19 characters long and differs for each instance.
    ''' </summary>
    Private ReadOnly Database As String = "Prueba_" & Guid.NewGuid().ToString("N").Substring(0, 12)
    Private ReadOnly Cs As String

    ''' <summary>
    ''' The database must be created through master first, because Cs names a database that does not
    ''' exist yet; only after that can the table be built through Cs.
    ''' </summary>
    Public Sub New()
        Cs = SqlHelper.BuildSQLConnectionString(Server, User, Password, Database)
        Using conn As New SqlConnection(SqlHelper.BuildSQLConnectionString(Server, User, Password, "master"))
            conn.Open()
            Using cmd As New SqlCommand("CREATE DATABASE [" & Database & "]", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        ' This seeds Ana as Id 1 with a balance of 10.5 and Luis as Id 2 with a NULL balance.
        ' Later tests rely on these ids, on the row count of 2 and on the NULL.
        SqlHelper.ExecuteNonQuery("CREATE TABLE Clientes (Id int IDENTITY(1,1) PRIMARY KEY, Nombre nvarchar(50) NOT NULL, Saldo decimal(10,2) NULL); " &
                                  "INSERT INTO Clientes (Nombre, Saldo) VALUES (N'Ana', 10.5), (N'Luis', NULL)", Cs)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections to the test database stay open after use and would keep DROP DATABASE
        ' from running, so the pools are cleared first.
        SqlConnection.ClearAllPools()
        Using conn As New SqlConnection(SqlHelper.BuildSQLConnectionString(Server, User, Password, "master"))
            conn.Open()
            ' The DB_ID guard turns the drop into a no-op when the database is already gone.
            Using cmd As New SqlCommand("IF DB_ID('" & Database & "') IS NOT NULL DROP DATABASE [" & Database & "]", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExecuteDatatableReturnsTheRowsWithTheirTypes()
        Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT Id, Nombre, Saldo FROM Clientes ORDER BY Id", Cs)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("Ana", dt.Rows(0)("Nombre"))
        ' CDec unwraps the boxed decimal(10,2) value so that it can be compared with 10.5D.
        Assert.Equal(10.5D, CDec(dt.Rows(0)("Saldo")))
        Assert.Equal(DBNull.Value, dt.Rows(1)("Saldo"))
        Assert.Equal(GetType(Integer), dt.Columns("Id").DataType)
        ' A failing query gives its connection back: with a pool of one, the next query still gets it.
        Dim One As String = Cs & "Max Pool Size=1;Connect Timeout=5;"
        ' Assert.Throws matches the exact type, so the helper must raise a plain Exception rather
        ' than a SqlException.
        Assert.Throws(Of Exception)(Function() SqlHelper.ExecuteDatatable("SELECT Id FROM NoExiste", One))
        ' Connect Timeout=5 bounds the wait for the single pooled connection. If the failed query
        ' had kept that connection, this call would fail after about 5 seconds instead of hanging.
        Assert.Equal(2, SqlHelper.ExecuteDatatable("SELECT Id FROM Clientes", One).Rows.Count)
    End Sub

    <Fact>
    Public Sub ExecuteNonQueryReturnsTheRowsAffected()
        ' The UPDATE has no WHERE clause, so it touches both seeded rows and the expected count is
        ' 2.
        Assert.Equal(2, SqlHelper.ExecuteNonQuery("UPDATE Clientes SET Saldo = 0", Cs))
        Dim ex = Assert.Throws(Of Exception)(Function() SqlHelper.ExecuteNonQuery("UPDATE NoExiste SET x = 1", Cs))
        Assert.Contains("NoExiste", ex.Message, StringComparison.OrdinalIgnoreCase)
    End Sub

    <Fact>
    Public Sub ExecuteScalarReturnsTheFirstValueOrNothing()
        Assert.Equal(2, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Clientes", Cs)))
        ' No row has Id 99, and an empty result comes back as Nothing rather than DBNull.Value.
        Assert.Null(SqlHelper.ExecuteScalar("SELECT Nombre FROM Clientes WHERE Id = 99", Cs))
    End Sub

    <Fact>
    Public Sub StoredProcedureTakesParametersAndFillsOutputs()
        ' The procedure inserts a row, writes the new row count to @Total as text and returns the
        ' new identity as a one-row result. SET NOCOUNT ON keeps the INSERT's row-count message
        ' out of what is returned.
        SqlHelper.ExecuteNonQuery("CREATE PROCEDURE dbo.usp_Cliente_Alta @Nombre nvarchar(50), @Saldo decimal(10,2), @Total nvarchar(20) OUTPUT AS " &
                                  "BEGIN SET NOCOUNT ON; INSERT INTO Clientes (Nombre, Saldo) VALUES (@Nombre, @Saldo); " &
                                  "SELECT @Total = CAST(COUNT(*) AS nvarchar(20)) FROM Clientes; SELECT SCOPE_IDENTITY() AS NuevoId END", Cs)
        ' Output parameters go in a Hashtable keyed by parameter name, and the helper is expected
        ' to write each value back under the same key.
        Dim outputs As New Hashtable From {{"@Total", Nothing}}
        ' Trace: the two seeded rows plus Eva make 3 rows, so the new identity is 3 and @Total
        ' reads "3".
        Dim id = SqlHelper.ExecuteStoredProcedure("usp_Cliente_Alta", New Hashtable From {{"@Nombre", "Eva"}, {"@Saldo", 3.25D}}, outputs, Cs, 30)
        Assert.Equal(3, CInt(id))
        Assert.Equal("3", outputs("@Total"))
        ' Here @Total travels with the ordinary inputs as an empty string. Mia becomes the fourth
        ' row, so NuevoId is 4.
        Dim dt = SqlHelper.GetTableFromStoredProcedure("usp_Cliente_Alta", New Hashtable From {{"@Nombre", "Mia"}, {"@Saldo", 1D}, {"@Total", ""}}, Cs)
        Assert.Equal(4, CInt(dt.Rows(0)("NuevoId")))
    End Sub

    <Fact>
    Public Sub TableExistsTellsExistingFromMissingTables()
        Assert.True(SqlHelper.TableExists("Clientes", Cs))
        Assert.False(SqlHelper.TableExists("Proveedores", Cs))
    End Sub

    ''' <summary>
    ''' A typed row from NewRow describes one column, and it counts only once it is added to Rows.
    ''' </summary>
    Private Shared Sub AddField(schema As GeneralTables.DatabaseSchemaDataTable, name As String, type As String, allowNull As Boolean)
        Dim row = CType(schema.NewRow(), GeneralTables.DatabaseSchemaRow)
        row.FieldName = name : row.SQLTypeName = type : row.AllowNull = allowNull
        schema.Rows.Add(row)
    End Sub

    <Fact>
    Public Sub CreateTableBuildsTheTableOfTheSchemaAndRunsItsScripts()
        Dim schema As New GeneralTables.DatabaseSchemaDataTable()
        schema.TableName = "Productos"
        AddField(schema, "Codigo", "nvarchar(20)", False)
        AddField(schema, "Precio", "money", True)
        ' This row sets only InitializeQuery, so it carries a script rather than a column. The
        ' column check below expects exactly Codigo and Precio, and the final assertion expects
        ' the insert to have run.
        Dim script = CType(schema.NewRow(), GeneralTables.DatabaseSchemaRow)
        script.InitializeQuery = "INSERT INTO Productos (Codigo, Precio) VALUES ('P1', 9.99);"
        schema.Rows.Add(script)

        Assert.True(SqlHelper.CreateTable(schema, Cs))
        Dim dt = SqlHelper.GetTableWithNoData("Productos", Cs)
        Assert.Equal({"Codigo", "Precio"}, dt.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.False(dt.Columns("Codigo").AllowDBNull)
        ' For nvarchar(20), MaxLength reports 20 characters.
        Assert.Equal(20, dt.Columns("Codigo").MaxLength)
        Assert.Equal("P1", SqlHelper.ExecuteScalar("SELECT Codigo FROM Productos", Cs))
    End Sub

    <Fact>
    Public Sub CreateDatabaseAndDropDatabase()
        Dim name = Database & "_b"
        Assert.True(SqlHelper.CreateDatabase(Server, User, Password, name))
        Assert.True(SqlHelper.VerifyDatabaseConnection(Server, User, Password, name))
        Assert.False(SqlHelper.VerifyDatabaseConnection(SqlHelper.BuildSQLConnectionString(Server, User, "Clave{1}", name), 5))
        ' VerifyDatabaseConnection leaves pooled connections to the new database, and these would
        ' block the drop.
        SqlConnection.ClearAllPools()
        Assert.True(SqlHelper.DropDatabase(Server, User, Password, name))
        ' After the drop, the same check with the correct credentials must report failure.
        Assert.False(SqlHelper.VerifyDatabaseConnection(SqlHelper.BuildSQLConnectionString(Server, User, Password, name)))
    End Sub

    <Fact>
    Public Sub BackupDatabaseAndRestoreItUnderAnotherName()
        ' BACKUP writes to the server's file system while File.Exists checks locally, so the
        ' server must see this same temp folder.
        Dim folder = Path.Combine(Path.GetTempPath(), "sqlbak-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim bak = Path.Combine(folder, Database & ".bak")
        Dim master = SqlHelper.BuildSQLConnectionString(Server, User, Password, "master")
        Dim restored = Database & "_r"
        Try
            Assert.True(SqlHelper.BackupDatabase(Database, bak, Cs))
            Assert.True(File.Exists(bak))
            Assert.Equal(1, SqlHelper.InfoBackUpToRestore(bak, master).Rows.Count)
            ' RESTORE FILELISTONLY lists the data and log files held in the backup, and this list
            ' is handed to RestoreDatabase together with the target folder.
            Dim files = SqlHelper.ExecuteDatatable("RESTORE FILELISTONLY FROM DISK = N'" & bak & "'", master)
            Assert.True(SqlHelper.RestoreDatabase(restored, bak, folder, files, master))
            Dim copy = SqlHelper.BuildSQLConnectionString(Server, User, Password, restored)
            ' Finding Luis at Id 2 shows that the seeded rows came through the backup and the
            ' restore.
            Assert.Equal("Luis", SqlHelper.ExecuteScalar("SELECT Nombre FROM Clientes WHERE Id = 2", copy))
        Finally
            ' The Finally block runs even when an assertion fails, so the restored copy and the
            ' folder are removed each time.
            SqlConnection.ClearAllPools()
            SqlHelper.ExecuteNonQuery("IF DB_ID('" & restored & "') IS NOT NULL DROP DATABASE [" & restored & "]", master)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub CommandWithTransactionCommits()
        Using tx As New CLS_SqlCommandWithTransaction(Cs)
            Assert.Equal(1, tx.ExecuteNonQuery("INSERT INTO Clientes (Nombre) VALUES (N'Tx')"))
            tx.CommitTransaction()
        End Using
        ' A separate connection sees the row only because it was committed before the Using block
        ' ended.
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Clientes WHERE Nombre = N'Tx'", Cs)))
    End Sub

    <Fact>
    Public Sub CommandWithTransactionRollsBack()
        Using tx As New CLS_SqlCommandWithTransaction(Cs)
            tx.ExecuteNonQuery("DELETE FROM Clientes")
            ' The DELETE is visible to reads made through the same transaction.
            Assert.Equal(0, tx.ExecuteDatable("SELECT Id FROM Clientes").Rows.Count)
            Assert.Equal(0, CInt(tx.ExecuteScalar("SELECT COUNT(*) FROM Clientes")))
            tx.RollBackTransaction()
        End Using
        ' After the rollback, both seeded rows are back.
        Assert.Equal(2, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Clientes", Cs)))
    End Sub
End Class
