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

    ' Job 12: views are templates read through VW_PROCNASA; a view is found by its description, and a description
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

    ' Job 13: a dashboard is stored in CONF20 with its name and configuration file and read back by its new id.
    <Fact>
    Public Sub DashboardIsStoredAndReadBackById()
        ProjectDatabases.Prepare("dash")
        Dim Sales As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(0) With {.NOMBRE = "Ventas de O'Brien", .ARCHIVOCONFIGURACION = "cfg_ventas", .STOREDPROCEDURE = "usp_DASHBOARD_1"}
        Dim SalesId As Integer = Sales.Insert()
        Dim CostsId As Integer = New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(0) With {.NOMBRE = "Costos", .ARCHIVOCONFIGURACION = "cfg_costos"}.Insert()
        Assert.True(SalesId > 0)
        Assert.NotEqual(SalesId, CostsId)
        Assert.Equal(SalesId, Sales.Id)
        Dim Read As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(SalesId)
        Read.getConfTablero()
        Assert.Equal("Ventas de O'Brien", Read.NOMBRE)
        Assert.Equal("cfg_ventas", Read.ARCHIVOCONFIGURACION)
        Assert.Equal("usp_DASHBOARD_1", Read.STOREDPROCEDURE)
        Assert.Equal("ACTIVO", Read.ESTATUS)
        Dim Costs As New LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_TABLEROCONTROL(CostsId)
        Costs.getConfTablero()
        Assert.Equal("Costos", Costs.NOMBRE)
    End Sub

    ' Job 16: notes on a document's fields are stored with their new id, found by book and document, changed, and a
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

    ' Job 21: an audit-log row is stored and read back by its id with the columns the insert wrote; an unknown id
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

    ' Job 22: project variables are stored with their text and found by name; a name no variable has finds nothing.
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

    ' Job 20: a book listed in the CRM master list is a CRM list; its master book comes from TR_BOOK_CATALOG and the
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

    ' Job 17: the first ten values of a help over CL_LIBROS and over a book's own header table, whose rows are not
    ' deleted; no help, no table.
    <Fact>
    Public Sub TopTenHelpListsBooksAndRecords()
        ProjectDatabases.Prepare("help10")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Fields As New CLS_Template_Field_Collection
        Fields.Add(New CLS_Template_Fields With {.FieldName = "Contrato", .Description = "Contrato", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 50})
        Dim Template As New CLS_Template With {.Description = "CONTRATOS", .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic, .Fields = Fields}
        Dim Book As New CLS_BookInfo With {.Name = "CONTRATOS", .Description = "Contratos", .HeaderTableName = "CONTRATOS", .DetailTableName = "CONTRATOS_Detalle",
                                           .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}
        Dim BookId As Integer = New CLS_Book().CreateBook(New CLS_BookStructure("CONTRATOS", Book, String.Empty, Template))

        Dim Helps As New CLS_HELP
        Dim BookList As DataTable = Helps.GetTop10HelpTable(New CLS_TabEstInfo With {.TableName = "CL_LIBROS", .Field1 = "Nombre", .Field2 = "Descripcion"})
        Assert.Equal("Contratos", BookList.Select("Nombre = 'CONTRATOS'").Single()("Descripcion").ToString())

        For Each Contract As String In {"C-2", "C-1"}
            Dim Doc As New CLS_Book_Document(New CLS_Book().GetBook(BookId))
            Dim Row As DataRow = Doc.dtEnc.NewRow()
            Row("Contrato") = Contract
            Doc.dtEnc.Rows.Add(Row)
            Doc.Save()
        Next
        Dim Contracts As DataTable = Helps.GetTop10HelpTable(New CLS_TabEstInfo With {.TableName = "CONTRATOS", .Field1 = "Contrato"})
        Assert.Equal({"C-1", "C-2"}, Contracts.Rows.Cast(Of DataRow).Select(Function(r) r("Contrato").ToString().Trim()).ToArray())
        Assert.Null(Helps.GetTop10HelpTable(Nothing))
    End Sub

    ' Job 19: the subsets book is installed like the other internal books; a subset is stored with its process and read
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

End Class
