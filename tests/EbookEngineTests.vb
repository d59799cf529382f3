Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DataLayer = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports SubsetInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

''' <summary>
''' eBook jobs of the second part (views, dashboards, virtual books, field notes, helps, subsets, CRM list catalogues,
''' the audit log and project variables), each on a project made by ProjectDatabases.Prepare.
''' </summary>
Public Class EbookEngineTests

    ' Job: views are templates read through VW_PROCNASA; a view is found by its description, and a description
    ' no view has finds nothing.
    <Fact>
    Public Sub ViewIsFoundByItsDescription()
        ProjectDatabases.Prepare("view")
        Dim Invoice As Integer = New DataLayer.CLS_Template With {.Desc_Doc = "FACTURA", .Estatus = "A"c, .Version = "1.0"}.Insert([GLOBAL].CONFIG.SystemConnectionString)
        Call New DataLayer.CLS_Template With {.Desc_Doc = "RECIBO", .Estatus = "A"c, .Version = "1.0"}.Insert([GLOBAL].CONFIG.SystemConnectionString)
        Dim Found As List(Of CLS_View) = CLS_View.FindBy(New CLS_View With {.Description = "FACTURA"})
        Assert.Equal(Invoice, Found.Single().Id)
        Assert.Equal("FACTURA", Found.Single().Description)
        Assert.Null(CLS_View.FindBy(New CLS_View With {.Description = "NOTA DE CREDITO"}))
    End Sub

    ' Job: a dashboard is stored in CONF20 with its name and configuration file, read back by its new id and found
    ' by its name, status, workspace, parent menu, Excel paths and document column (no dashboard is stored with a menu
    ' type, so a search by one finds none); a search needs its example.
    <Fact>
    Public Sub DashboardIsStoredAndReadBackById()
        ProjectDatabases.Prepare("dash")
        Dim Sales As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(0) With {.NOMBRE = "Ventas de O'Brien", .ARCHIVOCONFIGURACION = "cfg_ventas", .STOREDPROCEDURE = "usp_DASHBOARD_1", .MENU = 3, .RUTAXLS = "ventas_o'brien.xls", .XLSFORMATEADO = "ventas_fmt.xls", .COLUMNANUMDOC = "NumDoc"}
        Dim SalesId As Integer = Sales.Insert()
        Dim CostsId As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(0) With {.NOMBRE = "Costos", .ARCHIVOCONFIGURACION = "cfg_costos", .ESTATUS = "C", .CVEAREATRABAJO = 8, .MENU = 4, .RUTAXLS = "costos.xls", .XLSFORMATEADO = "costos_fmt.xls", .COLUMNANUMDOC = "Folio"}.Insert()
        Assert.True(SalesId > 0)
        Assert.NotEqual(SalesId, CostsId)
        Assert.Equal(SalesId, Sales.Id)
        Dim Read As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(SalesId)
        Read.getConfTablero()
        Assert.Equal("Ventas de O'Brien", Read.NOMBRE)
        Assert.Equal("cfg_ventas", Read.ARCHIVOCONFIGURACION)
        Assert.Equal("usp_DASHBOARD_1", Read.STOREDPROCEDURE)
        Assert.Equal("ACTIVO", Read.ESTATUS)
        Assert.Equal(SalesId, DataLayer.CLS_EFCONF20.FindBy(New DataLayer.CLS_EFCONF20 With {.Nombre20 = "Ventas de O'Brien"}).Single().Id)
        Assert.Equal("Costos", CLS_DashBoard.FindBy(New CLS_DashBoard With {.Status = CLS_DashBoard.eStatus.Deleted}).Single().Name)
        Assert.Equal(CostsId, CLS_DashBoard.FindBy(New CLS_DashBoard With {.WorkSpaceId = 8}).Single().Id)
        Assert.Equal(CostsId, CLS_DashBoard.FindBy(New CLS_DashBoard With {.ParentId = 4}).Single().Id)
        Assert.Equal(SalesId, CLS_DashBoard.FindBy(New CLS_DashBoard With {.ExcelPath = "ventas_o'brien.xls", .FormattedXlsFullPath = "ventas_fmt.xls", .DocumentIdColumnName = "NumDoc"}).Single().Id)
        Assert.Equal(CostsId, CLS_DashBoard.FindBy(New CLS_DashBoard With {.DocumentIdColumnName = "Folio"}).Single().Id)
        Assert.Null(CLS_DashBoard.FindBy(New CLS_DashBoard With {.MenuType = CLS_DashBoard.eMenuType.DashBoard}))
        Assert.ThrowsAny(Of Exception)(Function() DataLayer.CLS_EFCONF20.FindBy(Nothing))
    End Sub

    ' Job: notes on a document's fields are stored with their new id, found by book and document, changed, and a
    ' note that does not exist is not changed.
    <Fact>
    Public Sub FieldNotesAreStoredFoundAndChanged()
        ProjectDatabases.Prepare("fnote")
        Dim Amount As New CLS_FIELDNOTES With {.BookId = 3, .NumDoc = 7, .FieldName = "Importe", .SectionType = "E", .Note = "Revisar importe de O'Brien"}
        Dim AmountId As Integer = Amount.Save()
        Dim ClientId As Integer = New CLS_FIELDNOTES With {.BookId = 3, .NumDoc = 7, .FieldName = "Cliente", .SectionType = "E", .Note = "Falta RFC"}.Save()
        Assert.True(AmountId > 0)
        Assert.NotEqual(AmountId, ClientId)
        Assert.Equal(2, CLS_FIELDNOTES.FindBy(New CLS_FIELDNOTES With {.BookId = 3, .NumDoc = 7}).Length)

        Dim Read As New CLS_FIELDNOTES(AmountId)
        Assert.Equal("Revisar importe de O'Brien", Read.Note)
        Assert.Equal("E", Read.SectionType.ToString())
        Read.Note = "Importe revisado"
        Assert.Equal(AmountId, Read.Save())
        Assert.Equal("Importe revisado", New CLS_FIELDNOTES(AmountId).Note)
        Assert.Equal(0, New CLS_FIELDNOTES With {.Id = 999, .Note = "x"}.Save())
    End Sub

    ' Job: an audit-log row is stored and read back by its id with the columns the insert wrote; an unknown id
    ' reads nothing.
    <Fact>
    Public Sub AuditLogRowIsReadBackById()
        ProjectDatabases.Prepare("blog")
        Dim Id As Integer = DataLayer.CLS_Bitacora.Insert(New CLS_Bitacora_Info With {.UserId = 4, .LogType = 2, .LogDate = New Date(2024, 5, 6, 7, 8, 9), .Message = "Libro de O'Brien creado"})
        DataLayer.CLS_Bitacora.Insert(New CLS_Bitacora_Info With {.UserId = 5, .LogType = 1, .LogDate = Now, .Message = "Otro"})
        Dim Row As CLS_Bitacora_Info = DataLayer.CLS_Bitacora.GetEntityObject(Id)
        Assert.Equal(Id, Row.Id)
        Assert.Equal(4, Row.UserId)
        Assert.Equal(2, Row.LogType)
        Assert.Equal(New Date(2024, 5, 6, 7, 8, 9), Row.LogDate)
        Assert.Equal("Libro de O'Brien creado", Row.Message)
        Assert.Null(DataLayer.CLS_Bitacora.GetEntityObject(Id + 100))
    End Sub

    ' Job: project variables are stored with their text and found by name; a name no variable has finds nothing.
    <Fact>
    Public Sub ProjectVariableIsStoredAndFoundByName()
        ProjectDatabases.Prepare("pvar")
        Call New DataLayer.CLS_Conf_Variablesx With {.Variable = "MES", .Descripcion = "Mes contable", .Tipo_Dato = "N", .DefValue = "1", .Id_Conf = 2}.Insert()
        Call New DataLayer.CLS_Conf_Variablesx With {.Variable = "CLIENTE", .Descripcion = "Cliente de O'Brien", .Tipo_Dato = "C"}.Insert()
        Dim Month As DataLayer.CLS_Conf_Variablesx = DataLayer.CLS_Conf_Variablesx.FindBy(New DataLayer.CLS_Conf_Variablesx With {.Variable = "MES"}).Single()
        Assert.Equal("Mes contable", Month.Descripcion)
        Assert.Equal(2, Month.Id_Conf)
        Assert.Equal("Cliente de O'Brien", DataLayer.CLS_Conf_Variablesx.FindBy(New DataLayer.CLS_Conf_Variablesx With {.Variable = "CLIENTE"}).Single().Descripcion)
        Assert.Null(DataLayer.CLS_Conf_Variablesx.FindBy(New DataLayer.CLS_Conf_Variablesx With {.Variable = "ANIO"}))
    End Sub

    Private Shared Sub Execute(Sql As String)
        SqlHelper.ExecuteNonQuery(Sql, [GLOBAL].CONFIG.SystemConnectionString)
    End Sub

    ' Job: a book listed in the CRM master list is a CRM list; its master book comes from TR_BOOK_CATALOG and the
    ' master fields list gives its fields; a book not listed is no CRM list.
    <Fact>
    Public Sub CrmListIsFoundThroughTheMasterList()
        ProjectDatabases.Prepare("crm")
        Execute("INSERT INTO CRM02_SISTEMA (List_Id, List_Reference_Id, List_Name, List_Status) VALUES (5, 9, 'Clientes VIP', 1), (6, 10, '', 1)")
        Execute("INSERT INTO TR_BOOK_CATALOG (ListId, Book_Id) VALUES (9, 5)")
        Execute("INSERT INTO CRM06_SISTEMA (List_Id, List_Name, List_Status, Field_Name) VALUES (5, 'Clientes VIP', 1, 'RFC')")
        Assert.True(DataLayer.CLS_CRM_LISTCATALOG.isCRMList(5))
        Assert.False(DataLayer.CLS_CRM_LISTCATALOG.isCRMList(6))
        Assert.Equal(5, DataLayer.CLS_CRM_LISTCATALOG.GetCRMMasterBookId(9))
        Assert.Equal("RFC", DataLayer.CLS_CRM_LISTMASTERFIELDS.GetFieldsInfo(5).Rows(0)("Field_Name").ToString())
    End Sub

    ' Job: the first ten values of a help over CL_LIBROS and over a book's own header table, whose rows are not
    ' deleted (a record deleted through CLS_Book_Document drops out); no help, no table. The book's last document
    ' number is the highest saved, 0 while it is empty.
    <Fact>
    Public Sub TopTenHelpListsBooksAndRecords()
        Dim BookId As Integer = EbookBooksTests.NewContractsBook()

        Dim Helps As New CLS_HELP
        Dim BookList As DataTable = Helps.GetTop10HelpTable(New CLS_TabEstInfo With {.TableName = "CL_LIBROS", .Field1 = "Nombre", .Field2 = "Descripcion"})
        Assert.Equal("Contratos", BookList.Select("Nombre = 'CONTRATOS'").Single()("Descripcion").ToString())

        Assert.Equal(0, New CLS_Book().GetLastAssignedDocumentNumber(BookId))
        Dim Numbers As New List(Of Integer)
        For Each Contract As String In {"C-2", "C-1"}
            Dim Doc As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
            Dim Row As DataRow = Doc.dtEnc.NewRow()
            Row("Contrato") = Contract
            Doc.dtEnc.Rows.Add(Row)
            Numbers.Add(Doc.Save())
        Next
        Assert.Equal(Numbers.Max(), New CLS_Book().GetLastAssignedDocumentNumber(BookId))
        Dim Deleted As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
        Deleted.SetNumDocto(Numbers(0))
        Deleted.Delete()
        Dim Contracts As DataTable = Helps.GetTop10HelpTable(New CLS_TabEstInfo With {.TableName = "CONTRATOS", .Field1 = "Contrato"})
        Assert.Equal({"C-1"}, Contracts.Rows.Cast(Of DataRow).Select(Function(r) r("Contrato").ToString().Trim()).ToArray())
        Assert.Null(Helps.GetTop10HelpTable(Nothing))
    End Sub

    ' Job: the subsets book is installed like the other internal books; a subset is stored with its process and read
    ' back by its code and by its id; a subset must be given.
    <Fact>
    Public Sub SubsetIsStoredInItsInternalBook()
        ProjectDatabases.Prepare("subset")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Book As InternalBooks.IInternalBook = New InternalBooks.CLS_SubSet_Sist()
        Dim Created As Boolean
        CLS_InternalBook_StructVerification.VerifyBookStruct(Book.BookName, Book.BookDescription, Book.GetTemplateFieldStruct(), Book.Version, Book.FixedHeaderTable, Created)
        Assert.True(Created)

        Dim Subsets As New DataLayer.CLS_Subset
        Dim Sales As Integer = Subsets.Insert(New SubsetInfo.CLS_SubsetInfo With {.Code = "VENTAS", .Title = "Ventas de O'Brien", .AllowNew = True, .SourceId = 4,
            .Processes = New List(Of SubsetInfo.CLS_SubsetProcessInfo) From {New SubsetInfo.CLS_SubsetProcessInfo With {.ProcessName = "Cierre", .FullPath = "cierre.exe", .Visible = True}}})
        Dim Purchases As Integer = Subsets.Insert(New SubsetInfo.CLS_SubsetInfo With {.Code = "COMPRAS", .Title = "Compras"})
        Assert.True(Sales > 0)
        Assert.NotEqual(Sales, Purchases)

        Dim Read As SubsetInfo.CLS_SubsetInfo = Subsets.GetSubSetConfiguration("VENTAS")
        Assert.Equal(Sales, Read.Id)
        Assert.Equal("Ventas de O'Brien", Read.Title)
        Assert.True(Read.AllowNew)
        Assert.False(Read.AllowEdit)
        Assert.Equal(4, Read.SourceId)
        Assert.Equal("COMPRAS", Subsets.GetSubSetConfiguration(Purchases).Code)
        Assert.ThrowsAny(Of Exception)(Function() Subsets.Insert(Nothing))
    End Sub

    ' Job: a virtual book fed from an Excel file is created with its template (Clave the key, Nombre a text), its
    ' CL_LIBROS row marked virtual and its key column, which the book loads again, and its column map, found by its
    ' template; no book, no update.
    <Fact>
    Public Sub VirtualBookIsCreatedFromItsFileColumns()
        ProjectDatabases.Prepare("vbook")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Book As New CLS_BookVirtual With {.BookName = "CLIENTES_XLS", .IsFileBased = True, .FileName = "clientes.xlsx", .WorkSheetName = "Hoja1"}
        Book.FieldConfigurations.Add(New CLS_VirtualBookField With {.ColumnName = "Clave", .OriginalColumn = "Clave", .ColumnType = CLS_Template_Fields.eFieldTypes.Texto, .IsKeyColumn = "True", .IncludeColumn = True})
        Book.FieldConfigurations.Add(New CLS_VirtualBookField With {.ColumnName = "Nombre", .OriginalColumn = "Nombre", .ColumnType = CLS_Template_Fields.eFieldTypes.Texto, .IsKeyColumn = "False", .IncludeColumn = True})
        Dim TemplateId As Integer = Book.Save()
        Assert.True(TemplateId > 0)
        Dim Created As CLS_BookInfo = New CLS_Book().GetBook(New CLS_Book().GetId("CLIENTES_XLS"))
        Assert.True(Created.IsVirtualBook)
        Assert.Equal(TemplateId, Created.TemplateId)
        Assert.Equal(2, CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM DOC_CVE02 WHERE TemplateID = " & TemplateId, [GLOBAL].CONFIG.SystemConnectionString)))
        Assert.Equal("Clave", SqlHelper.ExecuteScalar("SELECT LlaveTablaOrigen FROM CPR.CatConexionesVirtuales WHERE cve_bloq = " & Created.Id, [GLOBAL].CONFIG.SystemConnectionString))
        Dim Loaded As New DataLayer.CLS_BookVirtual(Created.Id)
        Assert.Equal({"Clave"}, Loaded.KeyCols.Select(Function(k) k.UKeyCol).ToArray())
        Assert.Equal("clientes.xlsx", Loaded.KeyCols(0).FileName)
        Assert.Equal(2, CLS_VirtualBookField.FindBy(New CLS_VirtualBookField With {.TemplateId = TemplateId}).Count)
        Assert.ThrowsAny(Of Exception)(Function() CLS_BookVirtual.UpdateVirtualBook(0))
    End Sub

    ' Job: a template filter's WHERE text takes a text field's value with its quotes doubled; the text type is the one
    ' the filters book gives its own text fields.
    <Fact>
    Public Sub FilterTextDoublesTheQuotesOfATextValue()
        Dim TextType As String = New InternalBooks.CLS_TemplateFilters().GetTemplateFieldStruct()(1).FieldType
        Dim Client As New CLS_TemplateFilters_Detail With {.FieldName = "Cliente", .FieldBookType = TextType, .Operator = "=", .DefValue = "O'Brien"}
        Assert.Contains("O''Brien", InternalBooks.CLS_TemplateFilters.GenerateFilterString(New List(Of CLS_TemplateFilters_Detail) From {Client}))
    End Sub

End Class
