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

    ''' <summary>
    ''' Both licence service URLs point at the loopback host, and the test runs with no service
    ''' answering there. So the proxy reports no active service, refuses new projects and returns no
    ''' project.
    ''' </summary>
    <Fact>
    Public Sub LicenceClientWithNoServiceAnsweringSelectsNoneAndRefusesNewProjects()
        ' The service URLs are settings that point at this machine.
        Using Service As New MinetraLicenseService.Service, MxService As New MinetraMxLicenseService.Service
            ' The Using block disposes both service objects. Only their Url settings are read
            ' here, and both must name the local host.
            Assert.Equal("127.0.0.1", New Uri(Service.Url).Host)
            Assert.Equal("127.0.0.1", New Uri(MxService.Url).Host)
        End Using
        Dim Proxy As New CLS_LicenseServiceProxy
        ' The proxy is freshly built. With neither service answering, LicenseServiceActive yields
        ' Ninguno.
        Assert.Equal(CLS_LicenseServiceProxy.eActiveService.Ninguno, Proxy.LicenseServiceActive())
        ' The missing service means CanCreateNewProject answers False and GetProject(1) returns
        ' Nothing rather than throwing.
        Assert.False(Proxy.CanCreateNewProject("SERIE"))
        Assert.Null(Proxy.GetProject(1))
    End Sub

    <Fact>
    Public Sub LicenceValidationRefusesAMissingOrBlockedLicence()
        Dim Proxy As New CLS_LicenseServiceProxy
        ' ValidateLicense refuses by throwing a plain Exception, and the message names the reason.
        ' A Nothing licence gives NO HAY LICENCIA.
        Assert.Equal("NO HAY LICENCIA", Assert.Throws(Of Exception)(Function() Proxy.ValidateLicense(Nothing)).Message)
        Dim Blocked As New CLS_LicenseInfo With {.SerialKey = "SERIE", .Status = CLS_LicenseInfo.eStatus.Bloqueada}
        ' A licence that has a serial key but Bloqueada status is still refused, with its own
        ' message, so Status is checked as well.
        Assert.Equal("LICENCIA BLOQUEADA", Assert.Throws(Of Exception)(Function() Proxy.ValidateLicense(Blocked)).Message)
    End Sub

    <Fact>
    Public Sub ProjectFromTheLicenceServiceKeepsItsWelraviaDatabase()
        ' The remote project type's fields use their own names. The assertions below show
        ' GetProject maps WelraviaDatabsase to WelraviaDatabase, LicenseId to IdSerial,
        ' ProjectCode to ProjectKey and SerialKey to LicenseSerial.
        Dim Remote As New MinetraLicenseService.CLS_ProjectInfo With {
            .Id = 7, .LicenseId = 3, .SerialKey = "SERIE", .ProjectCode = "P01", .ProductVersion = "5.1",
            .WelraviaServer = "127.0.0.1", .WelraviaDatabsase = "Welravia_P01", .EbookDatabase = "eBook_P01"}
        ' The remote project is handed over as Object, not as an integer id as in the
        ' GetProject(1) call above.
        Dim Project As CLS_ProjectInfo = New CLS_LicenseServiceProxy().GetProject(CObj(Remote))
        Assert.Equal("Welravia_P01", Project.WelraviaDatabase)
        Assert.Equal("eBook_P01", Project.EbookDatabase)
        ' IdSerial is 3, taken from LicenseId, not from the remote Id of 7.
        Assert.Equal(3, Project.IdSerial)
        Assert.Equal("P01", Project.ProjectKey)
        Assert.Equal("SERIE", Project.LicenseSerial)
    End Sub

    <Fact>
    Public Sub MessageRulesRefuseAMissingDestinationAndRepairAnInvertedFlag()
        Dim Messages As New ABCP.BusinessLayer.CLS_Message
        Dim NoDestination As New CLS_MessageInfo With {.MessageType = CLS_MessageInfo.eMessageType.Flag, .Message = "x", .SenderId = 1, .SenderName = "A"}
        ' A Flag message with no DestinationId is refused by throwing, not by answering False.
        Assert.Throws(Of Exception)(Function() Messages.ConfigurationIsValid(NoDestination))
        Dim Flag As New CLS_MessageInfo With {.MessageType = CLS_MessageInfo.eMessageType.Flag, .DestinationId = 2, .Message = "Junta",
                                              .SenderId = 1, .SenderName = "A", .InitialDate = #2024-05-10 10:00:00#, .FinalDate = #2024-05-10 09:00:00#}
        ' InitialDate 10:00 comes after FinalDate 09:00. ConfigurationIsValid still accepts the
        ' message and repairs it in place rather than refusing it.
        Assert.True(Messages.ConfigurationIsValid(Flag))
        ' The repair does not swap the two dates. FinalDate becomes 10:30, thirty minutes after
        ' InitialDate.
        Assert.Equal(#2024-05-10 10:30:00#, Flag.FinalDate)
    End Sub

    ''' <summary>A message sent by mail reaches the SMTP sink (tests/run starts it) and the send answers True.</summary>
    <Fact>
    Public Sub MessageIsSentByMail()
        ' Eight hex digits from a new Guid make the recipient unique per run. That lets this run's
        ' mail be picked out from others already in the sink's folder.
        Dim Address As String = "aviso" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@minetra.test"
        ' The host and port name the local SMTP sink, and the port is passed as the environment
        ' variable's text. SendByMail must answer True.
        Assert.True(New ABCP.BusinessLayer.CLS_Message().SendByMail("127.0.0.1", Environment.GetEnvironmentVariable("LORVAVEX_SMTP_PORT"), "", "", "avisos@minetra.test", "Avisos Minetra",
                                                                   New List(Of String) From {Address}, "Junta de cierre", "Sala 2", False, False, Nothing, False))
        ' Every file under mail/new in LORVAVEX_SERVERS_DIR is read. A file is kept only if it has
        ' an X-RcptTo line naming this run's address, ended by a bare line feed.
        Dim Mails = IO.Directory.GetFiles(IO.Path.Combine(Environment.GetEnvironmentVariable("LORVAVEX_SERVERS_DIR"), "mail", "new")).
            Select(Function(f) IO.File.ReadAllText(f)).Where(Function(m) m.Contains("X-RcptTo: " & Address & vbLf))
        ' Single fails on zero or several matches, so exactly one mail reached the address, and it
        ' carries the given subject.
        Assert.Contains("Subject: Junta de cierre", Mails.Single())
    End Sub

    <Fact>
    Public Sub EnvironmentVariablesReadTheLoggedUser()
        ' gUsuario is shared global state. The previous user is saved here and put back in
        ' Finally, so other tests see it unchanged.
        Dim Previous = [GLOBAL].gUsuario
        Try
            [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "jperez", .Iniciales = "JP", .Nombre = "Juan Pérez"}
            ' Usuario resolves to the Login of [GLOBAL].gUsuario and InicialesDelUsuario to its
            ' Iniciales. Nombre is set but no variable here reads it.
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
            ' GetSatellite reads a typed row: CreationDate is Date and IsActive is Boolean. Every
            ' other column, ExpirationDate included, is String.
            Table.Columns.Add(Name, If(Name = "CreationDate", GetType(Date), If(Name = "IsActive", GetType(Boolean), GetType(String))))
        Next
        ' SerialKey is stored as the output of CLS_Encryption.Encrypt. ExpirationDate is an empty
        ' string, which is the trial case with no expiry.
        Table.Rows.Add("NOM", CLS_Encryption.Encrypt("ABC-123"), #2024-01-31#, True, String.Empty)
        Dim Satellite As CLS_SatelliteInfo = New CHK_NET.DataLayer.CLS_SatelliteDAL().GetSatellite(Table.Rows(0))
        ' GetSatellite decrypts SerialKey back to its plain text.
        Assert.Equal("ABC-123", Satellite.SerialKey)
        ' With no expiry, one month is added to CreationDate. From day 31, the result is clamped
        ' to the last day of February, here the 29th.
        Assert.Equal(#2024-02-29#, Satellite.ExpirationDate)
        ' The row has no version column, and Version stays Nothing.
        Assert.Null(Satellite.Version)
    End Sub

    <Fact>
    Public Sub ProjectConfigurationTakesEachDatabaseOfTheProject()
        Dim Previous = [GLOBAL].gUsuario
        Try
            ' Only Login is set on the logged user for this call, and the previous user is
            ' restored in Finally.
            [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Login = "alopez"}
            Dim Project As New CLS_ProjectInfo With {.Id = 7, .ProjectKey = "P07", .ConfigurationName = "Hotel Centro", .IdSerial = 3, .LicenseSerial = "SERIE",
                .EbookServer = "127.0.0.1", .EbookUser = "sa", .EbookPassword = "x", .EbookDatabase = "eBook_P07",
                .PasswordServer = "127.0.0.1", .PasswordUser = "sa", .PasswordPassword = "x", .PasswordDatabase = "Pass_P07",
                .WelraviaServer = "127.0.0.1", .WelraviaUser = "sa", .WelraviaPassword = "x", .WelraviaDatabase = "Welravia_P07"}
            ' GetConnectionStringsObject builds one connection string per database of the project.
            ' The eBook database goes to CONN_STRING_BOOK, Pass to CONN_STRING_PASS and Welravia
            ' to CONN_STRING_SIST.
            Dim Config As CLS_Config99 = New Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project)
            ' Each string is parsed by SqlConnectionStringBuilder, so only the catalog name is
            ' compared, not the exact text of the string.
            Assert.Equal("eBook_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_BOOK).InitialCatalog)
            Assert.Equal("Pass_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_PASS).InitialCatalog)
            Assert.Equal("Welravia_P07", New SqlClient.SqlConnectionStringBuilder(Config.CONN_STRING_SIST).InitialCatalog)
            ' The numeric Id 7 and IdSerial 3 come back as text, as ProjectCode and LicenseCode.
            Assert.Equal("7", Config.ProjectCode)
            Assert.Equal("3", Config.LicenseCode)
        Finally
            [GLOBAL].gUsuario = Previous
        End Try
    End Sub

    <Fact>
    Public Sub HotelCompanyFrameSendsOtro19AndOtro20UnderTheirOwnFieldIds()
        Dim Company As New CRM.EntityObjects.CLS_HotelCompanyInfo With {.CveCia = "C1", .NomCia = "Hotel", .Otro19 = "AB", .Otro20 = "CD"}
        ' GetTabEstChain returns the chain with the literal {0} markers still in it. The expected
        ' fragments therefore contain {0} as plain text.
        Dim Chain As String = CRM.BusinessLayer.CLS_HotelCompanyBAL.GetTabEstChain(Company)
        ' Otro19 goes out under its own id 3003, followed by Chr(17) and its value AB. Otro20 goes
        ' out under 3004 with CD.
        Assert.Contains("210{0}3003{0}\OriEmp{0}C{0}1{0}\OriEmp{0}OriEmp{0}0" & Chr(17) & "AB", Chain)
        Assert.Contains("210{0}3004{0}\OriEmp{0}C{0}1{0}\OriEmp{0}OriEmp{0}0" & Chr(17) & "CD", Chain)
    End Sub

    <Fact>
    Public Sub CampusAndTeacherBookTemplatesGiveEachFieldItsOwnName()
        ' Both templates are checked the same way, the campus catalogue and the teacher template.
        For Each Fields As eBook.BusinessLayer.CLS_Template_Field_Collection In {eBook.BusinessLayer.CLS_RH_CAT_CAMPUS.GetTemplateFieldStruct(), eBook.BusinessLayer.CLS_RH_Profesor.GetTemplateFieldStruct()}
            Dim Names As List(Of String) = Fields.Cast(Of eBook.BusinessLayer.CLS_Template_Fields).Select(Function(f) f.FieldName).ToList()
            ' Field names are compared ignoring case. Equal counts before and after Distinct mean
            ' no two fields share a name.
            Assert.Equal(Names.Count, Names.Distinct(StringComparer.OrdinalIgnoreCase).Count())
        Next
    End Sub

End Class

''' <summary>
''' The database jobs of the same parts, each on a new project made by the project's own setup
''' (ProjectDatabases.Prepare: the eBook/System, Pass, Welravia and DbMinetra databases on the SQL Server stand-in,
''' [GLOBAL].CONFIG pointing at them).
''' </summary>
Public Class CoreOtherDatabaseTests

    ''' <summary>Points [GLOBAL].CONFIG_CORP at the project's DbMinetra database, as a caller of the central registry does.</summary>
    Private Shared Sub UseDbMinetra(Project As CLS_ProjectInfo)
        ' Only the four DbMinetra settings are copied from the project. Each test that calls this
        ' resets CONFIG_CORP to a new CLS_ConfigCorp in its Finally block.
        [GLOBAL].CONFIG_CORP = New CLS_ConfigCorp With {.DbMinetraServer = Project.MinetraServer, .DbMinetraUser = Project.MinetraUser,
                                                        .DbMinetraPassword = Project.MinetraPassword, .DbMinetraDataBase = Project.MinetraDatabase}
    End Sub

    <Fact>
    Public Sub AuditLogEntryIsStoredAndFoundByTypeAndDate()
        ProjectDatabases.Prepare("core")
        Dim Log As New Welravia.BusinessLayer.CLS_Bitacora
        ' The message contains an apostrophe, so storing and searching it goes through quoting.
        ' PushBitacora answers the new entry's id, which is above zero.
        Dim Id As Integer = Log.PushBitacora(7, Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup, "Respaldo de O'Brien", "EQUIPO1")
        Assert.True(Id > 0)
        ' ExisteEnBitacora filters by type within today to tomorrow. The Backup entry is found,
        ' while Login has no entry.
        Assert.True(Log.ExisteEnBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup))
        Assert.False(Log.ExisteEnBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Login))
        ' The last argument is a text filter. Brien is only a part of the message, yet the entry
        ' is found.
        Dim Found = Log.GetBitacora(Today, Today.AddDays(1), Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup, "Brien")
        Assert.Equal(1, Found.Count)
        Assert.Equal(7, Found(0).UserId)
        Assert.Equal("Respaldo de O'Brien", Found(0).Message)
        ' CreationDate is set when the entry is stored, so only its date part is compared with
        ' Today.
        Assert.Equal(Today, Found(0).CreationDate.Date)
    End Sub

    ''' <summary>
    ''' Menu items made by CLS_MENU.CreateMenuItem: the next id and the next code under their parent (the tenth child
    ''' of A01 is A0110), read back with their fields. CreateMenuItem grants each new item to the level-1 users, whom it
    ''' looks up through ABCP CLS_User (hidden SQL): on its own transaction that failure rolls the item back and
    ''' CreateMenuItem answers 0, so the items are made inside the shared transactions of EVRERA's CLS_CHKConnections,
    ''' which CreateMenuItem joins and where the failure is only logged. The screening tree lists none of them (no G
    ''' code, no option file). An item is deleted once: deleting it again answers False.
    ''' </summary>
    <Fact>
    Public Sub MenuItemsAreCreatedUnderTheirParentWithTheNextCode()
        ProjectDatabases.Prepare("menu")
        Dim Menu As New Welravia.BusinessLayer.CLS_MENU
        Dim Ventas, Clientes, Facturas, Tenth As Integer
        ' Outside a shared transaction, CreateMenuItem answers 0 and the item is rolled back. That
        ' is why Ventas below still gets id 1.
        Assert.Equal(0, Menu.CreateMenuItem(0, "Ventas", "Ventas y cobranza", "VTA"))
        ' SqlHelper.CHKConnections is a shared slot that CreateMenuItem looks at. Finally clears
        ' it, so later calls and tests go back to their own transactions.
        DataAccess.SqlHelper.CHKConnections = New Clases.CLS_CHKConnections
        Try
            ' The transactions must be open before the first CreateMenuItem. The items become
            ' permanent only at CloseWithCommit.
            DataAccess.SqlHelper.CHKConnections.StartConnectionsAndTransactions()
            Ventas = Menu.CreateMenuItem(0, "Ventas", "Ventas y cobranza", "VTA")
            Clientes = Menu.CreateMenuItem(Ventas, "Clientes", "Catálogo de clientes", "VTA")
            Facturas = Menu.CreateMenuItem(Ventas, "Facturas", "Facturas d'Oaxaca", "VTA")
            ' Options 3 to 10 add eight more children, so Ventas has ten in all. Tenth keeps the
            ' id of the last one.
            For i = 3 To 10
                Tenth = Menu.CreateMenuItem(Ventas, "Opción " & i, String.Empty, "VTA")
            Next
            DataAccess.SqlHelper.CHKConnections.CloseWithCommit()
        Finally
            DataAccess.SqlHelper.CHKConnections = Nothing
        End Try
        ' Ids start at 1 on the new project and follow the order of creation.
        Assert.Equal({1, 2, 3}, {Ventas, Clientes, Facturas})
        ' A top item's code is A01. Its children append a two-digit sequence, giving A0101, then
        ' A0102.
        Assert.Equal("A01", Menu.GetEntityObject(Ventas).Code)
        Assert.Equal("A0101", Menu.GetEntityObject(Clientes).Code)
        Dim Item As Welravia.EntityObjects.CLS_MenuInfo = Menu.GetEntityObject(Facturas)
        Assert.Equal("A0102", Item.Code)
        Assert.Equal(Ventas, Item.ParentId)
        Assert.Equal("Facturas", Item.OptionName)
        Assert.Equal("Facturas d'Oaxaca", Item.Description)
        Assert.Equal("VTA", Item.ProgramCode)
        Assert.Equal("A0110", Menu.GetEntityObject(Tenth).Code)
        ' The created items have no G code and no option file, so the screening tree returns no
        ' rows.
        Assert.Equal(0, Menu.GetTreeMenuTable().Rows.Count)
        ' Delete answers True only when it removes the item. The second call finds nothing and
        ' answers False.
        Assert.True(Menu.Delete(Facturas))
        Assert.False(Menu.Delete(Facturas))
    End Sub

    ''' <summary>
    ''' Menu option files saved by CLS_MENU_FILE on an empty table are numbered 1, 2, ..., Save answers that number, their
    ''' icon and file read back by it, and they are found by their menu; a menu with no option is refused with its message.
    ''' An option saved again takes its new icon.
    ''' </summary>
    <Fact>
    Public Sub MenuOptionFilesAreNumberedFromOneAndFoundByTheirMenu()
        ProjectDatabases.Prepare("menu")
        Dim Files As New Welravia.BusinessLayer.CLS_MENU_FILE
        ' On the empty option table, Save numbers the first option 1 and the second 2, and answers
        ' that number. The second description's apostrophe goes through quoting.
        Assert.Equal(1, Files.Save(New Welravia.EntityObjects.CLS_MenuOptionInfo With {.MenuId = 4, .ItemType = 1, .ShortDescription = "Clientes", .FileFullPath = "clientes.exe", .ProgramCode = "VTA", .Icon = {1, 2, 3}, .FileData = {77, 90, 1}}))
        Assert.Equal(2, Files.Save(New Welravia.EntityObjects.CLS_MenuOptionInfo With {.MenuId = 5, .ItemType = 1, .ShortDescription = "Facturas d'Oaxaca", .FileFullPath = "facturas.exe", .ProgramCode = "VTA", .Icon = {9, 8}, .FileData = {77, 90, 2}}))
        ' GetEntityObject with True reads the Icon and FileData bytes as well, and both come back
        ' byte for byte.
        Assert.Equal(New Byte() {1, 2, 3}, Files.GetEntityObject(1, True).Icon)
        Assert.Equal(New Byte() {77, 90, 1}, Files.GetEntityObject(1, True).FileData)
        Assert.Equal(New Byte() {9, 8}, Files.GetEntityObject(2, True).Icon)
        Assert.Equal(New Byte() {77, 90, 2}, Files.GetEntityObject(2, True).FileData)
        ' GetMenuOption looks up by MenuId, not by option id: menu 4 gives option 1 and menu 5
        ' gives option 2.
        Assert.Equal(1, Files.GetMenuOption(4).Id)
        Dim Found As Welravia.EntityObjects.CLS_MenuOptionInfo = Files.GetMenuOption(5)
        Assert.Equal(2, Found.Id)
        Assert.Equal("Facturas d'Oaxaca", Found.ShortDescription)
        ' Menu 6 has no option, so GetMenuOption throws instead of returning Nothing.
        Assert.Contains("No existe la opción de menu", Assert.Throws(Of Exception)(Sub() Files.GetMenuOption(6)).Message)
        ' Without the file, an option and the option table are read with their other columns.
        Dim WithoutFile As Welravia.EntityObjects.CLS_MenuOptionInfo = Files.GetEntityObject(2, False)
        Assert.Equal("facturas.exe", WithoutFile.FileFullPath)
        ' Called with False, GetEntityObject leaves FileData Nothing while FileFullPath is still
        ' read.
        Assert.Null(WithoutFile.FileData)
        ' GetOptionTable(False) keeps the path column RUTA_ARCHIVO but leaves out file_data.
        Dim Options As DataTable = Files.GetOptionTable(False)
        Assert.True(Options.Columns.Contains("RUTA_ARCHIVO"))
        Assert.False(Options.Columns.Contains("file_data"))
        ' A new icon is written into the database the options are kept in, also without a global configuration.
        Dim Config As CLS_Config99 = [GLOBAL].CONFIG
        ' CONFIG is cleared to show that Save works without the global configuration. The saved
        ' value is put back in Finally even if Save throws.
        [GLOBAL].CONFIG = Nothing
        Try
            ' Id 1 is given, so Save rewrites option 1 and answers 1 instead of adding a third
            ' option. No FileData is passed this time.
            Assert.Equal(1, Files.Save(New Welravia.EntityObjects.CLS_MenuOptionInfo With {.Id = 1, .MenuId = 4, .ItemType = 1, .ShortDescription = "Clientes", .FileFullPath = "clientes.exe", .ProgramCode = "VTA", .Icon = {4, 5}}))
        Finally
            [GLOBAL].CONFIG = Config
        End Try
        ' The rewritten icon is read back as the new bytes.
        Assert.Equal(New Byte() {4, 5}, Files.GetEntityObject(1, True).Icon)
    End Sub

    ''' <summary>
    ''' The menu entries of a DbMinetra user: those granted to him, to his position and to his groups (a user in no group
    ''' is in the readers' default group AD), not those of another group.
    ''' </summary>
    <Fact>
    Public Sub MenuPermissionsOfAUserComeFromHimHisPositionAndHisGroups()
        ' Prepare answers the new project's info, and its DbMinetra settings feed UseDbMinetra.
        Dim Project As CLS_ProjectInfo = ProjectDatabases.Prepare("menu")
        Try
            UseDbMinetra(Project)
            Dim Relation As New DataTable
            Relation.Columns.Add("Fecha_Admision", GetType(Date))
            Relation.Columns.Add("Numero_Empleado", GetType(String))
            Dim Usuario As New Classes.CLS_USUARIO With {.Iniciales = "ALO", .Nombre = "Ana López", .Login = "alopez", .Password = "Clave#1", .ClavePuesto = "CAJ"}
            ' ImportToDbMinetra takes a row holding the admission date and employee number, plus
            ' the licence serial. It answers the new user's id, which is above zero. The user's
            ' position is CAJ.
            Assert.True(Usuario.ImportToDbMinetra(Relation.Rows.Add(Today, "E01"), "SERIE-01") > 0)
            Dim Menu As New Welravia.BusinessLayer.CLS_MENU
            DataAccess.SqlHelper.CHKConnections = New Clases.CLS_CHKConnections
            Try
                DataAccess.SqlHelper.CHKConnections.StartConnectionsAndTransactions()
                ' Created in this order inside the shared transaction, the four items get menu ids
                ' 1 to 4, which the permissions below refer to.
                For Each Name In {"Clientes", "Facturas", "Cobranza", "Compras"}
                    Menu.CreateMenuItem(0, Name, Name, "VTA")
                Next
                DataAccess.SqlHelper.CHKConnections.CloseWithCommit()
            Finally
                DataAccess.SqlHelper.CHKConnections = Nothing
            End Try
            Dim Permits As New Welravia.BusinessLayer.CLS_MenuPermitions
            ' The grants go as follows: user ALO gets option 1, position CAJ option 2, the default
            ' group AD option 3, and the unrelated group CMP option 4.
            Permits.SaveMenuPermition("ALO", 1, True)
            Permits.SavePositionMenuPermition("CAJ", 2, True)
            Permits.SaveGroupMenuPermition("AD", 3, True)
            Permits.SaveGroupMenuPermition("CMP", 4, True)
            ' The groups argument is an empty string, so the user counts as a member of AD. Each
            ' row's OPTIONCODE is read as an integer.
            Dim Granted = Permits.GetAllUserPermitions("ALO", "CAJ", String.Empty).Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("OPTIONCODE")))
            ' The ids are sorted before comparing, so row order does not matter. Option 4, granted
            ' only to CMP, must be absent.
            Assert.Equal({1, 2, 3}, Granted.OrderBy(Function(i) i).ToArray())
        Finally
            ' CONFIG_CORP is reset to an empty configuration, so later tests do not reach this
            ' project's DbMinetra.
            [GLOBAL].CONFIG_CORP = New CLS_ConfigCorp()
        End Try
    End Sub

    ''' <summary>
    ''' Ribbon pages made by CreateRibbonPageOptions from the options the ribbon already links (a catalogue page made by
    ''' RibbonAddPage, RibbonAddGroup and RibbonAddItems): each page once under ParentId 0, its group under it and the
    ''' links to the options it names under the group; a name no option has is skipped, and a page that exists is left
    ''' as it is.
    ''' </summary>
    <Fact>
    Public Sub RibbonPagesAreCreatedForAProgramWithTheirGroupAndOptions()
        ProjectDatabases.Prepare("ribbon")
        Dim Ribbon As New Welravia.BusinessLayer.CLS_RibbonConfiguration
        ' RibbonAddPage answers the new page id, which RibbonAddGroup takes as the parent.
        ' Catalogo is the id of the Opciones group that the catalogue links hang under.
        Dim Catalogo As Integer = Ribbon.RibbonAddGroup(Ribbon.RibbonAddPage("Catálogo", "CAT"), 0, "Opciones", "CAT")
        Ribbon.RibbonAddItems(Catalogo, New List(Of String) From {"Clientes", "Facturas", "Proveedores"}, "CAT")
        ' Cobranza has no catalogue link, so it is skipped. Ventas ends up linking only Clientes
        ' and Facturas, in that order.
        Assert.True(Ribbon.CreateRibbonPageOptions("Ventas", New List(Of String) From {"Clientes", "Cobranza", "Facturas"}, "VTA"))
        Assert.True(Ribbon.CreateRibbonPageOptions("Compras", New List(Of String) From {"Proveedores"}, "CMP"))
        ' A Ventas page for VTA already exists, so this call answers True but adds nothing.
        ' Proveedores is not expected under Ventas below.
        Assert.True(Ribbon.CreateRibbonPageOptions("Ventas", New List(Of String) From {"Proveedores"}, "VTA"))
        Dim Data As New Welravia.DataLayer.CLS_RibbonConfiguration
        ' Each tuple gives a page name, its program code, and the option names expected under its
        ' group, in order.
        For Each Page In {("Ventas", "VTA", {"Clientes", "Facturas"}), ("Compras", "CMP", {"Proveedores"})}
            Dim Read As DataTable = Ribbon.GetPageConfiguration(Page.Item1, Page.Item2)
            Dim PageRows = Read.Select("ParentId=0")
            ' All rows with ParentId 0 must share one Id, which shows the page was created only
            ' once.
            Assert.Single(PageRows.Select(Function(r) CInt(r("Id"))).Distinct())
            Dim PageId As Integer = CInt(PageRows(0)("Id"))
            ' The group zone is looked up by the page's own name under the page's id, for the
            ' page's program.
            Dim GroupId As Integer = CInt(Data.RibbonGetElementId(Page.Item2, Welravia.EntityObjects.CLS_RibbonConfigurationInfo.EItemType.GroupZone, Page.Item1, PageId))
            ' The links are taken from the whole option menu, keeping only the children of this
            ' group, sorted by Orden.
            Dim Links = Ribbon.GetOptionMenu().Select("ParentId=" & GroupId, "Orden")
            ' The page configuration holds exactly the page, its group and its links, with no
            ' other ids.
            Assert.Equal({PageId, GroupId}.Concat(Links.Select(Function(r) CInt(r("Id")))).OrderBy(Function(i) i).ToArray(),
                         Read.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Id"))).Distinct().OrderBy(Function(i) i).ToArray())
            Assert.Equal(Page.Item3, Links.Select(Function(r) r("Descripcion").ToString()).ToArray())
            ' Each link's MenuOptionId must equal the id of the CAT link item of the same name
            ' under the catalogue group.
            Assert.Equal(Page.Item3.Select(Function(o) CInt(Data.RibbonGetElementId("CAT", Welravia.EntityObjects.CLS_RibbonConfigurationInfo.EItemType.LinkMenuItem, o, Catalogo))).ToArray(), Links.Select(Function(r) CInt(r("MenuOptionId"))).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub SuperUserIsCreatedOnceAndReadBackWithItsPassword()
        Dim Project As CLS_ProjectInfo = ProjectDatabases.Prepare("super")
        Try
            UseDbMinetra(Project)
            Dim Users As New ABCP.BusinessLayer.CLS_SuperUser
            Dim Id As Integer = Users.CreateSuperUser("Ana López", "ALO", "ana@minetra.local", "5550101", "alopez", "Clave#1", "SERIE-01")
            Assert.True(Id > 0)
            ' A second call with the same data answers 0. FindBy by initials then still finds a
            ' single user.
            Assert.Equal(0, Users.CreateSuperUser("Ana López", "ALO", "ana@minetra.local", "5550101", "alopez", "Clave#1", "SERIE-01"))
            Assert.Single(Users.FindBy(New CLS_SuperUserInfo With {.Initials = "ALO"}))
            Dim User As CLS_SuperUserInfo = Users.GetUser("ALO")
            Assert.Equal(Id, User.Id)
            Assert.Equal("alopez", User.Login)
            ' GetUser returns a Password equal to the one passed to CreateSuperUser.
            Assert.Equal("Clave#1", User.Password)
            Assert.Equal(1, Users.FindBy(New CLS_SuperUserInfo With {.Login = "alopez", .Password = "Clave#1"}).Count)
            ' FindBy matches login and password together. A wrong password gives Nothing, not an
            ' empty list.
            Assert.Null(Users.FindBy(New CLS_SuperUserInfo With {.Login = "alopez", .Password = "otra"}))
            ' CreateSuperUser also adds exactly one ABCP_RelGroupUser row for the new user and the
            ' licence serial.
            Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM ABCP_RelGroupUser WHERE UserId = " & Id & " AND License = 'SERIE-01'", [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)))
        Finally
            [GLOBAL].CONFIG_CORP = New CLS_ConfigCorp()
        End Try
    End Sub

    <Fact>
    Public Sub LocalLicenceIsStoredEncryptedAndReadBack()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.SystemConnectionString
        Dim Store As New Chk_Net.BusinessLayer.CLS_LocalLicense
        Dim Licence As New CLS_LocalLicenseInfo With {
            .LicenseId = 12, .ClientId = 4, .ClientType = CLS_ClientInfo.eClientType.Reseller, .ProjectId = 3, .ProjectName = "Hotel Centro",
            .ExpirationDate = #2027-06-30 23:59:00#, .LastVerification = #2026-12-01 08:15:00#, .MaxProjects = 5, .MaxUsers = 20,
            .LicenseStatus = CLS_LicenseInfo.eStatus.Active, .LicenseType = CLS_LicenseInfo.eType.Definitive, .LicenseCode = "LIC-12", .IsLibrary = True, .ProductVersion = "5.1.0.31"}
        ' Save answers 3, the ProjectId, both times. The count below shows the second save leaves
        ' a single row rather than adding one.
        Assert.Equal(3, Store.Save(Licence))
        Assert.Equal(3, Store.Save(Licence))
        Assert.Equal(1, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM PROCNASALOCALLICENSE", Db)))
        ' No row holds the project name as plain text in PRJNM. GetEntityObject below still gives
        ' it back readable.
        Assert.Equal(0, CInt(DataAccess.SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM PROCNASALOCALLICENSE WHERE PRJNM = 'Hotel Centro'", Db)))
        Dim Read As CLS_LocalLicenseInfo = Store.GetEntityObject()
        Assert.Equal(12, Read.LicenseId)
        Assert.Equal(CLS_ClientInfo.eClientType.Reseller, Read.ClientType)
        Assert.Equal("Hotel Centro", Read.ProjectName)
        ' Both dates keep their minutes through the round trip. The enums and the IsLibrary flag
        ' also come back unchanged.
        Assert.Equal(#2027-06-30 23:59:00#, Read.ExpirationDate)
        Assert.Equal(#2026-12-01 08:15:00#, Read.LastVerification)
        Assert.Equal(20, Read.MaxUsers)
        Assert.Equal(CLS_LicenseInfo.eType.Definitive, Read.LicenseType)
        Assert.True(Read.IsLibrary)
    End Sub

    <Fact>
    Public Sub ProductVersionIsWrittenOnceAndKeptUpToDate()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.WelraviaConnectionString
        Dim Product As New Welravia.BusinessLayer.CLS_ProductInfo
        Product.Save()
        Product.Save()
        Dim Table As DataTable = DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM WELRAVIA_PRODUCT", Db)
        ' Saving twice leaves one WELRAVIA_PRODUCT row. The version read back equals the shared
        ' ProductVersion of the entity type.
        Assert.Equal(1, Table.Rows.Count)
        Assert.Equal(Welravia.EntityObjects.CLS_ProductInfo.ProductVersion, Product.GetEntityObject().WelraviaVersion)
    End Sub

    <Fact>
    Public Sub ModuleVariableIsSavedFoundAndDeleted()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.WelraviaConnectionString
        Dim Variables As New Welravia.BusinessLayer.CLS_ModuleVariablesBAL With {.ConnectionString = Db}
        Dim Variable As New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA", .VariableName = "DIAS_AGUINALDO", .Description = "Días de aguinaldo d'ley", .Type = "Entero", .Mode = "S", .CreateDate = Today}
        Variables.Insert(Variable)
        ' A probe with only ModuleName set finds the variable. The result is an array.
        Dim Found = Variables.findBy(New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA"})
        Assert.Equal(1, Found.Length)
        Assert.Equal("DIAS_AGUINALDO", Found(0).VariableName)
        Assert.Equal("Días de aguinaldo d'ley", Found(0).Description)
        ' GetSimpleHelpTable filters by mode, and the one variable has mode S.
        Assert.Equal(1, Variables.GetSimpleHelpTable("S").Rows.Count)
        Assert.Equal(1, Variables.Delete(Variable))
        ' Delete answers the count of rows removed. Afterwards findBy answers Nothing instead of
        ' an empty array.
        Assert.Null(Variables.findBy(New Welravia.EntityObjects.CLS_ModuleVariablesInfo With {.ModuleName = "NOMINA"}))
        Dim Catalog As New Welravia.DataLayer.CLS_SESS_VARS_CAT With {.Module_Name = "NOMINA", .Var_Name = "DIAS_AGUINALDO", .Var_Desc = "Días de aguinaldo d'ley", .Var_Type = "Entero", .Var_Mode = "S"}
        Catalog.Insert()
        ' Built from the module and variable names, Stored reads the catalogue row before Delete
        ' removes it. Its values therefore stay readable afterwards.
        Dim Stored As New Welravia.DataLayer.CLS_SESS_VARS_CAT("NOMINA", "DIAS_AGUINALDO")
        Assert.Equal(1, Catalog.Delete())
        Assert.Equal("Días de aguinaldo d'ley", Stored.Var_Desc)
        ' Create_Date was never set on Catalog, yet the stored row reads back Today.
        Assert.Equal(Today, Stored.Create_Date)
    End Sub

    <Fact>
    Public Sub ProjectPermissionsOfAUserDecideAccessToEachProject()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.PassConnectionString
        Dim Permits As New ABCP.BusinessLayer.CLS_ProjectPermit With {.ConnectionString = Db}
        ' ALO is granted project 1 and denied project 2.
        Permits.SaveProjectPermitions("ALO", New Hashtable From {{1, True}, {2, False}})
        ' Saving only project 2 again does not remove the grant on project 1.
        Permits.SaveProjectPermitions("ALO", New Hashtable From {{2, False}})
        Assert.True(Permits.UserHasPermitionToProject("ALO", 1))
        Assert.False(Permits.UserHasPermitionToProject("ALO", 2))
        ' A user with no stored permission is let into project 2, so having no row means access.
        Assert.True(Permits.UserHasPermitionToProject("OTRO", 2))
        ' ALO has two permission rows, one per project, so saving project 2 twice did not
        ' duplicate it.
        Assert.Equal(2, Permits.GetProjectPermitionsDbMinetra("ALO").Count)
        ' Project codes given as text are saved with their own value.
        Permits.SaveProjectPermitions("ALO", New Hashtable From {{"2", True}})
        ' Saved under the text key 2, project 2 now answers True for ALO.
        Assert.True(Permits.UserHasPermitionToProject("ALO", 2))
    End Sub

    <Fact>
    Public Sub SiteConfigurationIsSavedAndReadForItsUser()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.WelraviaConnectionString
        Dim Configuration As New Welravia.BusinessLayer.CLS_ClientConfiguration With {.ConnectionString = Db}
        Configuration.Save(New Welravia.EntityObjects.CLS_WelraviaConfigurationInfo With {
            .UserName = "alopez", .ClientName = "Hotel Centro", .SmtpServer = "127.0.0.1", .SmtpPort = 2525, .SmtpLogin = "avisos", .AdministratorEmail = "admin@minetra.local",
            .BackupDirectory = "/tmp", .LogoFileData = New Byte() {1, 2, 3}})
        ' GetConfig finds the saved configuration by UserName. Id is assigned on save and is above
        ' zero.
        Dim Read = Configuration.GetConfig("alopez")
        Assert.True(Read.Id > 0)
        Assert.Equal("Hotel Centro", Read.ClientName)
        Assert.Equal(2525, Read.SmtpPort)
        ' GetLogoFileData returns the saved logo bytes without taking a user.
        Assert.Equal(New Byte() {1, 2, 3}, Configuration.GetLogoFileData())
        ' UpdateOptionTypeId answers 1, and GetOptionType then reads the same 1.
        Assert.Equal(1, Configuration.UpdateOptionTypeId())
        Assert.Equal(1, Configuration.GetOptionType())
    End Sub

    <Fact>
    Public Sub TaskListIsSavedAndLoadedWithItsItemsInOrder()
        ProjectDatabases.Prepare("core")
        Dim PreviousUser = [GLOBAL].gUsuario
        Try
            ' A logged user with Iniciales ALO is set for the save, and the previous user is
            ' restored in Finally.
            [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.Iniciales = "ALO"}
            Dim Tasks As New Welravia.BusinessLayer.CLS_TaskList With {.Code = "CIERRE", .Name = "Cierre de mes", .Description = "Pasos del cierre"}
            ' The first item jumps to item 2 on success and exports total. The second item sets
            ' neither.
            Tasks.ListDetail = New List(Of Welravia.EntityObjects.CLS_TaskItemInfo) From {
                New Welravia.EntityObjects.CLS_TaskItemInfo With {.ItemDescription = "Respaldo", .ItemParam = "respaldo.exe", .ItemTypeId = 1, .NextItemSucc = 2, .OutputVariables = "total"},
                New Welravia.EntityObjects.CLS_TaskItemInfo With {.ItemDescription = "Pólizas", .ItemParam = "polizas.exe", .ItemTypeId = 1}}
            Dim Id As Integer = Tasks.SaveTaskList()
            Assert.True(Id > 0)
            ' Loading by the returned id gives the items in ItemOrder 1 and 2, and ItemDesc lists
            ' their descriptions in that order.
            Dim Loaded As New Welravia.BusinessLayer.CLS_TaskList(Id)
            Assert.Equal("Cierre de mes", Loaded.Name)
            Assert.Equal({"Respaldo", "Pólizas"}, Loaded.ItemDesc)
            Assert.Equal({1, 2}, Loaded.ListDetail.Select(Function(i) i.ItemOrder).ToArray())
            Assert.Equal("polizas.exe", Loaded.ListDetail(1).ItemParam)
            ' Saving the loaded list again keeps its items once, with their jumps and output variables.
            Loaded.UpdateTaskList()
            Assert.Equal(2, Loaded.ListDetail.Count)
            Dim Updated As New Welravia.BusinessLayer.CLS_TaskList(Id)
            ' After UpdateTaskList, reloading shows the first item's jump as 2. The second item's
            ' unset jump reads as 0, and ItemPostProc still holds total.
            Assert.Equal({2, 0}, Updated.NextItemSucc)
            Assert.Equal("total", Updated.ItemPostProc(0))
        Finally
            [GLOBAL].gUsuario = PreviousUser
        End Try
    End Sub

    <Fact>
    Public Sub SystemPermissionIsStoredAndFoundBySystemAndIndex()
        ProjectDatabases.Prepare("core")
        Dim Db As String = [GLOBAL].CONFIG.PassConnectionString
        Dim Permissions As New ABCP.BusinessLayer.CLS_Permission With {.ConnectionString = Db}
        Dim Id As Integer = Permissions.Save(New CLS_PermissionInfo With {.SystemId = 3, .Index = 12, .Description = "Cierre de mes"})
        Assert.True(Id > 0)
        ' GetEntityObject looks up by system id and index together. Index 13 has no permission
        ' yet, so the lookup gives Nothing.
        Dim Found As CLS_PermissionInfo = Permissions.GetEntityObject(3, 12)
        Assert.Equal(Id, Found.Id)
        Assert.Equal("Cierre de mes", Found.Description)
        Assert.Null(Permissions.GetEntityObject(3, 13))
        ' CreateSystemPermission answers the existing id for system 3, index 12. For index 13 it
        ' creates a permission whose id GetEntityObject then finds.
        Assert.Equal(Id, Permissions.CreateSystemPermission(3, 12, "Cierre de mes", False))
        Dim NewId As Integer = Permissions.CreateSystemPermission(3, 13, "Cierre de año", False)
        Assert.Equal(Permissions.GetEntityObject(3, 13).Id, NewId)
    End Sub

End Class

