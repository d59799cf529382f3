Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Public Class EbookBooksTests

    ' Job: the installer reads a template-only book (no members of its own declared by the
    ' contract) through IInternalBook; the base class hands each call to the book's own members.
    <Fact>
    Public Sub TemplateOnlyBookAnswersThroughTheContract()
        Dim Book As IInternalBook = New CLS_RH_Estado_Civil()
        Assert.Equal("RH_Estado_Civil_Sist", Book.BookName)
        Assert.Equal("RH_Estado_Civil_Sist", Book.BookDescription)
        Assert.True(Book.FixedHeaderTable)
        Dim Fields As CLS_Template_Field_Collection = Book.GetTemplateFieldStruct()
        Assert.Equal(3, Fields.Count)
        Assert.Equal("Descripcion", Fields(0).FieldName)
    End Sub

    ' Job (error path): the base class itself is found by the installer too; it has no name and
    ' no fields, so VerifyBookStruct leaves it alone.
    <Fact>
    Public Sub BaseInternalBookHasNoNameAndIsNotInstalled()
        Dim Book As IInternalBook = New CLS_InternalBook()
        Assert.Equal(String.Empty, Book.BookName)
        Assert.Null(Book.GetTemplateFieldStruct())
        Dim Created As Boolean = True
        Assert.Equal(0, CLS_InternalBook_StructVerification.VerifyBookStruct(Book.BookName, Book.BookDescription, Book.GetTemplateFieldStruct(), Book.Version, Book.FixedHeaderTable, Created))
        Assert.False(Created)
    End Sub

    ' Job: after a book is created CLS_Book builds every default book and verifies the helps of
    ' the one whose Name is the book's name (trimmed, any case): the budget book has nothing to
    ' verify, while the clients book looks for its book and fails without one.
    <Fact>
    Public Sub DefaultBookHelpsAreVerifiedOnlyForTheNamedBook()
        ProjectDatabases.Prepare("helps")
        Dim Books As New CLS_Book
        Books.VerifyDefaultBookHelps("ePresupuesto")
        Dim Failure As Exception = Assert.ThrowsAny(Of Exception)(Sub() Books.VerifyDefaultBookHelps(" eclient "))
        Assert.Contains("libro de clientes", Failure.Message)
    End Sub

    ' ---- Jobs against the SQL Server stand-in, on databases made by the project's setup ----

    Private Shared Function Scalar(Sql As String) As Object
        Return SqlHelper.ExecuteScalar(Sql, [GLOBAL].CONFIG.SystemConnectionString)
    End Function

    Private Shared InstalledConfig As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99

    ''' <summary>
    ''' A project whose internal books the installer has installed as Program.Iniciar does (made on first use, then
    ''' shared by the book-family tests); [GLOBAL].CONFIG points at it.
    ''' </summary>
    Private Shared Sub InstalledBooks()
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM", .Nombre = "Administrador"}
        If InstalledConfig Is Nothing Then
            ProjectDatabases.Prepare("books")
            Call New CLS_InternalBook_StructVerification With {.ProgressTable = New Data.GeneralTables.ProgressTableDataTable}.ExecuteBookVerification()
            InstalledConfig = [GLOBAL].CONFIG
        End If
        [GLOBAL].CONFIG = InstalledConfig
    End Sub

    ' Job: the internal-book installation finds every book class and creates the template (text fields in DOC_GRL01,
    ' numbers in Doc_Num03), the CL_LIBROS row and the tables named after the book with a column for every field. Every
    ' book whose name and fields are not hidden strings is installed; a second installation leaves the templates' fields
    ' as they were.
    <Fact>
    Public Sub InternalBookInstallationCreatesTheBooksWhoseNamesAreKnown()
        ProjectDatabases.Prepare("ibook")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Installer As New CLS_InternalBook_StructVerification With {.ProgressTable = New Data.GeneralTables.ProgressTableDataTable}
        Installer.ExecuteBookVerification()

        For Each Book As String In {"RH_Estado_Civil_Sist", "RH_Idiomas_Sist", "IND_AN_PROF", "iEmailTemplate", "Usuario_ConTabPwd"}
            Assert.Equal(Book, Scalar("SELECT TablaEncabezado FROM CL_LIBROS WHERE EsLibroInterno = 1 AND Nombre = '" & Book & "'"))
            Assert.True(SqlHelper.TableExists(Book & "_Detalle", [GLOBAL].CONFIG.SystemConnectionString), Book)
        Next
        Assert.Equal("Libro de Idiomas", Scalar("SELECT Descripcion FROM CL_LIBROS WHERE Nombre = 'RH_Idiomas_Sist'"))
        Assert.Equal(3, CInt(Scalar("SELECT COUNT(*) FROM DOC_GRL01 g JOIN CL_LIBROS l ON g.Cve_Doc = l.ConfPlantillasId WHERE l.Nombre = 'RH_Estado_Civil_Sist'")))
        Assert.True(CInt(Scalar("SELECT COUNT(*) FROM Doc_Num03 n JOIN CL_LIBROS l ON n.Cve_Doc = l.ConfPlantillasId WHERE l.Nombre = 'IND_AN_PROF'")) > 0)
        ' A book whose name and fields are hidden strings is not installed.
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM CL_LIBROS WHERE Nombre = '" & New CLS_TemplateFilters().BookName & "'")))
        Assert.StartsWith("Validando", Installer.ProgressTable.Rows(0)("Message").ToString())

        ' A hidden string is the decoder's id: a long number.
        Dim Hidden As Func(Of String, Boolean) = Function(Text) Text IsNot Nothing AndAlso Text.Trim.Length > 5 AndAlso IsNumeric(Text)
        Dim Missing As New List(Of String)
        For Each BookType As Type In GetType(IInternalBook).Assembly.GetExportedTypes().Where(Function(t) t.IsClass AndAlso GetType(IInternalBook).IsAssignableFrom(t))
            Dim Book As IInternalBook = CType(Activator.CreateInstance(BookType), IInternalBook)
            Dim Fields As CLS_Template_Field_Collection = Book.GetTemplateFieldStruct()
            If String.IsNullOrEmpty(Book.BookName) OrElse Hidden(Book.BookName) OrElse Fields Is Nothing OrElse Fields.Count = 0 OrElse
               Fields.Cast(Of CLS_Template_Fields).Any(Function(f) Hidden(f.FieldName) OrElse Hidden(f.FieldType)) Then Continue For
            Dim Table As Object = Scalar("SELECT TOP 1 e.nombre FROM ebook_documentos_capturados_enc e JOIN CL_LIBROS l ON l.Id = e.id WHERE l.EsLibroInterno = 1 AND l.Nombre = N'" & Book.BookName.Replace("'", "''") & "'")
            If Table Is Nothing OrElse Not SqlHelper.TableExists(Table.ToString, [GLOBAL].CONFIG.SystemConnectionString) Then
                Missing.Add(Book.BookName)
                Continue For
            End If
            Dim Columns As DataColumnCollection = SqlHelper.GetTableWithNoData("[" & Table.ToString & "]", [GLOBAL].CONFIG.SystemConnectionString).Columns
            Missing.AddRange(From f In Fields.Cast(Of CLS_Template_Fields) Where Not Columns.Contains(f.FieldName.Trim) Select Book.BookName & "." & f.FieldName)
        Next
        Assert.True(Missing.Count = 0, "not installed or without a field's column: " & String.Join(", ", Missing))

        Dim Saved As String = "SELECT (SELECT COUNT(*) FROM DOC_GRL01) + (SELECT COUNT(*) FROM Doc_Num03) + (SELECT COUNT(*) FROM DOC_CVE02)"
        Dim FieldCount As Integer = CInt(Scalar(Saved))
        Installer.ExecuteBookVerification()
        Assert.Equal(FieldCount, CInt(Scalar(Saved)))

        ' A book's template is saved again when its version is newer: "1.10" after "1.9" adds the new field's column.
        Dim Versioned As New CLS_Template_Field_Collection
        Versioned.Add(New CLS_Template_Fields With {.FieldName = "Nombre", .Description = "Nombre", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 50})
        Dim Created As Boolean
        CLS_InternalBook_StructVerification.VerifyBookStruct("IND_VERSIONES", "Versiones", Versioned, "1.9", True, Created)
        Versioned.Add(New CLS_Template_Fields With {.FieldName = "Clave", .Description = "Clave", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 20})
        CLS_InternalBook_StructVerification.VerifyBookStruct("IND_VERSIONES", "Versiones", Versioned, "1.10", True, Created)
        Assert.True(SqlHelper.GetTableWithNoData("[IND_VERSIONES]", [GLOBAL].CONFIG.SystemConnectionString).Columns.Contains("Clave"))
    End Sub

    ' ---- One job per book family, on the project whose internal books are installed (InstalledBooks) ----

    ' HR books describe only their template: their rows are stored and found through the engine by the book's name.
    <Fact>
    Public Sub HumanResourcesBookStoresAndFindsItsRows()
        InstalledBooks()
        AddRecords(CLS_RH_Idiomas.m_BookName, {"RH_Idiomas_Sist"}, {"Inglés"}, {"Francés"})
        Dim Read As New CLS_BookDataset(CLS_RH_Idiomas.m_BookName, "RH_Idiomas_Sist = 'Francés'")
        Assert.Equal(1, Read.HeaderTable.Rows.Count)
        Assert.Equal("Francés", Read.HeaderTable.Rows(0)("RH_Idiomas_Sist").ToString().Trim())
    End Sub

    ' Indicator books likewise; each row is tied to its book.
    <Fact>
    Public Sub IndicatorBookStoresAndFindsItsRows()
        InstalledBooks()
        AddRecords(CLS_IND_METASEM.m_BookName, {"IND_CLAVE"}, {"S01"}, {"S02"})
        Dim Read As New CLS_BookDataset(CLS_IND_METASEM.m_BookName, "IND_CLAVE = 'S02'")
        Assert.Equal(1, Read.HeaderTable.Rows.Count)
        Assert.Equal(New CLS_Book().GetBook(CLS_IND_METASEM.m_BookName).Id, CInt(Read.HeaderTable.Rows(0)("CVE_BLOQ")))
        ' The annual book's unit description is text.
        AddRecords(CLS_IND_META_ANUAL.m_BookName, {"IND_MU_DESC"}, {"Porcentaje de alumnos"})
        Assert.Equal(1, New CLS_BookDataset(CLS_IND_META_ANUAL.m_BookName, "IND_MU_DESC = 'Porcentaje de alumnos'").HeaderTable.Rows.Count)
    End Sub

    ' Signature cycle: the signers of a group are saved, listed by group and read back by Id or initials.
    <Fact>
    Public Sub SignersAreSavedListedByGroupAndReadBack()
        InstalledBooks()
        Dim Signers As New CLS_UsuariosFirmantesBAL
        Dim First As Integer = Signers.Save(New CLS_UsuariosFirmantesInfo With {.IdUsuario = 7, .Iniciales = "LVG", .Nombre = "Laura Vega", .IdGrupo = 3})
        Signers.Save(New CLS_UsuariosFirmantesInfo With {.IdUsuario = 8, .Iniciales = "OBR", .Nombre = "Ana O'Brien", .IdGrupo = 4})
        Assert.Equal(1, Signers.GetEntityObjects(3).Rows.Count)
        Dim Read As CLS_UsuariosFirmantesInfo = Signers.GetEntityObject(First)
        Assert.Equal("Laura Vega", Read.Nombre)
        Assert.Equal(7, Read.IdUsuario)
        Assert.Equal(First, Read.Id)
    End Sub

    ' Signer groups: the book's template gives each field its own place on the screen.
    <Fact>
    Public Sub SignerGroupTemplateGivesEachFieldItsOwnPlace()
        Dim Places As List(Of String) = New CLS_GruposFirmantesBAL().GetTemplateFieldStruct().Cast(Of CLS_Template_Fields).Select(Function(f) f.Coord_X & "," & f.Coord_Y).ToList()
        Assert.Equal(Places.Count, Places.Distinct().Count())
    End Sub

    ' Tree configuration: saving one adds the book's parent field, linked to a help on the book's own header table, also
    ' for two books whose names begin with the same 20 characters. The configurations' own book has a hidden name and is
    ' not installed, so Save stops after the parent field (README).
    <Fact>
    Public Sub TreeConfigurationLinksEachBooksParentFieldToAHelpOnItsOwnTable()
        ProjectDatabases.Prepare("tree")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Trees As New CLS_BookTreeStructCfg
        For Each Name As String In {"CATALOGO_DE_CUENTAS_A", "CATALOGO_DE_CUENTAS_B"}
            Dim Book As CLS_BookInfo = New CLS_Book().GetBook(UserBook(Name, {"Cuenta", "TEXTO"}, {"Nombre", "TEXTO"}))
            Assert.ThrowsAny(Of Exception)(Function() Trees.Save(New CLS_BookTreeStructCfgInfo With {.BookId = Book.Id, .Code = "CTAS", .Title = "Cuentas",
                .ParentFieldName = "CuentaPadre", .FieldCfg = New List(Of CLS_BookTreeStructFieldInfo) From {New CLS_BookTreeStructFieldInfo With {.FieldName = "Cuenta", .FieldDescription = "Cuenta"}}}))
            Dim Parent As CLS_Template_Fields = CLS_Template_Fields.GetFields(Book.TemplateId).Single(Function(f) f.FieldName = "CuentaPadre")
            Assert.Equal(Book.HeaderTableName, New CLS_HELP().GetHelp(Parent.HelpId).TableName)
        Next
    End Sub

    ' Signature history: a seen signature (with its cycle, book and step) and a cancelled one are saved without the dates
    ' they leave unset, listed by group and read back by Id; the seen one, cancelled and then no longer, reads back without
    ' a cancel date; a code that is not a number is refused.
    <Fact>
    Public Sub SignatureHistoryIsSavedListedByGroupAndReadBack()
        InstalledBooks()
        Dim History As New CLS_HistorialDeFirmasBAL
        Dim Seen As CLS_HistorialDeFirmasInfo = History.CreateRegistroHistorialFirmasWF(5, 3, 10, "LVG", 0, 0, 2, 41)
        Seen.OrdenPaso = 4
        Dim Id As Integer = History.Save(Seen)
        Dim Cancelled As Integer = History.Save(History.CreateFirma(5, 4, 11, "OBR", 1, 0))
        Assert.Equal(1, History.GetEntityObjectByGroup(3).Rows.Count)
        Dim Read As CLS_HistorialDeFirmasInfo = History.GetEntityObject(Id)
        Assert.Equal("LVG", Read.Iniciales)
        Assert.Equal(5, Read.Ciclo)
        Assert.Equal(41, Read.DocumentoBookId)
        Assert.Equal(4, Read.OrdenPaso)
        Assert.Equal(Date.Today, Read.FechaVisto.Date)
        Assert.Equal(Date.MinValue, Read.FechaCancelacion)
        Assert.Equal(1, History.GetEntityObject(Cancelled).Cancelada)
        Assert.Equal(Date.MinValue, History.GetEntityObject(Cancelled).FechaVisto)
        History.Save(History.UpdateRegistroHistorialFirmasWF(5, 3, 10, "LVG", 1, Id, 2, 41, Read.FechaVisto))
        Assert.Equal(Date.Today, History.GetEntityObject(Id).FechaCancelacion.Date)
        History.Save(History.UpdateRegistroHistorialFirmasWF(5, 3, 10, "LVG", 0, Id, 2, 41, Read.FechaVisto))
        Assert.Equal(0, History.GetEntityObject(Id).Cancelada)
        Assert.Equal(Date.MinValue, History.GetEntityObject(Id).FechaCancelacion)
        Assert.ThrowsAny(Of InvalidCastException)(Function() History.GetEntityObject("LVG"))
    End Sub

    ' Scanned documents of a signing cycle: one saved in the installed project's database is read back by its Id through
    ' the business object's ConnectionString while [GLOBAL].CONFIG points at another project.
    <Fact>
    Public Sub ScannedDocumentIsReadBackThroughItsOwnConnection()
        InstalledBooks()
        Dim Documents As New CLS_iDigitalizador_DoctosBAL With {.ConnectionString = InstalledConfig.SystemConnectionString}
        Dim Id As Integer = Documents.Save(New CLS_iDigitalizador_DoctosInfo With {.CicloId = 5, .GrupoFirmanteId = 3, .DocId = 10, .ArchivoNombre = "acta O'Brien.pdf"})
        ProjectDatabases.Prepare("doctos")
        Assert.Equal("acta O'Brien.pdf", Documents.GetEntityObject(Id).ArchivoNombre)
    End Sub

    ' Schedule: an appointment (type Llamada, user, date) is saved, found among the system schedule's appointments, read
    ' back and sent by mail to the SMTP sink; one without an activity type is refused.
    <Fact>
    Public Sub AppointmentIsSavedFoundReadBackAndMailed()
        InstalledBooks()
        Dim Schedule As New CLS_ScheduleAppointment
        Dim Comment As String = "Llamar a O'Brien " & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim Appointment As New CLS_ScheduleAppointmentInfo With {.ActivityTypeName = "Llamada", .AssignedUser = "LVG", .Comment = Comment,
            .StartDate = New Date(2026, 3, 9, 10, 0, 0), .StartHour = 10, .ScheduleConfigCode = CLS_ScheduleAppointment.m_BookName}
        Dim Id As Integer = Schedule.Save(Appointment)
        Schedule.Save(New CLS_ScheduleAppointmentInfo With {.ActivityTypeName = "Visita", .AssignedUser = "OBR", .ScheduleConfigCode = CLS_ScheduleAppointment.m_BookName})
        Dim Found As CLS_ScheduleAppointmentInfo = Schedule.FindBy(New CLS_ScheduleAppointmentInfo With {.AssignedUser = "LVG"}).Single()
        Assert.Equal(Id, CInt(Found.Id))
        Dim Read As CLS_ScheduleAppointmentInfo = Schedule.GetEntityObject(Id)
        Assert.Equal("Llamada", Read.ActivityTypeName)
        Assert.Equal(Comment, Read.Comment)
        Assert.Equal(New Date(2026, 3, 9), Read.StartDate.Date)
        Assert.Equal(Id, CInt(Scalar("SELECT Id FROM [" & New CLS_Book().GetBook(CLS_ScheduleAppointment.m_BookName).HeaderTableName & "] WHERE NUM_DOC = " & Id)))
        Assert.Contains("tipo de actividad", Assert.ThrowsAny(Of Exception)(Function() Schedule.Save(New CLS_ScheduleAppointmentInfo With {.AssignedUser = "LVG"})).Message)

        Dim Address As String = "lvg" & Id & Guid.NewGuid().ToString("N").Substring(0, 6) & "@minetra.test"
        Assert.True(Schedule.SendActivityByEmail(Read, New LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects.CLS_UserInfo With {.Email = Address, .UseMail = True},
            New LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo With {.SmtpServer = "127.0.0.1",
                .SmtpPort = CInt(Environment.GetEnvironmentVariable("LORVAVEX_SMTP_PORT")), .SmtpLogin = "agenda@minetra.test", .SmtpPass = "x"}))
        Dim Mail As String = IO.Directory.GetFiles(IO.Path.Combine(Environment.GetEnvironmentVariable("LORVAVEX_SERVERS_DIR"), "mail", "new")).
            Select(Function(f) IO.File.ReadAllText(f)).Single(Function(m) m.Contains("X-RcptTo: " & Address))
        Assert.Contains("Subject: Recordatorio Agenda APROVE", Mail)
    End Sub

    ' Policies and accounts: project variables (the policy series SINF/POLIZAS/SERIE) are saved, found by program,
    ' section and name and read back by Id (also read and deleted through their own connection without a global
    ' configuration); a variable without a name is refused; the accounting systems and the policy capture
    ' configurations are listed and read back.
    <Fact>
    Public Sub ProjectVariablesAndAccountingSystemsAreSavedAndReadBack()
        InstalledBooks()
        Dim Variables As New CLS_ProjectVariableBAL
        Dim Id As Integer = Variables.Save(New CLS_ProjectVariableInfo With {.ProgramName = "SINF", .SectionName = "POLIZAS", .VariableName = "SERIE", .TextoValue = "PD-O'B", .NumeroValue = 12})
        Dim Folio As Short = Variables.Save(New CLS_ProjectVariableInfo With {.ProgramName = "SINF", .SectionName = "POLIZAS", .VariableName = "FOLIO", .NumeroValue = 7})
        Dim Found As CLS_ProjectVariableInfo = Variables.GetProjectVariable("SINF", "POLIZAS", "SERIE")
        Assert.Equal(Id, Found.Id)
        Assert.Equal("PD-O'B", Variables.GetProjectVariable(Id).TextoValue)
        Assert.Equal(12.0, Variables.GetProjectVariable(Id).NumeroValue)
        Assert.Contains("nombre de la variable", Assert.ThrowsAny(Of Exception)(Function() Variables.Save(New CLS_ProjectVariableInfo With {.ProgramName = "SINF", .VariableName = Nothing})).Message)
        ' Reads and deletes go through the variables' own connection, also without a global configuration.
        [GLOBAL].CONFIG = Nothing
        Try
            Assert.Equal("PD-O'B", Variables.GetProjectVariable(Id).TextoValue)
            Assert.Contains(Variables.GetAllProjectVariables(), Function(v) v.Id = Id)
            Variables.Delete(Folio)
            Assert.Null(Variables.GetProjectVariable(Folio))
        Finally
            [GLOBAL].CONFIG = InstalledConfig
        End Try

        Dim Systems As New CLS_AccountingSystemBAL
        Dim SystemId As Integer = Systems.Save(New CLS_AccountingSystemInfo With {.Clave = "SC1", .Nombre = "Contabilidad general", .IdCatalogoCuentas = 4})
        Systems.Save(New CLS_AccountingSystemInfo With {.Clave = "SC2", .Nombre = "Consolidada"})
        Assert.Equal(2, Systems.GetEntityObjects().Count)
        Assert.Equal(SystemId, Systems.GetEntityObjects("SC1").Id)
        Assert.Equal(4, Systems.GetEntityObjects(SystemId).IdCatalogoCuentas)
        ' The last integrated month and year, entered on the book's screen, are kept whole.
        Dim Period As New CLS_BookDataset(CLS_AccountingSystemBAL.m_BookName, "CVE_ENC = " & SystemId)
        Period.HeaderTable.Rows(0)("UltimoMesIntegrado") = "12"
        Period.HeaderTable.Rows(0)("UltimoAnioIntegrado") = "2025"
        Period.Update()
        Assert.Equal("12", Scalar("SELECT UltimoMesIntegrado FROM eAccountingSystem WHERE CVE_ENC = " & SystemId))
        Assert.Equal("2025", Scalar("SELECT UltimoAnioIntegrado FROM eAccountingSystem WHERE CVE_ENC = " & SystemId))

        ' Policy capture configurations (their fields' configuration is hidden, so they are written by the data layer).
        Dim Policies As New CLS_PolicyBAL
        Dim PolicyId As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_PolicyDAL().Insert(
            New CLS_PolicyConfigInfo With {.Code = "PD", .Name = "Diario de O'Brien", .AccountingSystemId = SystemId})
        Call New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_PolicyDAL().Insert(New CLS_PolicyConfigInfo With {.Code = "PE", .Name = "Egresos"})
        Assert.Equal(2, Policies.GetAllConfigurations().Count)
        Assert.Equal(PolicyId, Policies.GetPolicyInfo("PD").Id)
        Assert.Equal("Diario de O'Brien", Policies.GetPolicyInfo(PolicyId).Name)
    End Sub

    ' Facturak: the general configuration and the series are read by their own data layer from the books the installer
    ' made (the invoices module writes them; here the engine does); a flag left empty reads as off.
    <Fact>
    Public Sub FacturakConfigurationAndPaymentSeriesAreRead()
        InstalledBooks()
        Dim Data As New CLS_BookDataset(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBook.m_BookName)
        Dim Row As DataRow = Data.HeaderTable.NewRow()
        Row("ID_CONFIG") = 5
        Row("MOSTRARFHAGENERARCFD") = 1
        Row("MODOAGENCIASAUTO") = 0
        Row("CHKFECONTABILIZACION") = 0
        Row("EN_PRODUCCION") = 1
        Row("REGIMEN_FISCAL") = "601"
        Data.HeaderTable.Rows.Add(Row)
        Data.Update()
        Dim Config = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL().GetGeneralConfiguracion()
        Assert.Equal(5, Config.Id)
        Assert.True(Config.MostrarFhaGenerarCFD)
        Assert.True(Config.CFDIEnProduccion)
        Assert.Equal("601", Config.RegimenFiscal)
        Data = New CLS_BookDataset(LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Facturak.CLS_GeneralConfigBook.m_BookName)
        Data.HeaderTable.Rows(0)("MODOAGENCIASAUTO") = DBNull.Value
        Data.Update()
        Assert.False(New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_GeneralConfigDAL().GetGeneralConfiguracion().ModoAgenciasAuto)
        AddRecords("Series_0", {"Id"}, {1}, {2})
        AddRecords("Asignacion_0", {"serie"}, {2}, {2})
        Dim Series As DataTable = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL().GetSeriesPAG()
        Assert.Equal(2, Series.Rows.Count)
        Assert.Equal(2, CInt(Series.Rows(0)("Id")))
        Assert.Equal(2, New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Facturak.CLS_SerieDAL().GetSeriesBookIds().Count)
    End Sub

    ' SQL triggers: two definitions are saved and read back by code and by Id.
    <Fact>
    Public Sub TriggerDefinitionsAreSavedAndReadBack()
        InstalledBooks()
        Dim Triggers As New CLS_TriggersSQL_BAL
        Dim Id As Integer = Triggers.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_TriggersSQL_Info With {
            .Code = "TRG1", .Name = "Bitácora de O'Brien", .BookNameTrigger = "CONTRATOS", .TriggerScript = "SELECT 1", .IsTriggerInserted = True})
        Triggers.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_TriggersSQL_Info With {.Code = "TRG2", .Name = "Otro", .BookNameTrigger = "VENTAS"})
        Dim Read = Triggers.GetEntityObjectsByCode("TRG1")
        Assert.Equal(Id, Read.Id)
        Assert.Equal("Bitácora de O'Brien", Read.Name)
        Assert.True(Read.IsTriggerInserted)
        Assert.Equal("VENTAS", Triggers.GetEntityObjects(Triggers.GetEntityObjectsByCode("TRG2").Id).BookNameTrigger)
    End Sub

    ' OLAP cube: two field settings are saved, found by cube and read back; one without a caption is refused.
    <Fact>
    Public Sub CubeFieldSettingsAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Id As Integer = CLS_OLAPCubeFieldCfg.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo With {
            .OLAPCubeId = 2, .FieldName = "Importe", .Caption = "Importe total"})
        CLS_OLAPCubeFieldCfg.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo With {.OLAPCubeId = 3, .FieldName = "Cliente", .Caption = "Cliente"})
        Dim Found = New CLS_OLAPCubeFieldCfg().FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo With {.OLAPCubeId = 2}).Single()
        Assert.Equal(Id, Found.Id)
        Assert.Equal("Importe total", CLS_OLAPCubeFieldCfg.GetEntityObject(Id).Caption)
        Assert.Contains("descripción del campo", Assert.ThrowsAny(Of Exception)(Function() CLS_OLAPCubeFieldCfg.Save(
            New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_OLAPCubeFieldsCfgInfo With {.OLAPCubeId = 2, .FieldName = "X"})).Message)
    End Sub

    ' e-layouts: two layouts are inserted and read back by their Id; an empty one is refused.
    <Fact>
    Public Sub LayoutsAreInsertedAndReadBack()
        InstalledBooks()
        Dim Layouts As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_eLayoutConfig_DAL
        Dim Id As Integer = Layouts.Insert(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_eLayoutConfig_Info With {
            .Name = "Nómina", .Description = "Layout de O'Brien", .FileExtention = "csv", .SeparationType = 1, .Separator = ",", .EndLine = "CRLF", .DecimalSeparator = "."})
        Dim Other As Integer = Layouts.Insert(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_eLayoutConfig_Info With {.Name = "Bancos", .FileExtention = "txt", .SeparationType = 2})
        Dim Read = Layouts.GetEntityObject(Id)
        Assert.Equal(Id, Read.Id)
        Assert.Equal("Layout de O'Brien", Read.Description)
        Assert.Equal(1, Read.SeparationType)
        Assert.Equal("txt", Layouts.GetEntityObject(Other).FileExtention)
        Assert.Contains("ObjetoEntidad", Assert.ThrowsAny(Of Exception)(Function() Layouts.Insert(Nothing)).Message)
    End Sub

    ' Contact directory: two directories are saved, found by code and read back by Id, and the help lists the public one;
    ' a second one with a code already taken is refused.
    <Fact>
    Public Sub ContactDirectoriesAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Directories As New CLS_ContactDirectoryConfigBAL
        Dim Id As Integer = Directories.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ContactDirectoryConfigInfo With {
            .Code = "PROV", .Name = "Proveedores de O'Brien", .BookId = 4, .IsPublic = True})
        Directories.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ContactDirectoryConfigInfo With {.Code = "CLI", .Name = "Clientes", .BookId = 5})
        Assert.Equal(Id, Directories.GetId("PROV"))
        Dim Read = Directories.GetDirectoryConfig(Id)
        Assert.Equal("Proveedores de O'Brien", Read.Name)
        Assert.True(Read.IsPublic)
        Assert.Equal(5, Directories.GetDirectoryConfig("CLI").BookId)
        Assert.Equal({"PROV"}, Directories.GetSimpleHelpTable().Rows.Cast(Of DataRow).Select(Function(r) r("Codigo").ToString().Trim()))
        Assert.Contains("Ya existe", Assert.ThrowsAny(Of Exception)(Function() Directories.Save(
            New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ContactDirectoryConfigInfo With {.Code = "PROV", .Name = "Otro", .BookId = 4})).Message)
    End Sub

    ' Buttons: two process buttons are saved, found by program, section and prompt and read back; one without a
    ' program is refused.
    <Fact>
    Public Sub ProcessButtonsAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Buttons As New CLS_Button
        Dim Id As Integer = Buttons.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {
            .ProgramName = "CONTRATOS", .ProgramSectionName = "Alta", .Prompt = "Imprimir", .Description = "Imprime el contrato de O'Brien", .StoredProcedure = "sp_imprime"})
        Buttons.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {.ProgramName = "CONTRATOS", .ProgramSectionName = "Alta", .Prompt = "Enviar"})
        Dim Found = Buttons.GetEntityObject("CONTRATOS", "Alta", "Imprimir")
        Assert.Equal(Id, Found.Id)
        Assert.Equal("Imprime el contrato de O'Brien", Buttons.GetEntityObject(Id).Description)
        Assert.Equal("Alta", Buttons.GetEntityObject(Id).ProgramSectionName)
        Assert.Equal(2, Buttons.FindBy(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {.ProgramName = "CONTRATOS"}).Count)
        Assert.ThrowsAny(Of Exception)(Function() Buttons.Save(New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {.ProgramSectionName = "Alta", .Prompt = "X"}))
    End Sub

    ' Dashboards: two dashboards are saved, found by name and read back by Id; one without a name is refused.
    <Fact>
    Public Sub DashboardsAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Dashboards As New CLS_DashboardBAL
        Dim Id As Integer = Dashboards.Save(New CLS_DashboardInfo With {.Name = "Ventas de O'Brien", .Description = "Ventas", .XMLName = "ventas.xml", .XMLContent = "<tablero/>"}, Nothing)
        Dashboards.Save(New CLS_DashboardInfo With {.Name = "Compras", .XMLName = "compras.xml", .XMLContent = "<tablero/>"}, Nothing)
        Assert.Equal(Id, Dashboards.GetId("Ventas de O'Brien"))
        Assert.Equal("<tablero/>", Dashboards.GetEntityObject(Id).XMLContent)
        Assert.Contains("nombre del Tablero", Assert.ThrowsAny(Of Exception)(Function() Dashboards.Save(New CLS_DashboardInfo With {.XMLName = "x.xml", .XMLContent = "<t/>"}, Nothing)).Message)
        ' An indented template is written out as well-formed XML; an Id without a dashboard has no parameters to check.
        Dim Indented As Integer = Dashboards.Save(New CLS_DashboardInfo With {.Name = "Indicadores", .XMLName = "indicadores.xml", .XMLContent = "<Graficos>" & vbCrLf & "  <Consultas/>" & vbCrLf & "</Graficos>"}, Nothing)
        Dim XmlFile As String = Dashboards.DownloadContentAsXMLFile(New CLS_DashboardInfo With {.Id = Indented}, IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N")))
        Assert.Equal("<Graficos><Consultas/></Graficos>", IO.File.ReadAllText(XmlFile))
        Assert.False(Dashboards.CheckParametersStatus(Indented + 100))
    End Sub

    ' Integrator subsets: the subsets of two integrators are saved, found by integrator and read back by Id.
    <Fact>
    Public Sub IntegratorSubsetsAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Subsets As New CLS_SubConjuntosIntegradorBAL
        Dim Id As Integer = Subsets.Save(New CLS_SubConjuntosIntegradorInfo With {.IntegradorId = 3, .SubconjuntoId = 9, .SubconjuntoName = "Clientes de O'Brien"})
        Subsets.Save(New CLS_SubConjuntosIntegradorInfo With {.IntegradorId = 4, .SubconjuntoId = 9, .SubconjuntoName = "Otros"})
        Assert.Equal(Id, Subsets.GetIdRelacion_IntegradorIdSubConjuntoId(3, 9))
        Assert.Equal(3, Subsets.GetEntityObject(Id).IntegradorId)
        Assert.Equal(1, Subsets.FindBy(New CLS_SubConjuntosIntegradorInfo With {.IntegradorId = 4}).Count)
    End Sub

    ' Integrator tabs: the tabs of an integrator are saved, found by integrator and name and read back by Id; a tab that is
    ' not given is refused.
    <Fact>
    Public Sub IntegratorTabsAreSavedFoundAndReadBack()
        InstalledBooks()
        Dim Tabs As New CLS_IntegradorPestanasBAL
        Dim Id As Integer = Tabs.Save(New CLS_IntegradorPestanasInfo With {.IdConfiguracion = 3, .PageName = "contactos", .PageDescription = "Contactos de O'Brien", .RelationFieldName = "Clave", .OrderIndex = 2, .BookId = 9})
        Tabs.Save(New CLS_IntegradorPestanasInfo With {.IdConfiguracion = 3, .PageName = "notas", .OrderIndex = 1})
        Assert.Equal(Id, Tabs.GetTabId_ByIntregadorIdAndTabName(3, "contactos"))
        Dim Read As CLS_IntegradorPestanasInfo = Tabs.GetEntityObject(Id)
        Assert.Equal("Contactos de O'Brien", Read.PageDescription)
        Assert.Equal(9, Read.BookId)
        Assert.Equal({"notas", "contactos"}, Tabs.FindBy(New CLS_IntegradorPestanasInfo With {.IdConfiguracion = 3}).Select(Function(t) t.PageName))
        Assert.Contains("objeto no nulo", Assert.ThrowsAny(Of Exception)(Function() Tabs.Save(Nothing)).Message)
    End Sub

    ' Complementary template controls: a control's insert takes the administrator, the project's first user, from the
    ' users of the project (its login marks the control, its initials the link); on a project without users it is
    ' refused. The statement itself is then refused by the server (README: its text values go unquoted, with Oracle's
    ' SYSDATE).
    <Fact>
    Public Sub ComplementaryControlTakesTheAdministratorFromTheProjectUsers()
        ProjectDatabases.Prepare("compctl")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "lvega", .Iniciales = "LVG"}
        Dim Controls As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_ComplementaryTemplateControls
        Dim Control As New CLS_ComplementaryTemplateControlInfo With {.Name = "btnCliente", .TemplateId = 4,
            .Relations = New List(Of CLS_ComplementaryTemplateControlRelationInfo) From {New CLS_ComplementaryTemplateControlRelationInfo("Clave", "@Cliente")}}
        Assert.Contains("No hay Usuario", Assert.ThrowsAny(Of Exception)(Function() Controls.Insert(Control)).Message)
        Call New CLS_USUARIO With {.Iniciales = "ADM", .Nombre = "Administrador", .Login = "admin", .Password = "Clave#1"}.InsertUser()
        Call New CLS_USUARIO With {.Iniciales = "OBR", .Nombre = "Ana O'Brien", .Login = "aobrien", .Password = "Clave#2"}.InsertUser()
        Dim Sent As String = Assert.ThrowsAny(Of Exception)(Function() Controls.Insert(Control)).Message
        Assert.Contains("INSERT INTO coen_compcontrols_bd", Sent)
        Assert.Contains("VALUES (''admin'', SYSDATE, ''LVG''", Sent)
        Assert.Contains("VALUES (''ADM'', SYSDATE", Sent)
    End Sub

    ''' <summary>The installed project with a module's default book verified through CLS_Book, as the module installers do.</summary>
    Private Shared Sub InstalledDefaultBook(Book As Func(Of CLS_BookStructure))
        InstalledBooks()
        Dim Created As Boolean
        Assert.True(New CLS_Book().VerifyBookStruct(Book(), Created) > 0)
    End Sub

    ' Clients: two clients are saved, found by RFC and read back by Id; an empty client is refused.
    <Fact>
    Public Sub ClientsAreSavedFoundAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.Client().GetClientsBookStructure("CRM"))
        Dim Clients As New DefaultBooks.Client
        Dim Id As Integer = Clients.Save(New DefaultBooks.CLS_ClientInfo With {.Clave = "C01", .RFC = "VNO010101AB1", .RazonSocial = "Viajes O'Brien", .CodigoPostal = "64000"})
        Clients.Save(New DefaultBooks.CLS_ClientInfo With {.Clave = "C02", .RFC = "TNO020202CD2", .RazonSocial = "Turismo Norte"})
        Dim Found As DefaultBooks.CLS_ClientInfo = Clients.GetClient("VNO010101AB1")
        Assert.Equal(Id, Found.Id)
        Assert.Equal("Viajes O'Brien", Clients.GetClient(CLng(Id)).RazonSocial)
        Assert.Equal("64000", Found.CodigoPostal)
        Assert.Contains("vacío", Assert.ThrowsAny(Of Exception)(Function() Clients.Save(Nothing)).Message)
    End Sub

    ' Countries: on the installed countries book, still without countries, a search by name or by nothing finds none.
    <Fact>
    Public Sub CountrySearchOnTheCountriesBookFindsNoneWhenEmpty()
        InstalledDefaultBook(Function() New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Country().GetBookStructure("CRM"))
        Dim Countries As Func(Of String, Object) = Function(Name) LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Country.FindBy(
            New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Country With {.Name04 = Name})
        Assert.Null(Countries("México"))
        Assert.Null(Countries(String.Empty))
    End Sub

    ' Branches: on the installed branches book a branch is stored, read back by its Id and found by its city; a new
    ' branch saved twice is stored once and updated.
    <Fact>
    Public Sub BranchesAreSavedFoundAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.Sucursal().GetSucursalBookStructure("CRM"))
        Dim Id As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal With {.Nombre = "Centro O'Brien", .Calle = "Juárez", .Municipio = "Monterrey", .CP = 64000}.Insert()
        Dim Read As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal(Id)
        Assert.Equal("Centro O'Brien", Read.Nombre)
        Assert.Equal(64000, Read.CP)
        Dim Found = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal.FindBy(
            New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal With {.Municipio = "Monterrey"})
        Assert.Equal(Id, Assert.Single(Found).Id)
        ' A new branch saved twice is stored once: the first Save gives it the new record's Id, the second updates that record.
        Dim Branch As New DefaultBooks.Sucursal With {.Nombre = "Norte", .Municipio = "Apodaca"}
        Dim BranchId As Integer = Branch.Save()
        Assert.Equal(BranchId, Branch.Id)
        Branch.Telefono = "8181234567"
        Branch.Save()
        Found = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal.FindBy(
            New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.Sucursal With {.Municipio = "Apodaca"})
        Assert.Equal("8181234567", Assert.Single(Found).Telefono)
    End Sub

    ' Suppliers: two suppliers are saved, found by RFC and read back by Id.
    <Fact>
    Public Sub SuppliersAreSavedFoundAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.CLS_SupplierBAL().GetBookStructure("CRM"))
        Dim Suppliers As New DefaultBooks.CLS_SupplierBAL
        Dim Id As Integer = Suppliers.Save(New DefaultBooks.CLS_SupplierInfo With {.Clave = "P01", .RFC = "PAP010101AB1", .RazonSocial = "Papelera O'Brien", .CveCtaContableExtra = "2101"})
        Suppliers.Save(New DefaultBooks.CLS_SupplierInfo With {.Clave = "P02", .RFC = "TRA020202CD2", .RazonSocial = "Transportes"})
        Assert.Equal(Id, Suppliers.GetEntityObjectByRfc("PAP010101AB1").Id)
        Dim Read As DefaultBooks.CLS_SupplierInfo = Suppliers.GetSupplier(Id)
        Assert.Equal("Papelera O'Brien", Read.RazonSocial)
        Assert.Equal("2101", Read.CveCtaContableExtra)
        Assert.Equal(2, Suppliers.GetSuppliers().Count)
    End Sub

    ' Employees: two employees are saved, found by RFC and by number and read back by Id; an empty one is refused.
    <Fact>
    Public Sub EmployeesAreSavedFoundAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.CLS_EmployeeBAL().GetEmployeeBookStructure("Nomina"))
        Dim Employees As New DefaultBooks.CLS_EmployeeBAL
        Dim Id As Integer = Employees.Save(New DefaultBooks.CLS_EmployeeInfo With {.RFC = "VEGL800101AB1", .Nombre = "Laura O'Brien", .NumEmpleado = "101", .Puesto = "Contadora", .FechaInicioRelLaboral = New Date(2020, 1, 6)})
        Employees.Save(New DefaultBooks.CLS_EmployeeInfo With {.RFC = "PEAN810202CD2", .Nombre = "Andrés Pérez", .NumEmpleado = "102", .FechaInicioRelLaboral = New Date(2021, 3, 1)})
        Assert.Equal(Id, Employees.GetEmployee("VEGL800101AB1").Id)
        Assert.Equal("Andrés Pérez", Employees.GetEmployeeByNumEmpleado("102").Nombre)
        Assert.Equal("Contadora", Employees.GetEmployee(CLng(Id)).Puesto)
        Assert.ThrowsAny(Of Exception)(Function() Employees.Save(Nothing))
    End Sub

    ' Company: the company record is saved and read back with its fiscal address; a second record is numbered after it.
    <Fact>
    Public Sub CompanyIsSavedAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.CLS_CompaniaBAL().GetCompanyInfoBookStructure("Facturak"))
        Dim Company As New DefaultBooks.CLS_CompaniaBAL
        Dim Info As New DefaultBooks.CLS_CompaniaInfo With {.Rfc = "AAA010101AAA", .RazonSocial = "Hoteles O'Brien", .Telefono = "8181818181"}
        Info.DomicilioFical.Calle = "Hidalgo"
        Info.DomicilioFical.CodigoPostal = "64000"
        Dim Id As Integer = Company.Save(Info)
        Dim Second As Integer = Company.Save(New DefaultBooks.CLS_CompaniaInfo With {.Rfc = "BBB020202BBB", .RazonSocial = "Otra"})
        Dim Read As DefaultBooks.CLS_CompaniaInfo = Company.GetCompaniaInfo()
        Assert.Equal(Id, Read.Id)
        Assert.Equal("Hoteles O'Brien", Read.RazonSocial)
        Assert.Equal("Hidalgo", Read.DomicilioFical.Calle)
        Assert.Equal(Second, Company.GetDocumentNumber())
    End Sub

    ' Chart of accounts: an account and its subaccount are saved with their levels and read back by key and by Id, and
    ' the subaccount gives its parent's key; an automatic subaccount is made for document 5 without a book dataset; an
    ' account that is not given is refused.
    <Fact>
    Public Sub AccountsAreSavedWithTheirLevelsAndReadBack()
        InstalledDefaultBook(Function() New DefaultBooks.CLS_CuentaContableBAL().GetBookStructure("Sinf"))
        Dim Accounts As New DefaultBooks.CLS_CuentaContableBAL
        Dim Major As New DefaultBooks.CLS_CuentaContableInfo With {.CveCtaContable = "1120000000", .Descripcion = "Bancos de O'Brien", .NivelSum = 1, .CategoriaCuenta = "A"}
        Major.Id = Accounts.Save(Major, Nothing)
        Dim Id As Integer = Accounts.Save(New DefaultBooks.CLS_CuentaContableInfo With {.CveCtaContable = "1120000001", .Descripcion = "Banco Norte", .NivelSum = 2, .EsDolares = True}, Major)
        Dim Read As DefaultBooks.CLS_CuentaContableInfo = Accounts.GetCuentaInfo("1120000001")
        Assert.Equal(Id, Read.Id)
        Assert.Equal(Major.Id, Read.IdCuentaPadre)
        Assert.Equal("1120000000", Read.Nivel1)
        Assert.Equal("Banco Norte", Read.TextoNivel2)
        Assert.True(Read.EsDolares)
        Assert.Equal("Bancos de O'Brien", Accounts.GetCuentaInfo(Major.Id).Descripcion)
        Assert.Equal("1120000000", Accounts.GetCuentaPadre("1120000001", 1))
        Accounts.HelperDataTable = New DataTable()
        Accounts.HelperDataTable.Columns.Add("Codigo_Cuenta")
        Assert.Equal("1120000005", Accounts.AltaCuenta_Automatica(Nothing, Major, 5, "", "", "A", ""))
        Assert.Equal(Major.Id, Accounts.GetCuentaInfo("1120000005").IdCuentaPadre)
        Assert.Contains("No se encontró el registro", Assert.ThrowsAny(Of Exception)(Function() Accounts.Save(Nothing, Nothing)).Message)
    End Sub

    ' Products: two products are inserted, found by code and read back by Id (the price, a decimal field, with its cents).
    <Fact>
    Public Sub ProductsAreInsertedFoundAndReadBack()
        InstalledBooks()
        Dim Products As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_ProductDAO
        Dim Id As Integer = Products.Insert(New DefaultBooks.CLS_ProductInfo With {.Code = "P01", .Name = "Café de O'Brien", .Price = 35.5D})
        Products.Insert(New DefaultBooks.CLS_ProductInfo With {.Code = "P02", .Name = "Té"})
        Assert.Equal(Id, CInt(Products.GetEntityObject("P01").Id))
        Dim Read As DefaultBooks.CLS_ProductInfo = Products.GetEntityObject(CLng(Id))
        Assert.Equal("Café de O'Brien", Read.Name)
        Assert.Equal(35.5D, Read.Price)
        Assert.Equal(2, Products.FindBy(New DefaultBooks.CLS_ProductInfo()).Count)
    End Sub

    ' Workers: two workers (the second inactive, under the first) are saved and read back by Id (with the credit days);
    ' with the books the search and the tree join, both are listed by name and one by the start of its name, the tree's
    ' root is the active one, and the tree's production counts the sales up to the end of the last day.
    ' Found by country both are live; once the second is deleted as the engine deletes records, only the first. An empty
    ' worker is refused.
    <Fact>
    Public Sub WorkersAreSavedSearchedAndReported()
        InstalledDefaultBook(Function() New DefaultBooks.Trabajador().GetClientsBookStructure("Nomina"))
        For Each Joined As String In {"eTrabajadorCampain", "eApunte", "eTrabajadorTree", "eTrabajador_Contacto"}
            UserBook(Joined, {"Id", "NUMERO"})
        Next
        UserBook("eVentasTransaccion", {"Id", "NUMERO"}, {"HotelId", "NUMERO"}, {"Fecha", "FECHA"}, {"VentaSinIva", "NUMERO"})
        UserBook("eEmpresa", {"Id", "NUMERO"}, {"EmpresaId", "NUMERO"})
        UserBook("eRSV_CentroConsumo", {"Id", "NUMERO"}, {"Name05", "TEXTO"})
        UserBook("eEstate", {"Id", "NUMERO"}, {"Name05", "TEXTO"})
        Dim Workers As New DefaultBooks.Trabajador
        Dim Id As Integer = Workers.Save(New DefaultBooks.CLS_ClientInfo With {.Clave = "T01", .RFC = "VEGL800101AB1", .NombreComercial = "Laura O'Brien", .Pais = "México", .Email = "lvg@minetra.test", .IsActive = True, .DiasCredito = 30})
        Dim Second As Integer = Workers.Save(New DefaultBooks.CLS_ClientInfo With {.Clave = "T02", .RFC = "PEAN810202CD2", .NombreComercial = "Andrés Pérez", .Pais = "México", .EmpresaPadre = Id})
        Dim Read As DefaultBooks.CLS_ClientInfo = Workers.GetTrabajador(Id)
        Assert.Equal("Laura O'Brien", Read.NombreComercial)
        Assert.Equal("lvg@minetra.test", Read.Email)
        Assert.True(Read.IsActive)
        Assert.Equal(30, Read.DiasCredito)

        Dim Names As Func(Of DataTable, String()) = Function(t) t.Rows.Cast(Of DataRow).Select(Function(r) r("NombreComercial").ToString().Trim()).ToArray()
        Assert.Equal({"Andrés Pérez", "Laura O'Brien"}, Names(Workers.GetSimpleSearchTable("", "", "", 0, 0, 0, 0, "", 0, 0, "", 0)))
        Assert.Equal({"Laura O'Brien"}, Names(Workers.GetSimpleSearchTable("Lau", "", "", 0, 0, 0, 0, "", 0, 0, "", 0)))
        Dim Root As DataRow = Workers.GetSimpleTreeReport().Rows.Cast(Of DataRow).Single()
        Assert.Equal(Id, CInt(Root("TrabajadorId")))
        Assert.Equal(0, CInt(Root("ParentId")))
        Dim Created As Boolean
        Call New CLS_Book().VerifyBookStruct(LORVAVEX.MINETRA.CoreFoundation.Front.BusinessLayer.CLS_GeneralConfigBAL.GetBookStructure("CRM"), Created)
        LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_GeneralConfigDAL.Insert(New LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects.CLS_GeneralConfigInfo With {
            .FR240010BookId = UserBook("EMPRESAS", {"Id", "NUMERO"}, {"Clave", "TEXTO"}, {"NombreComercial", "TEXTO"})})
        AddRecords("EMPRESAS", {"Id", "Clave", "NombreComercial"}, {7, "T01", "Cadena Norte"})
        AddRecords("eVentasTransaccion", {"Id", "HotelId", "Fecha", "VentaSinIva"}, {1, Id, New Date(2026, 3, 9, 23, 59, 30), 1500}, {2, Id, New Date(2026, 3, 10), 900})
        Assert.Equal({0D, 1500D}, Workers.GetTrabajadorTreeProduction(0, New Date(2026, 3, 1), New Date(2026, 3, 9)).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Total"))).OrderBy(Function(t) t))

        Dim Country As New DefaultBooks.CLS_ClientInfo With {.Pais = "México"}
        Assert.Equal(2, Workers.FindBy(Country).Count)
        Dim Deleted As New CLS_Book_Document(New CLS_Book().GetBook(DefaultBooks.Trabajador.BookName))
        Deleted.SetNumDocto(Second)
        Deleted.Delete()
        Assert.Equal(Id, Workers.FindBy(Country).Single().Id)
        Assert.Contains("no ha sido inicializado", Assert.ThrowsAny(Of Exception)(Function() Workers.Save(Nothing)).Message)
    End Sub

    ''' <summary>A book the user makes (its header table named after it) with the given fields (name, type), through CLS_Book.</summary>
    Private Shared Function UserBook(Name As String, ParamArray Fields As String()()) As Integer
        Dim Template As New CLS_Template With {.Description = Name, .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic, .Fields = New CLS_Template_Field_Collection}
        For Each Field As String() In Fields
            Template.Fields.Add(New CLS_Template_Fields With {.FieldName = Field(0), .Description = Field(0), .FieldType = Field(1), .SectionType = "E"c, .Length = 50})
        Next
        Dim Book As New CLS_BookInfo With {.Name = Name, .Description = Name, .HeaderTableName = Name, .DetailTableName = Name & "_Detalle", .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}
        Return New CLS_Book().CreateBook(New CLS_BookStructure(Name, Book, String.Empty, Template))
    End Function

    ''' <summary>Records in a book's header table (values in the order of the fields), through the engine's book dataset.</summary>
    Private Shared Sub AddRecords(Book As String, Fields As String(), ParamArray Records As Object()())
        Dim Data As New CLS_BookDataset(Book)
        For Each Record As Object() In Records
            Dim Row As DataRow = Data.HeaderTable.NewRow()
            For i As Integer = 0 To Fields.Length - 1
                Row(Fields(i)) = Record(i)
            Next
            Data.HeaderTable.Rows.Add(Row)
        Next
        Data.Update()
    End Sub

    ' Front general configuration and statistics: the configuration saved with Insert reads back with its Id (the record's
    ' key, IdReg) and book ids and Update changes it; with the books it names, the workers' statistics report returns its
    ' rows for two statistics codes (a day of last year's same month not in the month), and the front's report finds
    ' the first code's column, then stops at its hidden statement (README); an empty first code is refused by both.
    <Fact>
    Public Sub FrontConfigurationIsSavedAndTheStatisticsReportsRead()
        ProjectDatabases.Prepare("stats")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Created As Boolean
        Call New CLS_Book().VerifyBookStruct(LORVAVEX.MINETRA.CoreFoundation.Front.BusinessLayer.CLS_GeneralConfigBAL.GetBookStructure("CRM"), Created)
        Call New CLS_Book().VerifyBookStruct(New DefaultBooks.Trabajador().GetClientsBookStructure("Nomina"), Created)
        Dim Config As New LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects.CLS_GeneralConfigInfo With {
            .TabConfBookId = UserBook("ESTADISTICAS", {"Clave", "TEXTO"}, {"StatCode", "TEXTO"}, {"HotelId", "NUMERO"}, {"Estab", "NUMERO"}, {"estIndex", "NUMERO"}, {"Venta", "NUMERO"}),
            .FR240010BookId = UserBook("EMPRESAS", {"Id", "NUMERO"}, {"Clave", "TEXTO"}, {"NombreComercial", "TEXTO"}, {"NumHab", "NUMERO"}, {"IdCadenaHotelera", "NUMERO"},
                                       {"Fecha", "FECHA"}, {"estadistica1", "TEXTO"}, {"estadistica2", "TEXTO"})}
        Dim Id As Integer = LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_GeneralConfigDAL.Insert(Config)
        Dim Read As LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects.CLS_GeneralConfigInfo = LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_GeneralConfigDAL.GetEntityObject()
        Assert.Equal(Id, Read.Id)
        Assert.Equal(Config.FR240010BookId, Read.FR240010BookId)
        Read.Tab_EstBookId = UserBook("TABEST", {"Clave", "TEXTO"}, {"IdHotel", "NUMERO"})
        LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_GeneralConfigDAL.Update(Read)
        Assert.Equal(Read.Tab_EstBookId, LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_GeneralConfigDAL.GetEntityObject().Tab_EstBookId)

        UserBook("eHistorial", {"Id", "NUMERO"}, {"IdHotel", "NUMERO"}, {"Valor", "NUMERO"})
        UserBook("eVentasTransaccion", {"Id", "NUMERO"}, {"IdHotel", "NUMERO"}, {"VentaSinIva", "NUMERO"})
        Dim Workers As New DefaultBooks.Trabajador
        Dim Hotel As Integer = Workers.Save(New DefaultBooks.CLS_ClientInfo With {.Clave = "T01", .RFC = "VEGL800101AB1", .NombreComercial = "Laura O'Brien"})
        AddRecords("ESTADISTICAS", {"Clave", "StatCode", "HotelId", "Estab", "estIndex", "Venta"}, {"OCC", "OCC", Hotel, Hotel, 1, 7}, {"ADR", "ADR", Hotel, Hotel, 2, 8})
        AddRecords("EMPRESAS", {"Id", "Clave", "NombreComercial", "NumHab", "Fecha", "estadistica1", "estadistica2"}, {Hotel, "H01", "Hotel O'Brien", 120, New Date(2026, 3, 2), "S1", "S2"})
        AddRecords("TABEST", {"Clave", "IdHotel"}, {"S1", Hotel}, {"S2", Hotel})
        AddRecords("eHistorial", {"Id", "IdHotel", "Valor"}, {1, Hotel, 80})
        AddRecords("eVentasTransaccion", {"Id", "IdHotel", "VentaSinIva"}, {1, Hotel, 1500}, {2, Hotel, 900})

        Dim CloseDate As New Date(2026, 3, 9)
        Dim Report As DataTable = Workers.GetStatisticReport(CloseDate, Hotel, "OCC", "ADR")
        Assert.Equal({1500D, 900D}, Report.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("VENTA"))))
        Assert.Equal("S1", Report.Rows(0)("IDCORE").ToString.Trim)
        Assert.Equal("Hotel O'Brien", Report.Rows(0)("HOTEL").ToString.Trim)
        AddRecords("EMPRESAS", {"Id", "Fecha", "estadistica1"}, {Hotel, New Date(2025, 3, 2), "S1"})
        Report = Workers.GetStatisticReport(CloseDate, Hotel, "OCC", "ADR")
        Assert.Equal({0, 0}, Report.Rows.Cast(Of DataRow).Where(Function(r) CDate(r("FECHA")).Year = 2025).Select(Function(r) CInt(r("MES"))))
        Assert.Contains("codigo ID estadistica 1", Assert.ThrowsAny(Of Exception)(Function() Workers.GetStatisticReport(CloseDate, Hotel, "", "ADR")).Message)
        Assert.Contains("Invalid arguments", Assert.ThrowsAny(Of Exception)(Function() LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_StatisticReportsDAL.GetStatisticReport(CloseDate, Hotel, "OCC", "ADR")).Message)
        Assert.Contains("GuestShows", Assert.ThrowsAny(Of Exception)(Function() LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_StatisticReportsDAL.GetStatisticReport(CloseDate, Hotel, "RevPAR", "ADR")).Message)
        Assert.Contains("cannont be empty", Assert.ThrowsAny(Of Exception)(Function() LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer.CLS_StatisticReportsDAL.GetStatisticReport(CloseDate, Hotel, "", "ADR")).Message)
    End Sub

    ' Job: a module's default book is verified through CLS_Book: the first time it is created (template, CL_LIBROS
    ' row, tables) and its default book verifies its helps; the second time the existing book is found.
    <Fact>
    Public Sub DefaultBookIsCreatedOnceThroughTheBookStructure()
        ProjectDatabases.Prepare("defbook")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Books As New CLS_Book
        Dim Created As Boolean
        Dim Id As Integer = Books.VerifyBookStruct(New DefaultBooks.CLS_PresupuestoBAL().GetBookStructure("Sinf"), Created)
        Assert.True(Id > 0)
        Assert.True(Created)
        Assert.True(SqlHelper.TableExists("ePresupuesto", [GLOBAL].CONFIG.SystemConnectionString))
        Assert.Equal(Id, Books.VerifyBookStruct(New DefaultBooks.CLS_PresupuestoBAL().GetBookStructure("Sinf"), Created))
        Assert.False(Created)
        ' Its template is saved again when the version is newer: "1.10" after "1.9" adds the new field's column.
        For Each Version As String In {"1.9", "1.10"}
            Dim Newer As CLS_BookStructure = New DefaultBooks.CLS_PresupuestoBAL().GetBookStructure("Sinf")
            Newer.Template.Version = Version
            If Version = "1.10" Then Newer.Template.Fields.Add(New CLS_Template_Fields With {.FieldName = "Revision", .Description = "Revision", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 20})
            Books.VerifyBookStruct(Newer, Created)
        Next
        Assert.True(SqlHelper.GetTableWithNoData("[ePresupuesto]", [GLOBAL].CONFIG.SystemConnectionString).Columns.Contains("Revision"))
    End Sub

    ''' <summary>A book "CONTRATOS" with its own header and detail tables, created through CLS_Book.</summary>
    Friend Shared Function NewContractsBook() As Integer
        ProjectDatabases.Prepare("record")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Fields As New CLS_Template_Field_Collection
        Fields.Add(New CLS_Template_Fields With {.FieldName = "Contrato", .Description = "Contrato", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 50})
        Dim Template As New CLS_Template With {.Description = "CONTRATOS", .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic, .Fields = Fields}
        Dim Book As New CLS_BookInfo With {.Name = "CONTRATOS", .Description = "Contratos", .HeaderTableName = "CONTRATOS", .DetailTableName = "CONTRATOS_Detalle",
                                           .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}
        Return New CLS_Book().CreateBook(New CLS_BookStructure("CONTRATOS", Book, String.Empty, Template))
    End Function

    ' Job: a document (header and two detail lines) is saved through CLS_Book_Document; its number is the header's key,
    ' and the document is read back by that number with its lines tied to the header.
    <Fact>
    Public Sub DocumentIsSavedAndReadBackByItsNumber()
        Dim BookId As Integer = NewContractsBook()
        Dim User As New CLS_USUARIO With {.Iniciales = "ADM", .Nombre = "Administrador", .Login = "admin", .Password = "Clave#1"}
        User.InsertUser()
        Dim Doc As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
        Doc.dtEnc.Rows.Add(Doc.dtEnc.NewRow())
        Doc.dtDet.Rows.Add(Doc.dtDet.NewRow())
        Doc.dtDet.Rows.Add(Doc.dtDet.NewRow())
        Dim Number As Integer = Doc.Save()
        Assert.True(Number > 0)
        Assert.Equal(Number, Doc.HDRId)

        Dim Read As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
        Read.SetNumDocto(Number)
        Assert.Equal(1, Read.dtEnc.Rows.Count)
        Assert.Equal(BookId, CInt(Read.dtEnc.Rows(0)("CVE_BLOQ")))
        Assert.Equal("admin", Read.dtEnc.Rows(0)("USUARIO").ToString().Trim())
        Assert.Equal(2, Read.dtDet.Rows.Count)
        For Each Line As DataRow In Read.dtDet.Rows
            Assert.Equal(Read.dtEnc.Rows(0)("CVE_ENC"), Line("CVE_ENC"))
        Next

        ' With no user signed in, a document is saved and deleted too (under the system user).
        Dim Previous = [GLOBAL].gUsuario
        Try
            [GLOBAL].gUsuario = Nothing
            Dim Unsigned As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
            Unsigned.dtEnc.Rows.Add(Unsigned.dtEnc.NewRow())
            Dim Second As Integer = Unsigned.Save()
            Assert.True(Second > Number)
            Dim Gone As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
            Gone.SetNumDocto(Second)
            Gone.Delete()
            Gone.SetNumDocto(Second)
            Assert.Equal(0, Gone.dtEnc.Rows.Count)
        Finally
            [GLOBAL].gUsuario = Previous
        End Try
    End Sub

    ' Job: rows added to a book's dataset are stored with the book's key and the user, and a dataset opened with a
    ' filter reads only the rows that are not deleted and meet it.
    <Fact>
    Public Sub BookDatasetStoresRowsAndReadsThemWithAFilter()
        Dim BookId As Integer = NewContractsBook()
        Dim Data As New CLS_BookDataset("CONTRATOS")
        For Each Parent As Integer In {7, 8}
            Dim Row As DataRow = Data.HeaderTable.NewRow()
            Row("NUMDOCPADRE") = Parent
            Data.HeaderTable.Rows.Add(Row)
        Next
        Data.Update()

        Dim Read As New CLS_BookDataset("CONTRATOS", "NUMDOCPADRE = 8")
        Assert.Equal(1, Read.HeaderTable.Rows.Count)
        Assert.Equal(BookId, CInt(Read.HeaderTable.Rows(0)("CVE_BLOQ")))
        Assert.Equal("admin", Read.HeaderTable.Rows(0)("USUARIO").ToString().Trim())
        Assert.Equal(2, New CLS_BookDataset("CONTRATOS").HeaderTable.Rows.Count)
    End Sub

    ' Job: a help over a book's table is saved, found by its Id, lists the table's values and tells which exist (also
    ' a value two records hold).
    <Fact>
    Public Sub HelpIsSavedAndListsItsTable()
        NewContractsBook()
        Dim Helps As New CLS_HELP
        Dim Id As Integer = Helps.Save(New CLS_TabEstInfo With {.Code = "LIBROS", .Description = "Libros del proyecto", .TableName = "CL_LIBROS",
                                                              .Field1 = "Nombre", .Field2 = "Descripcion", .Header1 = "Libro", .Header2 = "Descripción"})
        Assert.True(Id > 0)
        Dim Help As CLS_TabEstInfo = Helps.GetHelp(Id)
        Assert.Equal("CL_LIBROS", Help.TableName)
        Assert.Equal(Id, Helps.GetHelpId("LIBROS"))
        Dim Table As DataTable = Helps.GetHelpTable(Help, Nothing)
        Assert.Equal("CONTRATOS", Table.Rows(0)("Nombre").ToString())
        Assert.True(Helps.ChkifExistsinHelp(Help, "CONTRATOS"))
        Assert.False(Helps.ChkifExistsinHelp(Help, "VENTAS"))
        ' The first designer's help (bck_tab_est) is read back with its key and tells which values exist.
        Dim FirstHelp As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TAB_EST With {.CLAVE = "LIBROS", .DESCRIP = "Libros", .TABNOM = "CL_LIBROS", .CAMPO1 = "Nombre"}
        Dim FirstRead As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TAB_EST(FirstHelp.insert())
        Assert.Equal("LIBROS", FirstRead.CLAVE)
        Assert.True(FirstRead.ExisteenAyuda("CONTRATOS"))
        Assert.False(FirstRead.ExisteenAyuda("VENTAS"))
        Dim Data As New CLS_BookDataset("CONTRATOS")
        Data.HeaderTable.Rows.Add(Data.HeaderTable.NewRow())
        Data.HeaderTable.Rows.Add(Data.HeaderTable.NewRow())
        Data.Update()
        Assert.True(Helps.ChkifExistsinHelp(New CLS_TabEstInfo With {.TableName = "CONTRATOS", .Field1 = "USUARIO"}, "admin"))
    End Sub

    ' Job: a note on a book's document is saved, read back by table and number, and changed.
    <Fact>
    Public Sub NoteIsSavedReadBackAndChanged()
        ProjectDatabases.Prepare("note")
        Dim Note As New CLS_Notes("CONTRATOS", 5)
        Assert.Equal(String.Empty, Note.Note)
        Note.TableName = "CONTRATOS"
        Note.Num_Doc = 5
        Note.Note = "Revisar la firma de O'Brien"
        Note.Save()
        Dim Read As New CLS_Notes("CONTRATOS", 5)
        Assert.Equal("Revisar la firma de O'Brien", Read.Note)
        Read.Note = "Firmado"
        Read.Save()
        Assert.Equal("Firmado", New CLS_Notes("CONTRATOS", 5).Note)
        Assert.Equal(String.Empty, New CLS_Notes("CONTRATOS", 6).Note)
    End Sub

    ' Job: session variables are stored under the session, read back by name in any case, overwritten, and gone once
    ' the session is closed.
    <Fact>
    Public Sub SessionVariablesLiveUntilTheSessionCloses()
        ProjectDatabases.Prepare("sess")
        Dim Session As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_SESS_VARS("41")
        Dim Found As Boolean
        Session.putVar("total", " 150 ")
        Assert.Equal("150", Session.getVar(" TOTAL ", Found))
        Assert.True(Found)
        Session.putVar("Total", "O'Brien")
        Assert.Equal("O'Brien", Session.getVar("total", Found))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM VARS WHERE IdSession = '41'")))
        Session.closeSession()
        Assert.Equal(String.Empty, Session.getVar("total", Found))
        Assert.False(Found)
    End Sub

    ' Job: a user's workspace session (prompts, filter, query) is saved, found by report and user, loaded by its Id
    ' and changed.
    <Fact>
    Public Sub WorkspaceSessionIsSavedFoundAndChanged()
        ProjectDatabases.Prepare("wsess")
        Dim Session As New CLS_SessionWorkSpace With {.ReportId = 12, .UserInitials = "ADM", .Chain = "Cliente = 'O''Brien'",
                                                       .SqlStatement = "SELECT * FROM CONTRATOS", .FilterSelection = "Importe > 10", .ActualPrompts = "Mes=3"}
        Dim Id As Integer = Session.Save()
        Assert.True(Id > 0)
        Dim Found As CLS_SessionWorkSpace = CLS_SessionWorkSpace.FindBy(New CLS_SessionWorkSpace With {.ReportId = 12, .UserInitials = "ADM"}).Single()
        Assert.Equal(Id, Found.Id)
        Assert.Equal("SELECT * FROM CONTRATOS", Found.SqlStatement)
        Dim Loaded As New CLS_SessionWorkSpace(Id)
        Assert.Equal("Cliente = 'O''Brien'", Loaded.Chain)
        Loaded.FilterSelection = "Importe > 20"
        Loaded.Save()
        Assert.Equal("Importe > 20", New CLS_SessionWorkSpace(Id).FilterSelection)
    End Sub

End Class
