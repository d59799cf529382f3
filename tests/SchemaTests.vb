Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports ProjectBAL = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

''' <summary>
''' The project databases made by the project's own setup (tests/ProjectDatabases.vb) on the SQL Server stand-in, and
''' the jobs that first need them.
''' </summary>
Public Class SchemaTests
    Private Shared Function Cs(Database As String) As String
        Return SqlHelper.BuildSQLConnectionString(ProjectDatabases.Server, ProjectDatabases.User, ProjectDatabases.Password, Database)
    End Function

    Private Shared Function Names(Database As String, Sql As String) As HashSet(Of String)
        Dim Result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each Row As DataRow In SqlHelper.ExecuteDatatable(Sql, Cs(Database)).Rows
            Result.Add(Row(0).ToString())
        Next
        Return Result
    End Function

    Private Shared Sub AssertAll(Expected As IEnumerable(Of String), Found As HashSet(Of String), Database As String)
        Dim Missing As String = String.Join(", ", Expected.Where(Function(n) Not Found.Contains(n)))
        Assert.True(Missing = String.Empty, Database & " lacks " & Missing)
    End Sub

    Private Shared Function StructTables(Tables As DataSet) As IEnumerable(Of String)
        Return Tables.Tables.Cast(Of DataTable)().Select(Function(t) t.TableName)
    End Function

    ' Job: CLS_Project creates the four project databases from a CLS_ProjectInfo and verifies three of them; together
    ' with the field catalogue and the licence database they hold every table, view, procedure and function the code
    ' names, and the rows the program needs to start.
    <Fact>
    Public Sub SetupPathCreatesEveryTableAndProcedure()
        Dim LicenseDatabase As String = Nothing
        Dim Info As CLS_ProjectInfo = ProjectDatabases.Prepare("schema", LicenseDatabase)

        Dim EbookTables = Names(Info.EbookDatabase, "SELECT name FROM sys.tables UNION ALL SELECT name FROM sys.views")
        AssertAll(StructTables(LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_EBOOKSTRUCT.getTableStruct()), EbookTables, Info.EbookDatabase)
        AssertAll({"CL_LIBROS", "TB_CONF_DOC", "DOC_CVE02", "DOC_GRL01", "Doc_Num03", "dtic_sch_doc", "dtic_sec_tpl", "eBOOK_AREAS",
                   "ebook_documentos_capturados_enc", "ebook_documentos_capturados_details", "CNF_REPORTES", "cfg_tab_est",
                   "VW_PROCNASA", "FileAttach", "Bitacora", "CONF20", "BLOQUE", "TEMPLATECONF", "PROCNASALOCALLICENSE"}, EbookTables, Info.EbookDatabase)
        AssertAll({"MINETRA_CORE_CFG_DOCS_GRL01_INSERT", "MINETRA_CORE_CFG_DOCS_GRL01_UPDATE", "MINETRA_CORE_CFG_DOCS_GRL01_DELETE",
                   "MINETRA_CORE_CFG_DOCS_GRL01_BY_PK", "MINETRA_CORE_CFG_DOCS_GRL01_FINDBY", "MINETRA_CORE_CFG_DOCS_GRL01_HELP_FINDBY",
                   "SP_TB_CONF_REL_DS_doc_delete_record", "SP_TB_CONF_REL_DS_doc_delete_record_logic", "usp_Change_BookId",
                   "usp_Restore_table_Name", "usp_RPT_CNF_REPORTES_GET_SIMPLE_HELP", "Proc_CGA_EBK_File_Field_Attachment_Insert",
                   "BookELE_1_ID_RELACIONAL_eBook_GUARDAR_", "BookELE_1_ID_RELACIONAL_eBook_ACTUALIZAR_", "spCR_eBookDetalleTXT",
                   "spCR_eBookDetalleSEC", "spCR_eBookDetalleLBL", "spAX_eBookDetalleTXT", "spAX_eBookDetalleCampo", "spAX_eBookDetalleSEC",
                   "spAX_eBookDetalleEMP", "spAX_eBookDetalleLBL", "spAX_eBookDetalleLBLEMP", "_api_getCfdisGeneral", "_api_getCfdisPaymentTest_2",
                   "DEFINICTAL", "GetBaseSummarizingStoredProcedure"},
                  Names(Info.EbookDatabase, "SELECT name FROM sys.objects WHERE type IN ('P', 'FN', 'TF', 'IF')"), Info.EbookDatabase)
        Assert.Equal(5, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dtic_sec_tpl", Cs(Info.EbookDatabase))))

        Dim PassTables = Names(Info.PasswordDatabase, "SELECT name FROM sys.tables UNION ALL SELECT name FROM sys.views")
        AssertAll(StructTables(LORVAVEX.MINETRA.CoreFoundation.ABCP.CLS_ABCPSTRUCT.getTableStruct()), PassTables, Info.PasswordDatabase)
        AssertAll({"USUARIO", "grupos", "GRUPO_USER", "TB_SISTEMA", "USSISTER", "SITI_PUESTOS", "TBL_MENSAJE_SISTEMA", "C_REVISIONES",
                   "PreguntasOrdenadasV", "V_USER_LOGGED", "Security", "ABCP_RelGroupUser"}, PassTables, Info.PasswordDatabase)
        Assert.Equal("MINETRA", SqlHelper.ExecuteScalar("SELECT NO_SISTEMA FROM TB_SISTEMA WHERE NR_IDSISTEMA_PARAM = 'MINETRA'", Cs(Info.PasswordDatabase)))

        Dim WelraviaTables = Names(Info.WelraviaDatabase, "SELECT name FROM sys.tables UNION ALL SELECT name FROM sys.views")
        AssertAll(StructTables(LORVAVEX.MINETRA.CoreFoundation.Welravia.CLS_TableStruct.getTableStruct()), WelraviaTables, Info.WelraviaDatabase)
        AssertAll({"Bitacora", "WELRAVIA_CONFIGURATION", "NIVMEN00", "VW_UserMenuPermitions", "TASKLIST_HDR", "CFG_MENU", "TBL_BITACORA"},
                  WelraviaTables, Info.WelraviaDatabase)

        AssertAll({"Project", "super_user", "USERS", "USERS_DETAIL", "GRUPO", "grupos", "Relation"},
                  Names(Info.MinetraDatabase, "SELECT name FROM sys.tables"), Info.MinetraDatabase)
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Licenses", Cs(LicenseDatabase))))
        Assert.Equal(0, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM Clients", Cs(LicenseDatabase))))
        Assert.True(ProjectDatabases.DatabaseExists("catalogos"))
        Assert.NotNull(SqlHelper.ExecuteDatatable("SELECT nom_col, tipo_col, tamano, id_ref, nom_tabla FROM catalogos.dbo.dic_datos", Cs(Info.EbookDatabase)))
    End Sub

    ' The verification of databases that already exist (the upgrade path): the structures find their tables in place,
    ' the upgrade scripts run again, and no row is lost; a column an older database lacks (Project's activeRecord) is added.
    <Fact>
    Public Sub ExistingDatabasesVerifyAgain()
        Dim Info As CLS_ProjectInfo = ProjectDatabases.Prepare("again")
        Dim Project As New ProjectBAL
        Assert.True(Project.VerifyEbookDatabaseSchema(Info))
        Assert.True(Project.VerifyPasswordsDatabaseSchema(Info))
        SqlHelper.ExecuteNonQuery("ALTER TABLE Project DROP COLUMN activeRecord", Cs(Info.WelraviaDatabase))
        Assert.True(Project.VerifyWelraviaDatabaseSchema(Info))
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM TB_SISTEMA", Cs(Info.PasswordDatabase))))
        Assert.Equal(5, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dtic_sec_tpl", Cs(Info.EbookDatabase))))
    End Sub

    ' Job: a user is saved through EVRERA's CLS_USUARIO in the Pass database and read back by its login, with its
    ' password, schedule and default group; a user saved with a directory identifier has it stored, encoded, in his row.
    <Fact>
    Public Sub UserIsSavedAndReadBack()
        ProjectDatabases.Prepare("user")
        [GLOBAL].gUsuario = New CLS_USUARIO()
        Dim User As New CLS_USUARIO With {.Iniciales = "AOB", .Nombre = "Ana O'Brien", .Login = "aobrien", .Password = "Clave#1", .Codigo = "E-17"}
        Dim Id As Integer = User.InsertUser()
        Assert.True(Id > 0)

        Dim Found As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByLogin_("aobrien")
        Assert.NotNull(Found)
        Assert.Equal(Id, Found.ID)
        Assert.Equal("Ana O'Brien", Found.Nombre)
        Assert.Equal("AOB", Found.Iniciales)
        Assert.Equal("Clave#1", Found.Password)
        Assert.Equal("E-17", Found.Codigo)
        Assert.Equal(Id, CLS_USUARIO.GetUsuaurioByIniciales_("AOB").ID)

        Dim Directory As New CLS_USUARIO With {.Iniciales = "DGU", .Nombre = "Dora Gil", .Login = "dgil", .Password = "Clave#2", .ADUserGUID = "6f9619ff-8b86-d011-b42d-00c04fc964ff"}
        Assert.True(Directory.InsertUser() > 0)
        Assert.Equal(Funciones.Codifica_("6F9619FF-8B86-D011-B42D-00C04FC964FF"), SqlHelper.ExecuteScalar("SELECT ADUserGUID FROM USUARIO WHERE LOGIN = 'dgil'", [GLOBAL].CONFIG.CONN_STRING_PASS))
    End Sub

    ' Job: a book is created through eBook CLS_Book with its template, its row in CL_LIBROS and its header and detail
    ' tables, which the engine then finds by the book's name; its template saved again changes its key field, and
    ' saved once more adds no second block.
    <Fact>
    Public Sub BookIsCreatedWithItsTables()
        Dim Info As CLS_ProjectInfo = ProjectDatabases.Prepare("book")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Fields As New CLS_Template_Field_Collection
        Fields.Add(New CLS_Template_Fields With {.FieldName = "Cliente", .Description = "Cliente", .FieldType = "CLAVE", .SectionType = "E"c,
                                                 .Length = 50, .Coord_X = 5, .Coord_Y = 5})
        Dim Template As New CLS_Template With {.Description = "VENTAS", .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic}
        Template.Fields = Fields
        Dim Book As New CLS_BookInfo With {.Name = "VENTAS", .Description = "Libro de ventas", .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}

        Dim Books As New CLS_Book
        Dim Id As Integer = Books.CreateBook(New CLS_BookStructure("VENTAS", Book, String.Empty, Template))
        Assert.True(Id > 0)

        Dim Stored As CLS_BookInfo = Books.GetBook(Id)
        Assert.Equal("VENTAS", Stored.Name)
        Assert.True(Stored.TemplateId > 0)
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM DOC_CVE02 WHERE TemplateID = " & Stored.TemplateId, Cs(Info.EbookDatabase))))
        Fields(0).Description = "Cliente final"
        Template.Save(Cs(Info.EbookDatabase))
        Assert.Equal("Cliente final", SqlHelper.ExecuteScalar("SELECT Description FROM DOC_CVE02 WHERE TemplateID = " & Stored.TemplateId, Cs(Info.EbookDatabase)).ToString.Trim)
        Template.Save(Cs(Info.EbookDatabase))
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM dtic_sch_bloq WHERE cve_doc = " & Stored.TemplateId, Cs(Info.EbookDatabase))))
        Dim Header As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName("VENTAS")
        Dim Detail As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA().GetDetailTableName("VENTAS")
        Assert.Equal("bloqenc_" & Id, Header)
        Assert.Equal("bloqdet_" & Id, Detail)
        Assert.True(SqlHelper.TableExists(Header, Cs(Info.EbookDatabase)))
        Assert.True(SqlHelper.TableExists(Detail, Cs(Info.EbookDatabase)))
        Assert.Equal(2, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM eBOOK_AREAS", Cs(Info.EbookDatabase))))
    End Sub

    ' Job: a project database is backed up by SQLFunctions.BackupDatabase to a bare file name (the server's backup
    ' folder) and restored under another name by CLS_Project.RestoreBDD_SQL with its views: the restored book catalogue
    ' still names the CFDI book's header table, and the restore answers True.
    <Fact>
    Public Sub ProjectDatabaseIsBackedUpAndRestoredWithItsViews()
        Dim Info As CLS_ProjectInfo = ProjectDatabases.Prepare("bak")
        Dim BackupFile As String = Info.EbookDatabase & ".bak"
        LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.BackupDatabase(BackupFile, ProjectDatabases.Server, ProjectDatabases.User, ProjectDatabases.Password, Info.EbookDatabase)
        Dim Restored As String = Info.EbookDatabase & "_r"
        Assert.True(New ProjectBAL().RestoreBDD_SQL(Restored, BackupFile, IO.Path.GetTempPath()))

        Assert.Equal("bloqenc_gComprobantes", New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = Cs(Restored)}.GetHeaderTableName("gComprobantes"))
    End Sub
End Class
