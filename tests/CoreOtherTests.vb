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

End Class
