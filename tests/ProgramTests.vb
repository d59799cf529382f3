Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Windows.Forms

''' <summary>
''' The program's start behind the licence check (LORVAVEXMINETRA/Program.Iniciar), on project databases made by the
''' project's own setup.
''' </summary>
Public Class ProgramTests
    ' Points the configuration's licence database at the test's own (empty) licence database, as the shipped file
    ' names one, and runs the check the start runs.
    Private Shared Function Verificar(LicenseDatabase As String, Serial As String, CodigoSeguridad As String) As Integer
        With [GLOBAL].CONFIG
            .LicenseServer = ProjectDatabases.Server : .LicenseUsername = ProjectDatabases.User
            .LicensePassword = ProjectDatabases.Password : .DbLicense = LicenseDatabase
            .ConfigFileName = IO.Path.Combine(IO.Path.GetTempPath(), "licencia_" & LicenseDatabase & ".xml")
        End With
        Dim Codigo As String = String.Empty, ObjectId As String = String.Empty, Maestra As Integer
        Return LORVAVEX.EVRERA.Classes.CLS_LIC_LOCAL.LicenciaValida([GLOBAL].CONFIG, LORVAVEX.MINETRA.Program.CLAVE_SISTEMA, Serial, CodigoSeguridad, Codigo, ObjectId, Maestra)
    End Function

    ' Job: the start's licence check refuses a serial the licence server does not hold, with its message.
    <Fact>
    Public Sub LicenceCheckRefusesAnUnknownSerial()
        Dim LicenseDatabase As String = Nothing
        ProjectDatabases.Prepare("lic", LicenseDatabase)
        Dim Resultado As Integer = Verificar(LicenseDatabase, "MINETRA-0001", String.Empty)
        Assert.Equal(3, Resultado)
        Assert.Equal("La licencia no está registrada en el servidor de licencias.", LORVAVEX.MINETRA.Program.MensajeLicencia(Resultado))
    End Sub

    ' The check's rules on rows placed by the test: a wrong security code (4) and an expired due date (2) refuse.
    <Fact>
    Public Sub LicenceCheckRefusesAWrongCodeAndAnExpiredLicence()
        Dim LicenseDatabase As String = Nothing
        ProjectDatabases.Prepare("lic", LicenseDatabase)
        SqlHelper.ExecuteNonQuery("INSERT INTO Licenses (R_IdLicense, R_Serial, R_Status, R_LicenseNueva, R_SecurityCode, R_Type, R_CreationDate, R_DueDate, R_ObjectId, R_MasterLicense) " &
                                  "VALUES ('L1', 'S-1', 'x', 'x', 'C1', 'A', GETDATE(), DATEADD(day, -1, GETDATE()), 'O1', 0)",
                                  SqlHelper.BuildSQLConnectionString(ProjectDatabases.Server, ProjectDatabases.User, ProjectDatabases.Password, LicenseDatabase))
        Assert.Equal(4, Verificar(LicenseDatabase, "S-1", "C2"))
        Assert.Equal(2, Verificar(LicenseDatabase, "S-1", "C1"))
    End Sub

    ' Job: the user signs in through the login dialog, the internal books are installed, and he gets the main window
    ' with the tool bar and the menu his permissions allow, read from the Welravia database. The menu lists only items
    ' of main-menu type with a short name and an option file (CLS_NIVMEN00.GetSimpleMenuTable), which no code of the
    ' project writes: on a new project it is empty.
    <Fact>
    Public Sub BehindTheLicenceCheckTheUserSignsInAndGetsHisMenu()
        ProjectDatabases.Prepare("start")
        [GLOBAL].gUsuario = New CLS_USUARIO()
        Dim Usuario As New CLS_USUARIO With {.Iniciales = "JPR", .Nombre = "Juan Pérez", .Login = "jperez", .Password = "Clave#2"}
        Usuario.InsertUser()

        Dim Llenar As New Timer With {.Interval = 200}
        AddHandler Llenar.Tick,
            Sub()
                Dim Dialogo As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) TypeOf f Is Forms.xLogin)
                If Dialogo Is Nothing Then Return
                Llenar.Stop()
                Dialogo.Controls.Find("txtLogin", True)(0).Text = "jperez"
                Dialogo.Controls.Find("txtPasswd", True)(0).Text = "Clave#2"
                CType(Dialogo.Controls.Find("bbtnOk", True)(0), Button).PerformClick()
            End Sub
        Llenar.Start()

        Dim Principal = CType(LORVAVEX.MINETRA.Program.Iniciar(), LORVAVEX.MINETRA.FRM_Principal)
        Assert.NotNull(Principal)
        Assert.Equal("jperez", [GLOBAL].gUsuario.Login)
        Assert.Same(Principal, Principal.Herramientas.Parent)
        Assert.Equal("Menú", Principal.MenuPrincipal.Items(0).Text)
        Assert.True(SqlHelper.TableExists("RH_Idiomas_Sist", [GLOBAL].CONFIG.SystemConnectionString))
        Principal.Dispose()
    End Sub
End Class
