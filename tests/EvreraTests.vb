Imports System.Data.SqlClient
Imports System.IO
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer

Public Class EvreraTests
    Private Shared Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "evrera-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    <Fact>
    Public Sub EncryptionRoundTrip()
        Dim secret As String = CLS_Encryption.Encrypt("Contraseña 123")
        Assert.NotEqual("Contraseña 123", secret)
        Assert.NotEqual(String.Empty, secret)
        Assert.Equal("Contraseña 123", CLS_Encryption.Decrypt(secret))
        Assert.Equal(String.Empty, CLS_Encryption.Decrypt("not encrypted"))
    End Sub

    <Fact>
    Public Sub ConfigFileSavedIsReadBackWithSqlClientConnectionStrings()
        Dim folder As String = NewTempFolder()
        Dim config As New CLS_Config99("sistema", folder)
        config.Username = "usr"
        config.Password = "pwd"
        config.Server = "127.0.0.1"
        config.DbSystem = "Lorvavex2"
        config.DbPass = "Pass"
        config.DbWelravia = "Welravia"
        config.Read()
        Assert.True(File.Exists(config.ConfigFileName))
        config.ProjectName = "Proyecto"
        config.Save()
        Assert.DoesNotContain("Proyecto", File.ReadAllText(config.ConfigFileName))

        Dim loaded As New CLS_Config99("sistema", folder)
        loaded.Read()
        Assert.Equal("127.0.0.1", loaded.Server)
        Assert.Equal("pwd", loaded.Password)
        Assert.Equal("Proyecto", loaded.ProjectName)
        Assert.Equal("Pass", loaded.DbPass)
        For Each cs As String In {loaded.SystemConnectionString, loaded.PassConnectionString, loaded.WelraviaConnectionString}
            Dim builder As New SqlConnectionStringBuilder(cs)
            Assert.Equal("127.0.0.1", builder.DataSource)
            Assert.Equal("usr", builder.UserID)
        Next
        Assert.Equal("Lorvavex2", New SqlConnectionStringBuilder(loaded.SystemConnectionString).InitialCatalog)
    End Sub

    <Fact>
    Public Sub PassConnectionStringUsesThePassLogin()
        Dim config As New CLS_Config99("sistema", NewTempFolder())
        config.ServerPassword = "127.0.0.2"
        config.Server = "127.0.0.1"
        config.Username = "usr"
        config.DbPass = "Pass"
        Dim builder As New SqlConnectionStringBuilder(config.PassConnectionString)
        Assert.Equal("127.0.0.2", builder.DataSource)
        Assert.Equal("sa", builder.UserID)
    End Sub
End Class
