Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports ProjectDAL = LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.CLS_Project
Imports ModGlobal = LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.ModGlobal

''' <summary>
''' A project's databases on the SQL Server stand-in (tests/run exports LORVAVEX_SQLSERVER*), made by the project's
''' own setup: Chk_Net CLS_Project creates the eBook, Pass, Welravia and DbMinetra databases from a CLS_ProjectInfo
''' and verifies the first three; the field catalogue (catalogos, shared by every project) and an empty licence
''' database are made from their scripts by the same data layer. [GLOBAL].CONFIG points at the project.
''' </summary>
Public Module ProjectDatabases
    Public ReadOnly Property Server As String = Setting("SQLSERVER")
    Public ReadOnly Property User As String = Setting("SQLSERVER_USER")
    Public ReadOnly Property Password As String = Setting("SQLSERVER_PASSWORD")

    Private Function Setting(Name As String) As String
        Dim Value As String = Environment.GetEnvironmentVariable("LORVAVEX_" & Name)
        If String.IsNullOrEmpty(Value) Then Throw New Exception("LORVAVEX_" & Name & " is not set: run the tests with bash tests/run")
        Return Value
    End Function

    ''' <summary>
    ''' New databases named after Prefix and a random suffix: Prefix_ebook_x, _pass_x, _welravia_x, _minetra_x and
    ''' _lic_x (the licence database, in the returned LicenseDatabase).
    ''' </summary>
    Public Function Prepare(Optional Prefix As String = "prj", Optional ByRef LicenseDatabase As String = Nothing) As CLS_ProjectInfo
        Dim Suffix As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim Info As New CLS_ProjectInfo With {
            .Id = 1, .ClientId = 1, .IdSerial = 1, .ConfigurationName = Prefix, .ProjectKey = Prefix, .Exe_Version = "1.0",
            .EbookServer = Server, .EbookUser = User, .EbookPassword = Password, .EbookDatabase = Prefix & "_ebook_" & Suffix,
            .PasswordServer = Server, .PasswordUser = User, .PasswordPassword = Password, .PasswordDatabase = Prefix & "_pass_" & Suffix,
            .WelraviaServer = Server, .WelraviaUser = User, .WelraviaPassword = Password, .WelraviaDatabase = Prefix & "_welravia_" & Suffix,
            .MinetraServer = Server, .MinetraUser = User, .MinetraPassword = Password, .MinetraDatabase = Prefix & "_minetra_" & Suffix}

        Dim Project As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Project.CreateEbookDatabase(Info)
        Project.CreatePassDatabase(Info)
        Project.CreateWelraviaDatabase(Info)
        Project.CreateDbMinetraDatabase(Info)
        Project.VerifyEbookDatabaseSchema(Info)
        Project.VerifyPasswordsDatabaseSchema(Info)
        Project.VerifyWelraviaDatabaseSchema(Info)

        Dim Dal As New ProjectDAL
        If Not DatabaseExists("catalogos") Then Dal.CreateProjectDatabase(Server, "catalogos", User, Password, ModGlobal.CatalogosCreateDatabaseScript)
        LicenseDatabase = Prefix & "_lic_" & Suffix
        Dal.CreateProjectDatabase(Server, LicenseDatabase, User, Password, ModGlobal.LicenseCreateDatabaseScript)

        [GLOBAL].CONFIG = Project.GetConnectionStringsObject(Info)
        ' No DbMinetra server in CONFIG_CORP: users, groups and positions stay in the Pass database.
        [GLOBAL].CONFIG_CORP = New CLS_ConfigCorp()
        Return Info
    End Function

    Public Function DatabaseExists(Name As String) As Boolean
        Using cn As New SqlConnection(LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, Password, "master"))
            cn.Open()
            Using cmd As New SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = @name", cn)
                cmd.Parameters.AddWithValue("@name", Name)
                Return CInt(cmd.ExecuteScalar()) > 0
            End Using
        End Using
    End Function
End Module
