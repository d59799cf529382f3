Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

''' <summary>
''' The jobs of the non-eBook parts of CoreFoundation (ABCP, CHK_NET licence client and projects, Common,
''' Welravia, CRM) that run without a database server.
''' </summary>
Public Class CoreOtherTests

    <Fact>
    Public Sub LicenceClientWithNoServiceAnsweringSelectsNoneAndRefusesNewProjects()
        ' The service URLs are settings that point at this machine.
        Using Service As New MinetraLicenseService.Service, MxService As New MinetraMxLicenseService.Service
            Assert.Equal("127.0.0.1", New Uri(Service.Url).Host)
            Assert.Equal("127.0.0.1", New Uri(MxService.Url).Host)
        End Using
        Dim Proxy As New CLS_LicenseServiceProxy
        Assert.Equal(CLS_LicenseServiceProxy.eActiveService.Ninguno, Proxy.LicenseServiceActive())
        Assert.False(Proxy.CanCreateNewProject("SERIE"))
        Assert.Null(Proxy.GetProject(1))
    End Sub

    <Fact>
    Public Sub LicenceValidationRefusesAMissingOrBlockedLicence()
        Dim Proxy As New CLS_LicenseServiceProxy
        Assert.Equal("NO HAY LICENCIA", Assert.Throws(Of Exception)(Function() Proxy.ValidateLicense(Nothing)).Message)
        Dim Blocked As New CLS_LicenseInfo With {.SerialKey = "SERIE", .Status = CLS_LicenseInfo.eStatus.Bloqueada}
        Assert.Equal("LICENCIA BLOQUEADA", Assert.Throws(Of Exception)(Function() Proxy.ValidateLicense(Blocked)).Message)
    End Sub

    <Fact>
    Public Sub ProjectFromTheLicenceServiceKeepsItsWelraviaDatabase()
        Dim Remote As New MinetraLicenseService.CLS_ProjectInfo With {
            .Id = 7, .LicenseId = 3, .SerialKey = "SERIE", .ProjectCode = "P01", .ProductVersion = "5.1",
            .WelraviaServer = "127.0.0.1", .WelraviaDatabsase = "Welravia_P01", .EbookDatabase = "eBook_P01"}
        Dim Project As CLS_ProjectInfo = New CLS_LicenseServiceProxy().GetProject(CObj(Remote))
        Assert.Equal("Welravia_P01", Project.WelraviaDatabase)
        Assert.Equal("eBook_P01", Project.EbookDatabase)
        Assert.Equal(3, Project.IdSerial)
        Assert.Equal("P01", Project.ProjectKey)
        Assert.Equal("SERIE", Project.LicenseSerial)
    End Sub

    <Fact>
    Public Sub MessageRulesRefuseAMissingDestinationAndRepairAnInvertedFlag()
        Dim Messages As New ABCP.BusinessLayer.CLS_Message
        Dim NoDestination As New CLS_MessageInfo With {.MessageType = CLS_MessageInfo.eMessageType.Flag, .Message = "x", .SenderId = 1, .SenderName = "A"}
        Assert.Throws(Of Exception)(Function() Messages.ConfigurationIsValid(NoDestination))
        Dim Flag As New CLS_MessageInfo With {.MessageType = CLS_MessageInfo.eMessageType.Flag, .DestinationId = 2, .Message = "Junta",
                                              .SenderId = 1, .SenderName = "A", .InitialDate = #2024-05-10 10:00:00#, .FinalDate = #2024-05-10 09:00:00#}
        Assert.True(Messages.ConfigurationIsValid(Flag))
        Assert.Equal(#2024-05-10 10:30:00#, Flag.FinalDate)
    End Sub

    <Fact>
    Public Sub EnvironmentVariablesReadTheLoggedUser()
        Dim Previous = [GLOBAL].gUsuario
        Try
            [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "jperez", .Iniciales = "JP", .Nombre = "Juan Pérez"}
            Assert.Equal("jperez", Common.EntityObjects.CLS_EnvironmentVariables.GetEnvironmentVariableValue(Common.EntityObjects.CLS_EnvironmentVariables.eVariable.Usuario))
            Assert.Equal("JP", Common.EntityObjects.CLS_EnvironmentVariables.GetEnvironmentVariableValue(Common.EntityObjects.CLS_EnvironmentVariables.eVariable.InicialesDelUsuario))
        Finally
            [GLOBAL].gUsuario = Previous
        End Try
    End Sub

    <Fact>
    Public Sub SatelliteRowIsDecryptedAndATrialWithoutExpiryLastsOneMonth()
        Dim Table As New DataTable
        For Each Name As String In {"ProgramCode", "SerialKey", "CreationDate", "IsActive", "ExpirationDate"}
            Table.Columns.Add(Name, If(Name = "CreationDate", GetType(Date), If(Name = "IsActive", GetType(Boolean), GetType(String))))
        Next
        Table.Rows.Add("NOM", CLS_Encryption.Encrypt("ABC-123"), #2024-01-31#, True, String.Empty)
        Dim Satellite As CLS_SatelliteInfo = New CHK_NET.DataLayer.CLS_SatelliteDAL().GetSatellite(Table.Rows(0))
        Assert.Equal("ABC-123", Satellite.SerialKey)
        Assert.Equal(#2024-02-29#, Satellite.ExpirationDate)
        Assert.Null(Satellite.Version)
    End Sub

    <Fact>
    Public Sub ProjectConfigurationTakesEachDatabaseOfTheProject()
        Dim Previous = [GLOBAL].gUsuario
        Try
            [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "alopez"}
            Dim Project As New CLS_ProjectInfo With {.Id = 7, .ProjectKey = "P07", .ConfigurationName = "Hotel Centro", .IdSerial = 3, .LicenseSerial = "SERIE",
                .EbookServer = "127.0.0.1", .EbookUser = "sa", .EbookPassword = "x", .EbookDatabase = "eBook_P07",
                .PasswordServer = "127.0.0.1", .PasswordUser = "sa", .PasswordPassword = "x", .PasswordDatabase = "Pass_P07",
                .WelraviaServer = "127.0.0.1", .WelraviaUser = "sa", .WelraviaPassword = "x", .WelraviaDatabase = "Welravia_P07"}
            Dim Config As CLS_Config99 = New Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project)
            Assert.Equal("eBook_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_BOOK).InitialCatalog)
            Assert.Equal("Pass_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_PASS).InitialCatalog)
            Assert.Equal("Welravia_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_SIST).InitialCatalog)
            Assert.Equal("7", Config.ProjectCode)
            Assert.Equal("3", Config.LicenseCode)
        Finally
            [GLOBAL].gUsuario = Previous
        End Try
    End Sub

End Class

''' <summary>
''' The database jobs of the same parts, each against a database of its own on the SQL Server stand-in
''' (.ci/servers starts it; tests/run exports LORVAVEX_SQLSERVER*). The tables are the ones the data
''' layers read and write.
''' </summary>
Public Class CoreOtherDatabaseTests

    Private Shared Function Setting(name As String) As String
        Dim value As String = Environment.GetEnvironmentVariable("LORVAVEX_" & name)
        If String.IsNullOrEmpty(value) Then Throw New Exception("LORVAVEX_" & name & " is not set: run the tests with bash tests/run")
        Return value
    End Function

    ''' <summary>
    ''' Creates a database with the given tables and returns its connection string.
    ''' </summary>
    Private Shared Function NewDatabase(ParamArray Scripts As String()) As String
        Dim Server As New SqlClient.SqlConnectionStringBuilder With {
            .DataSource = Setting("SQLSERVER"), .UserID = Setting("SQLSERVER_USER"), .Password = Setting("SQLSERVER_PASSWORD"), .InitialCatalog = "master"}
        Dim Name As String = "CoreOther" & Guid.NewGuid().ToString("N").Substring(0, 12)
        DataAccess.SqlHelper.ExecuteNonQuery("CREATE DATABASE " & Name, Server.ConnectionString)
        Server.InitialCatalog = Name
        For Each Script As String In Scripts
            DataAccess.SqlHelper.ExecuteNonQuery(Script, Server.ConnectionString)
        Next
        Return Server.ConnectionString
    End Function

    Private Shared Function WithConfig(ConnectionString As String) As IDisposable
        Dim Previous = [GLOBAL].CONFIG
        [GLOBAL].CONFIG = New CLS_Config99 With {.SystemConnectionString = ConnectionString, .PassConnectionString = ConnectionString, .WelraviaConnectionString = ConnectionString}
        Return New Restore(Sub() [GLOBAL].CONFIG = Previous)
    End Function

    Private Class Restore
        Implements IDisposable
        Private ReadOnly Action As Action
        Public Sub New(Action As Action)
            Me.Action = Action
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            Action()
        End Sub
    End Class

    <Fact>
    Public Sub AuditLogEntryIsStoredAndFoundByTypeAndDate()
        Dim Db As String = NewDatabase("CREATE TABLE Bitacora (Id INT IDENTITY(1,1) PRIMARY KEY, UserId INT NULL, CreationDate DATETIME NULL, CreationHour NVARCHAR(10) NULL, LogType INT NULL, [Message] NVARCHAR(MAX) NULL, Station NVARCHAR(100) NULL)")
        Using WithConfig(Db)
            Dim Log As New Welravia.BusinessLayer.CLS_Bitacora
            Dim Id As Integer = Log.PushBitacora(7, Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup, "Respaldo de O'Brien", "EQUIPO1")
            Assert.True(Id > 0)
            Assert.True(Log.ExisteEnBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup))
            Assert.False(Log.ExisteEnBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Login))
            Dim Found = Log.GetBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup, "Brien")
            Assert.Equal(1, Found.Count)
            Assert.Equal(7, Found(0).UserId)
            Assert.Equal("Respaldo de O'Brien", Found(0).Message)
            Assert.Equal(Today, Found(0).CreationDate.Date)
        End Using
    End Sub

    <Fact>
    Public Sub MenuForAGroupHoldsOnlyThePermittedEntries()
        Dim Db As String = NewDatabase(
            "CREATE TABLE NIVMEN00 (id INT PRIMARY KEY, MENPAD INT NULL, NIVCOD NVARCHAR(50) NULL, MENDES NVARCHAR(200) NULL, MENSHR NVARCHAR(200) NULL, MENSHT NVARCHAR(50) NULL, MENACT INT NULL, PRGSYS INT NULL, PRGMEN INT NULL, PRGTYP INT NULL, VRA_ONLN INT NULL, PRGSHT NVARCHAR(100) NULL, PRG_MEN INT NULL, PRGFIL INT NULL, ACTCHI INT NULL, INACTI INT NULL)",
            "CREATE TABLE opcfil00 (id INT IDENTITY(1,1) PRIMARY KEY, menid INT NOT NULL)",
            "CREATE TABLE NIVMEN19 (nms_initials NVARCHAR(20) NOT NULL, nms_item INT NOT NULL, Permition BIT NULL)",
            "CREATE TABLE NIVMEN20 (nms_positioncode NVARCHAR(50) NOT NULL, nms_item INT NOT NULL, Permition BIT NULL)",
            "CREATE TABLE NIVMEN21 (nms_groupcode NVARCHAR(50) NOT NULL, nms_item INT NOT NULL, Permition BIT NULL)",
            "CREATE VIEW VW_UserMenuPermitions AS " &
            "SELECT p.nms_initials, CAST(NULL AS NVARCHAR(50)) AS nms_positioncode, CAST(NULL AS NVARCHAR(50)) AS nms_groupcode, n.id AS OPTIONCODE, n.MENPAD AS ID_ITEM_FATHER, c.id AS ID_ITEM_CHILD FROM NIVMEN19 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id WHERE p.Permition = 1 " &
            "UNION ALL SELECT NULL, p.nms_positioncode, NULL, n.id, n.MENPAD, c.id FROM NIVMEN20 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id WHERE p.Permition = 1 " &
            "UNION ALL SELECT NULL, NULL, p.nms_groupcode, n.id, n.MENPAD, c.id FROM NIVMEN21 p INNER JOIN NIVMEN00 n ON n.id = p.nms_item LEFT JOIN NIVMEN00 c ON c.MENPAD = n.id WHERE p.Permition = 1",
            "INSERT INTO NIVMEN00 (id, MENPAD, NIVCOD, MENDES, MENSHT, PRGTYP, PRGSHT) VALUES (1, 0, 'A01', 'CRM', 'CRM', 1, 'CRM'), (2, 1, 'A0101', 'Clientes', 'CLI', 1, 'CRM'), " &
            "(3, 0, 'A02', 'Nómina', 'NOM', 1, 'NOM'), (4, 3, 'A0201', 'Empleados', 'EMP', 1, 'NOM')",
            "INSERT INTO opcfil00 (menid) VALUES (2), (4)",
            "INSERT INTO NIVMEN21 (nms_groupcode, nms_item, Permition) VALUES ('VENTAS', 1, 1), ('VENTAS', 3, 0)")
        Dim Menu As New Welravia.BusinessLayer.CLS_MENU With {.ConnectionString = Db}
        Dim ForGroup As DataTable = Menu.GetMenuForUser(String.Empty, String.Empty, "VENTAS")
        Assert.Equal({1}, ForGroup.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))).ToArray())
        Assert.Equal(0, Menu.GetMenuForUser(String.Empty, String.Empty, "COMPRAS").Rows.Count)
    End Sub

    <Fact>
    Public Sub SuperUserIsCreatedOnceAndReadBackWithItsPassword()
        Dim Db As String = NewDatabase(
            "CREATE TABLE super_user (id INT IDENTITY(1,1) PRIMARY KEY, initials NVARCHAR(20) NOT NULL, name NVARCHAR(100) NULL, login NVARCHAR(50) NULL, password NVARCHAR(100) NULL, position_id INT NULL, level INT NULL, initial_day SMALLINT NULL, final_day SMALLINT NULL, initial_hour DATETIME NULL, final_hour DATETIME NULL, days NVARCHAR(50) NULL, email NVARCHAR(100) NULL, code NVARCHAR(50) NULL, chief_id INT NULL, use_mail INT NULL, telefono NVARCHAR(50) NULL, status CHAR(1) NULL, license_serial NVARCHAR(50) NULL)",
            "CREATE TABLE ABCP_RelGroupUser (Id INT IDENTITY(1,1) PRIMARY KEY, CreateDate DATETIME NULL, CreateUser INT NULL, GroupId INT NULL, Status INT NULL, UserId INT NULL, License NVARCHAR(50) NULL)")
        Dim Users As New ABCP.BusinessLayer.CLS_SuperUser(Db)
        Dim Id As Integer = Users.CreateSuperUser("Ana López", "ALO", "ana@minetra.local", "5550101", "alopez", "Clave#1", "SERIE-01")
        Assert.True(Id > 0)
        Dim User As CLS_SuperUserInfo = Users.GetUser("ALO")
        Assert.Equal(Id, User.Id)
        Assert.Equal("alopez", User.Login)
        Assert.Equal("Clave#1", User.Password)
        Assert.Equal(1, Users.FindBy(New CLS_SuperUserInfo With {.Login = "alopez", .Password = "Clave#1"}).Count)
        Assert.Null(Users.FindBy(New CLS_SuperUserInfo With {.Login = "alopez", .Password = "otra"}))
        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM ABCP_RelGroupUser WHERE UserId = " & Id & " AND License = 'SERIE-01'", Db)))
    End Sub

    <Fact>
    Public Sub LocalLicenceIsStoredEncryptedAndReadBack()
        Dim Columns As String = String.Join(", ", {"LICNID", "PROJID", "CLNID", "CLTYPE", "XPRDT", "LSTVRFDT", "ISLIBRARY", "LICCD", "LICSTA", "LICTYP", "MXPJT", "MXUSRS", "PDTCN", "PRJNM"}.Select(Function(c) c & " NVARCHAR(MAX) NULL"))
        Dim Db As String = NewDatabase("CREATE TABLE PROCNASALOCALLICENSE (" & Columns & ")")
        Using WithConfig(Db)
            Dim Store As New Chk_Net.BusinessLayer.CLS_LocalLicense
            Dim Licence As New CLS_LocalLicenseInfo With {
                .LicenseId = 12, .ClientId = 4, .ClientType = CLS_ClientInfo.eClientType.Reseller, .ProjectId = 3, .ProjectName = "Hotel Centro",
                .ExpirationDate = #2027-06-30 23:59:00#, .LastVerification = #2026-12-01 08:15:00#, .MaxProjects = 5, .MaxUsers = 20,
                .LicenseStatus = CLS_LicenseInfo.eStatus.Active, .LicenseType = CLS_LicenseInfo.eType.Definitive, .LicenseCode = "LIC-12", .IsLibrary = True, .ProductVersion = "5.1.0.31"}
            Assert.Equal(3, Store.Save(Licence))
            Assert.Equal(3, Store.Save(Licence))
            Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM PROCNASALOCALLICENSE", Db)))
            Assert.Equal(0, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM PROCNASALOCALLICENSE WHERE PRJNM = 'Hotel Centro'", Db)))
            Dim Read As CLS_LocalLicenseInfo = Store.GetEntityObject()
            Assert.Equal(12, Read.LicenseId)
            Assert.Equal(CLS_ClientInfo.eClientType.Reseller, Read.ClientType)
            Assert.Equal("Hotel Centro", Read.ProjectName)
            Assert.Equal(#2027-06-30 23:59:00#, Read.ExpirationDate)
            Assert.Equal(#2026-12-01 08:15:00#, Read.LastVerification)
            Assert.Equal(20, Read.MaxUsers)
            Assert.Equal(CLS_LicenseInfo.eType.Definitive, Read.LicenseType)
            Assert.True(Read.IsLibrary)
        End Using
    End Sub

    <Fact>
    Public Sub ProductVersionIsWrittenOnceAndKeptUpToDate()
        Dim Db As String = NewDatabase("CREATE TABLE WELRAVIA_PRODUCT (Id INT IDENTITY(1,1) PRIMARY KEY, WelraviaVersion NVARCHAR(50) NULL)")
        Using WithConfig(Db)
            Dim Product As New Welravia.BusinessLayer.CLS_ProductInfo
            Product.Save()
            Product.Save()
            Dim Table As DataTable = DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM WELRAVIA_PRODUCT", Db)
            Assert.Equal(1, Table.Rows.Count)
            Assert.Equal(Welravia.EntityObjects.CLS_ProductInfo.ProductVersion, Product.GetEntityObject().WelraviaVersion)
        End Using
    End Sub

    <Fact>
    Public Sub ModuleVariableIsSavedFoundAndDeleted()
        Dim Db As String = NewDatabase("CREATE TABLE NOMINA65 (ModuleName NVARCHAR(100) NOT NULL, VariableName NVARCHAR(100) NOT NULL, Description NVARCHAR(500) NULL, Type NVARCHAR(50) NULL, CreateDate DATETIME NULL, Mode NVARCHAR(50) NULL)")
        Using WithConfig(Db)
            Dim Variables As New Welravia.BusinessLayer.CLS_ModuleVariablesBAL With {.ConnectionString = Db}
            Dim Variable As New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA", .VariableName = "DIAS_AGUINALDO", .Description = "Días de aguinaldo d'ley", .Type = "Entero", .Mode = "S", .CreateDate = Today}
            Variables.Insert(Variable)
            Dim Found = Variables.findBy(New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA"})
            Assert.Equal(1, Found.Length)
            Assert.Equal("DIAS_AGUINALDO", Found(0).VariableName)
            Assert.Equal("Días de aguinaldo d'ley", Found(0).Description)
            Assert.Equal(1, Variables.GetSimpleHelpTable("S").Rows.Count)
            Variables.Delete(Variable)
            Assert.Null(Variables.findBy(New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA"}))
        End Using
    End Sub

    <Fact>
    Public Sub ProjectPermissionsOfAUserDecideAccessToEachProject()
        Dim Db As String = NewDatabase("CREATE TABLE PermisosPro (cIniciales NVARCHAR(20) NOT NULL, cPermiso INT NOT NULL, lPermiso BIT NULL, Level INT NULL)")
        Dim Permits As New ABCP.BusinessLayer.CLS_ProjectPermit With {.ConnectionString = Db}
        Permits.SaveProjectPermitions("ALO", New Hashtable From {{1, True}, {2, False}})
        Permits.SaveProjectPermitions("ALO", New Hashtable From {{2, False}})
        Assert.True(Permits.UserHasPermitionToProject("ALO", 1))
        Assert.False(Permits.UserHasPermitionToProject("ALO", 2))
        Assert.True(Permits.UserHasPermitionToProject("OTRO", 2))
        Assert.Equal(2, Permits.GetProjectPermitionsDbMinetra("ALO").Count)
    End Sub

    <Fact>
    Public Sub SiteConfigurationIsSavedAndReadForItsUser()
        Dim Db As String = NewDatabase("CREATE TABLE WELRAVIA_CONFIGURATION (ConfigurationId INT IDENTITY(1,1) PRIMARY KEY, UserName NVARCHAR(50) NULL, ClientName NVARCHAR(200) NULL, ClientAddress NVARCHAR(500) NULL, RazonSocial NVARCHAR(200) NULL, [Image] VARBINARY(MAX) NULL, ImageName NVARCHAR(200) NULL, LogoFileData VARBINARY(MAX) NULL, LogoFileName NVARCHAR(200) NULL, SmtpServer NVARCHAR(200) NULL, SmtpPort INT NULL, SmtpLogin NVARCHAR(200) NULL, SmtpPass NVARCHAR(200) NULL, SmtpSSL BIT NULL, AdministratorEmail NVARCHAR(500) NULL, BackupNotification BIT NULL, BackupNotificationDays INT NULL, BackupDirectory NVARCHAR(500) NULL, BackupFrecuency INT NULL, IsProxy BIT NULL, ProxyServer NVARCHAR(200) NULL, ProxyPort INT NULL, ProxyDomain NVARCHAR(200) NULL, ProxyLogin NVARCHAR(200) NULL, ProxyPass NVARCHAR(200) NULL, IsTraining BIT NULL, LastProductionProjectId INT NULL, ConfigurationOptionId INT NULL)")
        Dim Configuration As New Welravia.BusinessLayer.CLS_ClientConfiguration With {.ConnectionString = Db}
        Configuration.Save(New Welravia.EntityObjects.CLS_WelraviaConfigurationInfo With {
            .UserName = "alopez", .ClientName = "Hotel Centro", .SmtpServer = "127.0.0.1", .SmtpPort = 2525, .SmtpLogin = "avisos", .AdministratorEmail = "admin@minetra.local",
            .BackupDirectory = "/tmp", .LogoFileData = New Byte() {1, 2, 3}})
        Dim Read = Configuration.GetConfig("alopez")
        Assert.True(Read.Id > 0)
        Assert.Equal("Hotel Centro", Read.ClientName)
        Assert.Equal(2525, Read.SmtpPort)
        Assert.Equal(New Byte() {1, 2, 3}, Configuration.GetLogoFileData())
        Assert.Equal(1, Configuration.UpdateOptionTypeId())
        Assert.Equal(1, Configuration.GetOptionType())
    End Sub

    <Fact>
    Public Sub TaskListIsSavedAndLoadedWithItsItemsInOrder()
        Dim Db As String = NewDatabase(
            "CREATE TABLE TASKLIST_HDR (ID INT IDENTITY(1,1) PRIMARY KEY, CODE NVARCHAR(50) NULL, NAME NVARCHAR(100) NULL, DESCRIPTION NVARCHAR(500) NULL, ENABLED_STATUS INT NULL, CREATION_DATE DATETIME NULL, CREATION_USER NVARCHAR(20) NULL, CURRENT_STEP INT NULL, IS_SILENCE_MODE BIT NULL)",
            "CREATE TABLE KL_TASKLIST_DETAILS (TaskListId INT NOT NULL, ItemId INT NULL, ItemDescription NVARCHAR(200) NULL, ItemTypeId INT NULL, ItemParam NVARCHAR(500) NULL, ItemOrder INT NULL, NextItemSucc INT NULL, NextItemFail INT NULL, EnabledStatus INT NULL, ExecutionStatus INT NULL, LastExecution DATETIME NULL, InputVariables NVARCHAR(MAX) NULL, OutputVariables NVARCHAR(MAX) NULL)")
        Dim PreviousUser = [GLOBAL].gUsuario
        Using WithConfig(Db)
            Try
                [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Iniciales = "ALO"}
                Dim Tasks As New Welravia.BusinessLayer.CLS_TaskList With {.Code = "CIERRE", .Name = "Cierre de mes", .Description = "Pasos del cierre"}
                Tasks.ListDetail = New List(Of Welravia.EntityObjects.CLS_TaskItemInfo) From {
                    New Welravia.EntityObjects.CLS_TaskItemInfo With {.ItemDescription = "Respaldo", .ItemParam = "respaldo.exe", .ItemTypeId = 1},
                    New Welravia.EntityObjects.CLS_TaskItemInfo With {.ItemDescription = "Pólizas", .ItemParam = "polizas.exe", .ItemTypeId = 1}}
                Dim Id As Integer = Tasks.SaveTaskList()
                Assert.True(Id > 0)
                Dim Loaded As New Welravia.BusinessLayer.CLS_TaskList(Id)
                Assert.Equal("Cierre de mes", Loaded.Name)
                Assert.Equal({"Respaldo", "Pólizas"}, Loaded.ItemDesc)
                Assert.Equal({1, 2}, Loaded.ListDetail.Select(Function(i) i.ItemOrder).ToArray())
                Assert.Equal("polizas.exe", Loaded.ListDetail(1).ItemParam)
            Finally
                [GLOBAL].gUsuario = PreviousUser
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SystemPermissionIsStoredAndFoundBySystemAndIndex()
        Dim Db As String = NewDatabase("CREATE TABLE Security (Id INT IDENTITY(1,1) PRIMARY KEY, [Index] INT NULL, Description NVARCHAR(200) NULL, SystemId INT NULL)")
        Dim Permissions As New ABCP.BusinessLayer.CLS_Permission With {.ConnectionString = Db}
        Dim Id As Integer = Permissions.Save(New CLS_PermissionInfo With {.SystemId = 3, .Index = 12, .Description = "Cierre de mes"})
        Assert.True(Id > 0)
        Dim Found As CLS_PermissionInfo = Permissions.GetEntityObject(3, 12)
        Assert.Equal(Id, Found.Id)
        Assert.Equal("Cierre de mes", Found.Description)
        Assert.Null(Permissions.GetEntityObject(3, 13))
    End Sub

End Class

