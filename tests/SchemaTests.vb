Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Public Class SchemaTests
    <Fact>
    Public Sub SetupPathCreatesTheProjectDatabases()
        Dim Info As CLS_ProjectInfo = ProjectDatabases.Prepare("schema")
        Assert.NotNull(Info)
    End Sub
End Class
