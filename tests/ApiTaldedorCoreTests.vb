Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports apiTaldedorCore.BussinesLayer
Imports apiTaldedorCore.DataLayer
Imports apiTaldedorCore.EntityObjects

''' <summary>
''' apiTaldedorCore: CLS_gComprobantesBAL as the web host calls it (the host answers an exception with
''' responseError), and the data layer's CFDI batch on the SQL Server stand-in.
''' </summary>
Public Class ApiTaldedorCoreTests

    ''' <summary>
    ''' The companies the BAL knows: LoProIDS.xml in the AppDomain base directory, as the host ships it.
    ''' </summary>
    Private Shared Sub WriteLoProIds()
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LoProIDS.xml"),
            "<?xml version=""1.0"" standalone=""yes""?><LoProIDS><ProjectInfo><CompanyRFC>AAA010101AAA</CompanyRFC><LoProID>1</LoProID></ProjectInfo></LoProIDS>")
    End Sub

    Private Shared Function HostCall(Bal As CLS_gComprobantesBAL, Request As Func(Of String)) As String
        Try
            Return Request()
        Catch ex As Exception
            Return Bal.responseError(ex.Message)
        End Try
    End Function

    ' Payroll CFDIs of an RFC that LoProIDS.xml does not list: the host gets the error JSON.
    <Fact>
    Public Sub PayrollForAnUnknownRfcAnswersTheErrorJson()
        WriteLoProIds()
        Dim Bal As New CLS_gComprobantesBAL
        Dim Answer As String = HostCall(Bal, Function() Bal.consultaCfdisNomina(False, "ZZZ991231ZZ9", "", #1/1/2024#, #1/31/2024#, 1, 0))
        Assert.Equal("{[""Error"":""Consulte a su administrador"",""Pages"":""0""],[]}", Answer)
    End Sub

    ' Origen 1 (received CFDIs) looks the company up by the receiver's RFC, not the issuer's.
    <Fact>
    Public Sub ReceivedCfdisAreCheckedAgainstTheReceiverRfc()
        WriteLoProIds()
        Dim Bal As New CLS_gComprobantesBAL
        Dim Answer As String = HostCall(Bal, Function() Bal.consultaCfdisClientesProveedores(False, "AAA010101AAA", "ZZZ991231ZZ9", "1", "", "", #1/1/2024#, #1/31/2024#, 1))
        Assert.Equal("{[""Error"":""Consulte a su administrador"",""Pages"":""0""],[]}", Answer)
    End Sub

    ' The JSON the BAL answers with: the header stands between [ and ] (also with no rows), every row object is closed,
    ' flNoParent and FileXML are left out, and the quotes of sComplemento and ProjectInfo become apostrophes wherever
    ' the column stands (here ProjectInfo is last); backslashes and quotes in other values are escaped.
    <Fact>
    Public Sub ResponseJsonClosesEveryRowAndQuotesTheLastColumn()
        Dim Data As New DataTable
        For Each Name As String In {"Pages", "UUIDSAT", "sComplemento", "ProjectInfo", "flNoParent", "FileXML"}
            Data.Columns.Add(Name)
        Next
        Data.Rows.Add("1", "U-1", "<n V=""1""/>", "{""LoProID"":""1""}", "1", "<cfdi/>")
        Data.Rows.Add("1", "U-""2\", "", "{""LoProID"":""1""}", "0", "<cfdi/>")
        Dim GetResponseJson As MethodInfo = GetType(CLS_gComprobantesBAL).GetMethod("getResponseJSON", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Json As String = GetResponseJson.Invoke(New CLS_gComprobantesBAL, {Data})
        Assert.Equal("{""d"":[""Pages"":""1"",],[" &
                     "{""Pages"":""1"",""UUIDSAT"":""U-1"",""sComplemento"":""<n V='1'/>"",""ProjectInfo"":""{'LoProID':'1'}""}," &
                     "{""Pages"":""1"",""UUIDSAT"":""U-\""2\\"",""sComplemento"":"""",""ProjectInfo"":""{'LoProID':'1'}""}]}", Json)
        Assert.Equal("{""d"":[""Pages"":""0""],[]}", GetResponseJson.Invoke(New CLS_gComprobantesBAL, {Data.Clone()}))
    End Sub

    ' The data layer's batch reads the gComprobantes book's header table (found through ebook_documentos_capturados_enc)
    ' of a project made by the project's setup and maps all 36 *SAT columns: issuer, whole days and origin, and the
    ' receiver in the second form.
    <Fact>
    Public Sub DataLayerReadsTheIssuersCfdisFromTheBookHeaderTable()
        ProjectDatabases.Prepare("api")
        Dim ConnectionString As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
        For Each Row As String In {"'0', 'U-1', 'AAA010101AAA', 'BBB010101BBB', '2024-01-31T23:30:00', 1500.5",
                                   "'0', 'U-2', 'AAA010101AAA', 'CCC010101CCC', '2024-01-02T08:00:00', 20",
                                   "'1', 'U-3', 'AAA010101AAA', 'BBB010101BBB', '2024-01-10T08:00:00', 30",
                                   "'0', 'U-4', 'AAA010101AAA', 'BBB010101BBB', '2024-02-01T00:00:00', 40",
                                   "'0', 'U-5', 'DDD010101DDD', 'BBB010101BBB', '2024-01-10T08:00:00', 50"}
            Execute(ConnectionString, "INSERT INTO bloqenc_gComprobantes (OrigenSAT, UUIDSAT, RFCEmisorSAT, RFCReceptorSAT, FechaTimbradoSAT, TotalSAT) VALUES (" & Row & ")")
        Next
        Dim Dal As New CLS_gComprobantesDAL With {.ConnectionString = ConnectionString}

        Dim Issued As List(Of CLS_gComprobantes_Info) = Dal.Comprobantes("AAA010101AAA", #1/1/2024#, #1/31/2024#, "0")
        Assert.Equal({"U-2", "U-1"}, Issued.Select(Function(c) c.UUIDSAT).ToArray())
        Assert.Equal(1500.5, Issued(1).TotalSAT)
        Assert.Equal(#1/31/2024 11:30:00 PM#, Issued(1).FechaTimbradoSAT)

        Dim ToReceiver As List(Of CLS_gComprobantes_Info) = Dal.Comprobantes("AAA010101AAA", #1/1/2024#, #1/31/2024#, "0", "CCC010101CCC")
        Assert.Equal("U-2", ToReceiver.Single().UUIDSAT)
    End Sub

    Private Shared Sub Execute(ConnectionString As String, Sql As String)
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(Sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
