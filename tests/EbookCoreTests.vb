Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports Functions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports Books = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Public Class EbookCoreTests
    ' Job: the layouts of the fixed eBook tables, as Chk_Net's VerifyEbookDatabaseSchema takes them.
    <Fact>
    Public Sub TableStructHoldsEveryCatalogueLayout()
        Dim Tables As DataSet = CLS_EBOOKSTRUCT.getTableStruct()
        Assert.NotNull(Tables)
        Assert.Equal(27, Tables.Tables.Count)
        Assert.Equal("CODE", Tables.Tables("T_E_LANGUAGE").Rows(0)("FieldName"))
        Assert.True(Tables.Tables.Contains("T_E_BOOK"))
    End Sub

    ' The fixed columns of the book tables are reserved: copying a document skips them.
    <Fact>
    Public Sub FixedBookColumnsAreReservedNames()
        Assert.True(Functions.isReservedName(" num_doc "))
        Assert.True(Functions.isReservedName("ELIMINADO"))
        Assert.False(Functions.isReservedName("Cliente"))
    End Sub

    ' CL_LIBROS insert: as many columns as values, SQL Server date function, new Id returned.
    <Fact>
    Public Sub BookInsertScriptNamesAColumnForEveryValue()
        Dim Sql As String = New BookInsertScript().Script(New CLS_BookInfo With {.Name = "LIBRO", .Description = "Prueba", .TemplateId = 4,
                                                                                  .HeaderTableName = "LIBRO_ENC", .DetailTableName = "LIBRO_DET"})
        Dim Columns As String = Sql.Substring(Sql.IndexOf("(") + 1, Sql.IndexOf(")") - Sql.IndexOf("(") - 1)
        Dim ValuesStart As Integer = Sql.IndexOf("VALUES(") + 7
        Dim Values As String = Sql.Substring(ValuesStart, Sql.LastIndexOf(")") - ValuesStart)
        Assert.Equal(Columns.Split(","c).Length, Values.Replace("GETDATE()", "GETDATE").Split(","c).Length)
        Assert.DoesNotContain("sysdate", Sql)
        Assert.Contains("SCOPE_IDENTITY()", Sql)
    End Sub

    ' ---- Jobs against the SQL Server stand-in (tests/run exports LORVAVEX_SQLSERVER*) ----

    ''' <summary>
    ''' A new project made by the project's own setup (ProjectDatabases.Prepare); CONFIG points at it.
    ''' </summary>
    Private Shared Function NewEbookDatabase() As String
        ProjectDatabases.Prepare("ebook")
        LORVAVEX.EVRERA.[GLOBAL].gUsuario = New LORVAVEX.EVRERA.Classes.CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM", .Nombre = "Administrador", .Password = "Clave#1"}
        Return LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
    End Function

    ''' <summary>
    ''' A book "VENTAS" created through CLS_Book.CreateBook: header fields Cliente (text), Importe (number), Fecha (date)
    ''' and Total (decimal), detail field Partida (text).
    ''' </summary>
    Private Shared Function NewSalesBook() As CLS_BookInfo
        NewEbookDatabase()
        Dim Fields As New Books.CLS_Template_Field_Collection From {
            New Books.CLS_Template_Fields With {.FieldName = "Cliente", .Description = "Cliente", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 60},
            New Books.CLS_Template_Fields With {.FieldName = "Importe", .Description = "Importe", .FieldType = "NUMERO", .SectionType = "E"c, .Letter = "A"},
            New Books.CLS_Template_Fields With {.FieldName = "Fecha", .Description = "Fecha", .FieldType = "FECHA", .SectionType = "E"c},
            New Books.CLS_Template_Fields With {.FieldName = "Total", .Description = "Total", .FieldType = "DECIMAL", .SectionType = "E"c},
            New Books.CLS_Template_Fields With {.FieldName = "Partida", .Description = "Partida", .FieldType = "TEXTO", .SectionType = "D"c, .Length = 20}}
        Dim Template As New Books.CLS_Template With {.Description = "VENTAS", .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic, .Fields = Fields}
        Dim Book As New CLS_BookInfo With {.Name = "VENTAS", .Description = "Ventas", .HeaderTableName = "VENTAS", .DetailTableName = "VENTAS_Detalle", .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}
        Return New Books.CLS_Book().GetBook(New Books.CLS_Book().CreateBook(New Books.CLS_BookStructure("VENTAS", Book, String.Empty, Template)))
    End Function

    ' Job: a book row is saved in CL_LIBROS and read back by its new Id.
    <Fact>
    Public Sub BookIsSavedAndReadBackById()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Books As New CLS_Conf_Bloq(ConnectionString)
        Dim Id As Integer = Books.Insert(New CLS_BookInfo With {.Name = "CLIENTES", .Description = "Libro de clientes", .TemplateId = 3,
                                                               .isMonthlyBook = True, .HeaderTableName = "bloqenc_clientes", .DetailTableName = "bloqdet_clientes"})
        Assert.True(Id > 0)
        Dim Book As CLS_BookInfo = Books.GetBook(Id)
        Assert.Equal("CLIENTES", Book.Name)
        Assert.Equal(3, Book.TemplateId)
        Assert.True(Book.isMonthlyBook)
        Assert.Equal("bloqenc_clientes", Book.HeaderTableName)
    End Sub

    ' Job: books are found by example; the final report is one of the criteria.
    <Fact>
    Public Sub BooksAreFoundByTheirFinalReport()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Books As New CLS_Conf_Bloq(ConnectionString)
        Books.Insert(New CLS_BookInfo With {.Name = "VENTAS", .Report1 = "RPT_VENTAS"})
        Books.Insert(New CLS_BookInfo With {.Name = "COMPRAS", .Report1 = "RPT_COMPRAS"})
        Dim Found As List(Of CLS_BookInfo) = Books.FindBy(New CLS_BookInfo With {.Report1 = "RPT_COMPRAS"})
        Assert.Equal("COMPRAS", Found.Single().Name)
    End Sub

    ' Job: a template is saved in TB_CONF_DOC and loaded again by its key.
    <Fact>
    Public Sub TemplateIsSavedAndLoadedByKey()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Template As New CLS_Template With {.Tipo_Doc = CLS_TemplateInfo.eType.classic, .Desc_Doc = "Plantilla O'Brien", .Estatus = "A"c, .Version = "1.0"}
        Dim Id As Integer = Template.Insert(ConnectionString)
        Assert.True(Id > 0)
        Dim Loaded As New CLS_Template(Id)
        Assert.Equal("Plantilla O'Brien", Loaded.Desc_Doc)
        Assert.Equal(CLS_TemplateInfo.eType.classic, Loaded.Tipo_Doc)
    End Sub

    ' Job: a record with two lines is saved in a book made through CLS_Book.CreateBook, read back by its number (the
    ' number field a whole number, the decimal field with its cents), changed and deleted (the header row keeps its number negated, the lines go with it).
    <Fact>
    Public Sub RecordIsSavedChangedAndReadBackInItsBook()
        Dim Book As CLS_BookInfo = NewSalesBook()
        Dim Doc As New Books.CLS_Book_Document(Book)
        Dim Header As DataRow = Doc.dtEnc.NewRow()
        Header("Cliente") = "Ana O'Neil"
        Header("Importe") = 3
        Header("Fecha") = New Date(2024, 3, 1)
        Header("Total") = 150.5
        Doc.dtEnc.Rows.Add(Header)
        For Each Partida As String In {"A", "B"}
            Dim Line As DataRow = Doc.dtDet.NewRow()
            Line("Partida") = Partida
            Doc.dtDet.Rows.Add(Line)
        Next
        Dim Number As Integer = Doc.Save()
        Assert.True(Number > 0)

        Dim Read As New Books.CLS_Book_Document(Book)
        Read.SetNumDocto(Number)
        Assert.Equal("Ana O'Neil", Read.dtEnc.Rows(0)("Cliente").ToString.Trim)
        Assert.Equal("3", Read.dtEnc.Rows(0)("Importe").ToString)
        Assert.Equal(150.5, CDbl(Read.dtEnc.Rows(0)("Total")))
        Assert.Equal(New Date(2024, 3, 1), CDate(Read.dtEnc.Rows(0)("Fecha")))
        Assert.Equal(2, Read.dtDet.Rows.Count)
        Read.dtEnc.Rows(0)("Importe") = 99
        Read.dtEnc.Rows(0)("Total") = 1234567.89
        Read.dtDet.Rows(1)("Partida") = "C"
        Read.Update()

        Dim Changed As New Books.CLS_Book_Document(Book)
        Changed.SetNumDocto(Number)
        Assert.Equal(99D, CDec(Changed.dtEnc.Rows(0)("Importe")))
        Assert.Equal(1234567.89, CDbl(Changed.dtEnc.Rows(0)("Total")))
        Assert.Equal({"A", "C"}, Changed.dtDet.Rows.Cast(Of DataRow).Select(Function(r) r("Partida").ToString.Trim).OrderBy(Function(p) p).ToArray())
        Changed.Delete()

        Dim Deleted As New Books.CLS_Book_Document(Book)
        Deleted.SetNumDocto(Number)
        Assert.Equal(0, Deleted.dtEnc.Rows.Count)
        Assert.Equal(0, Deleted.dtDet.Rows.Count)
        Deleted.SetNumDocto(-Number)
        Assert.Equal("admin", Deleted.dtEnc.Rows(0)("USR_BAJA").ToString.Trim)
    End Sub

    ' Job: a book's header and detail tables get the fixed columns and its template's columns (written to
    ' catalogos.dbo.dic_datos where the fields are saved); a field added to the template later gets its column in
    ' both tables. Made again with only the fixed columns, the header table has no template column.
    <Fact>
    Public Sub BookTablesAreCreatedWithFixedAndTemplateColumns()
        Dim Book As CLS_BookInfo = NewSalesBook()
        Dim ConnectionString As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
        Dim Header As DataTable = Functions.getTableSchema(Functions.GetHeaderTableName(Book.Id), ConnectionString)
        For Each Column As String In {"CVE_ENC", "CVE_BLOQ", "NUM_DOC", "USUARIO", "ELIMINADO", "Cliente", "Importe", "Fecha", "Partida"}
            Assert.True(Header.Columns.Contains(Column), Column)
        Next
        Assert.True(Header.Columns("CVE_ENC").AutoIncrement)
        Assert.Equal(GetType(Date), Header.Columns("Fecha").DataType)
        Assert.Equal(GetType(Decimal), Header.Columns("Importe").DataType)
        Dim Detail As DataTable = Functions.getTableSchema(Functions.GetDetailTableName(Book.Id), ConnectionString)
        Assert.True(Detail.Columns.Contains("CVE_ENC") AndAlso Detail.Columns.Contains("Partida"))

        Dim Added As New Books.CLS_Template_Fields With {.TemplateId = Book.TemplateId, .FieldName = "Vendedor", .Description = "Vendedor", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 40}
        Added.Save()
        Assert.True(Functions.getTableSchema(Functions.GetHeaderTableName(Book.Id), ConnectionString).Columns.Contains("Vendedor"))
        Assert.True(Functions.getTableSchema(Functions.GetDetailTableName(Book.Id), ConnectionString).Columns.Contains("Vendedor"))
        Assert.True(New Books.CLS_Book().CreateBookTablesOnlyFixedFields(Book.Id))
        Header = Functions.getTableSchema(Functions.GetHeaderTableName(Book.Id), ConnectionString)
        Assert.True(Header.Columns.Contains("CVE_ENC") AndAlso Not Header.Columns.Contains("Cliente"))
    End Sub

    ' Job: a template's fields are read back with the engine's types (text and dates from DOC_GRL01, numbers from
    ' Doc_Num03); a field saved hidden and read-only with base field 12 comes back so, and a search for mandatory fields finds it.
    <Fact>
    Public Sub TemplateFieldsAreReadBackWithTheirTypes()
        Dim Book As CLS_BookInfo = NewSalesBook()
        Dim Fields As List(Of Books.CLS_Template_Fields) = Books.CLS_Template_Fields.GetFields(Book.TemplateId)
        Assert.Equal({"Cliente", "Fecha", "Importe", "Partida", "Total"}, Fields.Select(Function(f) f.FieldName).OrderBy(Function(n) n).ToArray())
        Dim Importe As New Books.CLS_Template_Fields(Books.CLS_Template_Fields.eFieldTypes.Numero.ToString, Fields.Single(Function(f) f.FieldName = "Importe").Id)
        Assert.Equal("A", Importe.Letter)
        Call New Books.CLS_Template_Fields With {.TemplateId = Book.TemplateId, .FieldName = "Referencia", .Description = "Referencia", .FieldType = "TEXTO",
                                                 .SectionType = "E"c, .Hide = True, .Read_Only = True, .isMandatory = True, .BaseField = 12}.Save()
        Dim Referencia As Books.CLS_Template_Fields = Books.CLS_Template_Fields.GetFields(Book.TemplateId).Single(Function(f) f.FieldName = "Referencia")
        Assert.True(Referencia.Hide AndAlso Referencia.Read_Only)
        Assert.Equal(12, Referencia.BaseField)
        Dim Mandatory As Books.CLS_Template_Field_Collection = Books.CLS_Template_Fields.FindBy(New Books.CLS_Template_Fields With {.TemplateId = Book.TemplateId, .isMandatory = True})
        Assert.Equal("Referencia", Mandatory.Cast(Of Books.CLS_Template_Fields)().Single().FieldName)
    End Sub

    ' Job: a first-generation template layout is inserted in TEMPLATECONF, its new key comes back, and it is loaded
    ' by that key.
    <Fact>
    Public Sub FirstGenerationLayoutIsSavedWithItsNewKey()
        NewEbookDatabase()
        Dim Layout As New CLS_PLANTILLA With {.DESC_DOC = "Pedidos O'Hara", .ULT_PASW = "admin", .ESTATUS = "A"c}
        Dim Id As Integer = Layout.Save()
        Assert.True(Id > 0)
        Assert.Equal(Id, Layout.CVE_DOC)
        Assert.Equal("Pedidos O'Hara", New CLS_PLANTILLA(Id).DESC_DOC)
    End Sub

    ' Job: first-generation blocks of a layout are inserted with their new keys (a name already stored gives its
    ' block's key); a block without a layout is not inserted; a block's data are read by the key given to
    ' GetDatosBloque, on a block made without a key and on one holding another block's key.
    <Fact>
    Public Sub FirstGenerationBlocksAreInsertedWithTheirNewKeys()
        NewEbookDatabase()
        Dim Layout As Integer = New CLS_PLANTILLA With {.DESC_DOC = "Pedidos", .ULT_PASW = "admin", .ESTATUS = "A"c}.Save()
        Dim Orders, Returns, Again, Unbound As Integer
        Assert.Equal(0, EvreraProjectTests.CerrandoAvisos(
            Sub()
                Orders = New CLS_BLOQUE With {.CVE_DOC = Layout, .DES_BLOQ = "Pedidos O'Hara"}.insert()
                Returns = New CLS_BLOQUE With {.CVE_DOC = Layout, .DES_BLOQ = "Devoluciones"}.insert()
                Again = New CLS_BLOQUE With {.CVE_DOC = Layout, .DES_BLOQ = "Pedidos O'Hara"}.insert()
                Unbound = New CLS_BLOQUE With {.DES_BLOQ = "Sin plantilla"}.insert()
            End Sub))
        Assert.True(Orders > 0)
        Assert.NotEqual(Orders, Returns)
        Assert.Equal(Orders, Again)
        Assert.Equal(0, Unbound)
        Assert.Equal("Pedidos O'Hara", New CLS_BLOQUE(Orders).DES_BLOQ.Trim)
        Assert.Equal(Layout, New CLS_BLOQUE(Returns).CVE_DOC)
        Dim Fresh As New CLS_BLOQUE
        Dim Other As New CLS_BLOQUE(Orders)
        Assert.Equal(0, EvreraProjectTests.CerrandoAvisos(
            Sub()
                Fresh.GetDatosBloque(Returns)
                Other.GetDatosBloque(Returns)
            End Sub))
        Assert.Equal("Devoluciones", Fresh.DES_BLOQ.Trim)
        Assert.Equal("Devoluciones", Other.DES_BLOQ.Trim)
        Assert.Equal(Returns, Other.CVE_BLOQ)
    End Sub

    ' Job: deleting a first-generation layout's log removes its pages from TEMPLATEENCPAGES and keeps another
    ' layout's; with no layout selected it says so.
    <Fact>
    Public Sub FirstGenerationLayoutLogTakesItsPages()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Orders As New CLS_PLANTILLA With {.DESC_DOC = "Pedidos", .ULT_PASW = "admin", .ESTATUS = "A"c}
        Dim Returns As Integer = New CLS_PLANTILLA With {.DESC_DOC = "Devoluciones", .ULT_PASW = "admin", .ESTATUS = "A"c}.Save()
        Orders.Save()
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO TEMPLATEENCPAGES (TEMPLATEID, Page_Name, Page_Order) VALUES ({0}, 'General', 1), ({0}, 'Entrega', 2), ({1}, 'General', 1)", Orders.CVE_DOC, Returns), ConnectionString)
        Assert.Equal(0, EvreraProjectTests.CerrandoAvisos(Sub() Assert.Equal(2, Orders.deletelog())))
        Dim Pages As String = "SELECT COUNT(*) FROM TEMPLATEENCPAGES WHERE TEMPLATEID = "
        Assert.Equal(0, CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Pages & Orders.CVE_DOC, ConnectionString)))
        Assert.Equal(1, CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Pages & Returns, ConnectionString)))
        Assert.Equal(1, EvreraProjectTests.CerrandoAvisos(Sub() Call New CLS_PLANTILLA().deletelog()))
    End Sub

    ' Job: a file is attached to a record and read back with its data, by section and by Id, and found by its attach date
    ' (also where dates are written day first, and in the instance's database while the global one is another); saved
    ' again under its Id, it is replaced.
    <Fact>
    Public Sub AttachedFileIsReadBackBySectionAndId()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Files As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach With {.ConnectionString = ConnectionString}
        Dim Data As Byte() = System.Text.Encoding.UTF8.GetBytes("contrato firmado")
        Dim Id As Integer = Files.Save(New CLS_FileAttachInfo With {.FileName = "contrato.pdf", .FileSize = Data.Length, .FileData = Data, .ContentType = "application/pdf", .ProgramSec = "VENTAS", .IdSec = 12})
        Assert.True(Id > 0)
        Dim Found As CLS_FileAttachInfo = Files.GetFileAttach("VENTAS", 12, True)
        Assert.Equal(Id, Found.Id)
        Assert.Equal("contrato.pdf", Found.FileName)
        Assert.Equal(Data, Found.FileData)
        Assert.Equal(Data, Files.GetFileData(Id))
        Assert.Null(Files.GetFileAttach(Id, False).FileData)
        Dim Attached As Date = Files.GetFileAttach(Id, False).AttachDate
        NewEbookDatabase()
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-MX")
        Try
            Assert.Equal(Id, Files.FindBy(New CLS_FileAttachInfo With {.AttachDate = Attached}, False).Single().Id)
            Assert.Equal(Id, Files.SimpleHelpFindBy(New CLS_FileAttachInfo With {.AttachDate = Attached}).Single().Id)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
        Dim Signed As Byte() = System.Text.Encoding.UTF8.GetBytes("contrato firmado por O'Brien")
        Assert.Equal(Id, Files.Save(New CLS_FileAttachInfo With {.Id = Id, .FileName = "firmado.pdf", .FileData = Signed, .ContentType = "application/pdf", .ProgramSec = "VENTAS", .IdSec = 12}))
        Assert.Equal(Signed, Files.GetFileData(Id))
    End Sub

    ' A file is attached to each of two fields of a record through CLS_FileFieldAttachmentBAL, read back by its key and
    ' replaced by a new one; a file without content is refused.
    <Fact>
    Public Sub FieldAttachmentIsStoredReadBackAndReplaced()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Files As New Books.CLS_FileFieldAttachmentBAL With {.ConnectionString = ConnectionString}
        Dim Invoice As Byte() = System.Text.Encoding.UTF8.GetBytes("factura de O'Brien")
        Dim Id As Integer = Files.Save(New CLS_FileFieldAttachInfo With {.BookId = 3, .SectionType = "E", .RowId = 7, .FieldName = "Factura", .FileName = "factura.pdf",
                                                                        .FileSize = Invoice.Length, .FileData = Invoice, .ContentType = ".pdf", .UserInitials = "ADM"})
        Dim Contract As Byte() = System.Text.Encoding.UTF8.GetBytes("contrato")
        Dim ContractId As Integer = Files.Save(New CLS_FileFieldAttachInfo With {.BookId = 3, .SectionType = "E", .RowId = 7, .FieldName = "Contrato", .FileName = "contrato.txt",
                                                                                .FileSize = Contract.Length, .FileData = Contract, .ContentType = ".txt", .UserInitials = "ADM"})
        Assert.True(Id > 0)
        Assert.NotEqual(Id, ContractId)
        Assert.Equal("factura.pdf", Files.GetFileName(3, "E", 7, "Factura"))
        Assert.Equal(Invoice, Files.GetFileData(3, "E", 7, "Factura"))

        Dim Signed As Byte() = System.Text.Encoding.UTF8.GetBytes("factura firmada")
        Assert.Equal(Id, Files.Save(New CLS_FileFieldAttachInfo With {.Id = Id, .BookId = 3, .SectionType = "E", .RowId = 7, .FieldName = "Factura", .FileName = "firmada.pdf",
                                                                     .FileSize = Signed.Length, .FileData = Signed, .ContentType = ".pdf", .UserInitials = "ADM"}))
        Assert.Equal("firmada.pdf", Files.GetFileName(3, "E", 7, "Factura"))
        Assert.Equal(Signed, Files.GetFileData(3, "E", 7, "Factura"))
        Assert.Equal(Contract, Files.GetFileData(3, "E", 7, "Contrato"))
        Assert.ThrowsAny(Of Exception)(Function() Files.Save(New CLS_FileFieldAttachInfo With {.BookId = 3, .SectionType = "E", .RowId = 8, .FieldName = "Factura", .FileName = "vacio.pdf",
                                                                                            .FileSize = 1, .FileData = New Byte() {}, .ContentType = ".pdf", .UserInitials = "ADM"}))
        Assert.Equal(String.Empty, Files.GetFileName(3, "E", 8, "Factura"))
    End Sub

    ' Every text, image and file read through the Designer properties of CoreFoundation's My.Resources modules
    ' (My.Resources, My.Resources.Imagenes, CRM.My.Resources, Front.My.Resources and their nested classes) has a value.
    ' Left out by name: the resource names the code itself hides, and the database scripts of the schema.
    <Fact>
    Public Sub EveryResourceTheCodeReadsHasAValue()
        Dim Hidden As String() = {"_Bg59msVwqpHhIRufawNvdb", "_Bjmq4XVmogqlWniEkixGep", "_IFzmNLa7YmU5TVQoOKoD58", "_Bk5U4fjouffH2bjTsCj6bo"}
        Dim Schema As String() = {"CreateDatabaseScript", "PassCreateDatabaseScript", "WelraviaCreateDatabaseScript", "UpgradeScript", "PassUpgradeScript",
                                  "WelraviaUpgradeScript", "SPUpdateRelationalCreateScript", "SPSaveRelationalCreateScript", "SplitFunctionCreateScript",
                                  "MinetraCreateDatabaseScript", "MinetraUpgradeScript"}
        Dim Missing As New List(Of String)
        Dim Read As Integer = 0
        For Each ResourceType As Type In GetType(CLS_EBOOKSTRUCT).Assembly.GetTypes()
            Dim Outer As Type = ResourceType
            While Outer.DeclaringType IsNot Nothing
                Outer = Outer.DeclaringType
            End While
            If Outer.Namespace Is Nothing OrElse Not Outer.Namespace.EndsWith(".My.Resources") Then Continue For
            For Each Resource As System.Reflection.PropertyInfo In ResourceType.GetProperties(System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.DeclaredOnly)
                If Resource.Name = "ResourceManager" OrElse Resource.Name = "Culture" OrElse Hidden.Contains(Resource.Name) OrElse Schema.Contains(Resource.Name) Then Continue For
                Read += 1
                Try
                    If Resource.GetValue(Nothing) Is Nothing Then Missing.Add(ResourceType.FullName & "." & Resource.Name)
                Catch ex As System.Reflection.TargetInvocationException
                    Missing.Add(ResourceType.FullName & "." & Resource.Name & ": " & ex.InnerException.Message)
                End Try
            Next
        Next
        Assert.True(Read > 300, "resources read: " & Read)
        Assert.True(Missing.Count = 0, String.Join(Environment.NewLine, Missing))
    End Sub

    ' Every form and user control of CoreFoundation can be created (their designers read their .resx).
    <Fact>
    Public Sub EveryCoreFormAndControlCanBeCreated()
        Dim Failures As New List(Of String)
        Dim Tried As Integer = 0
        For Each FormType As Type In GetType(CLS_EBOOKSTRUCT).Assembly.GetTypes()
            If FormType.IsAbstract OrElse Not (GetType(System.Windows.Forms.Form).IsAssignableFrom(FormType) OrElse GetType(System.Windows.Forms.UserControl).IsAssignableFrom(FormType)) Then Continue For
            Dim Constructor = FormType.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).FirstOrDefault()
            If Constructor Is Nothing Then Continue For
            Tried += 1
            Try
                Dim Args = Constructor.GetParameters().Select(Function(p) CoreArgumentFor(p.ParameterType)).ToArray()
                Using Created As System.Windows.Forms.Control = CType(Constructor.Invoke(Args), System.Windows.Forms.Control)
                End Using
            Catch ex As Exception
                Failures.Add(FormType.Name & ": " & If(ex.InnerException, ex).ToString())
            End Try
        Next
        Assert.True(Tried >= 15, "forms found: " & Tried)
        Assert.True(Failures.Count = 0, String.Join(Environment.NewLine, Failures))
    End Sub

    Private Shared Function CoreArgumentFor(ByVal ParameterType As Type) As Object
        If ParameterType Is GetType(String) Then Return String.Empty
        If ParameterType Is GetType(DataTable) Then Return New DataTable("Variables")
        If ParameterType.IsAssignableFrom(GetType(System.Windows.Forms.Panel)) Then Return New System.Windows.Forms.Panel()
        If ParameterType.IsValueType OrElse ParameterType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then Return Activator.CreateInstance(ParameterType)
        ' A control that takes another control (CTRL_SELFILTRO takes its CTRL_FILTRO): that one is made the same way.
        Dim Constructor = ParameterType.GetConstructors().OrderBy(Function(c) c.GetParameters().Length).FirstOrDefault()
        If Constructor Is Nothing OrElse Not GetType(System.Windows.Forms.Control).IsAssignableFrom(ParameterType) Then Return Nothing
        Return Constructor.Invoke(Constructor.GetParameters().Select(Function(p) CoreArgumentFor(p.ParameterType)).ToArray())
    End Function

    ' Job: a virtual book's key-column setting is saved under its new Id, loaded by its book, changed and saved again, keeping
    ' its database provider, and loaded by its Id; the other book's setting stays.
    <Fact>
    Public Sub VirtualKeyColumnSettingIsSavedAgainInItsOwnRow()
        NewEbookDatabase()
        Dim Clients As New CLS_Conf_TransfVirtual With {.UCve_bloq = 7, .UKeyCol = "Clave", .UTable = "Clientes", .UseFile = 1, .FileName = "clientes.xlsx", .WorkSheet = "Hoja1", .ProveedorBD = 1}
        Dim Id As Integer = Clients.Insert()
        Dim Suppliers As New CLS_Conf_TransfVirtual With {.UCve_bloq = 8, .UKeyCol = "Clave", .UTable = "Proveedores", .UseFile = 1, .FileName = "proveedores.xlsx", .WorkSheet = "Hoja1"}
        Suppliers.Insert()
        Dim Loaded As CLS_Conf_TransfVirtual = CLS_Conf_TransfVirtual.getObjectFromBookId(7)
        Assert.Equal(Id, Loaded.UId)
        Loaded.UTable = "Clientes 2024"
        Loaded.Update()
        Assert.Equal("Clientes 2024", CLS_Conf_TransfVirtual.getObjectFromBookId(7).UTable)
        Assert.Equal("Clientes 2024", New CLS_Conf_TransfVirtual(Id).UTable)
        Assert.Equal(1, CLS_Conf_TransfVirtual.getObjectFromBookId(7).ProveedorBD)
        Assert.Equal("Proveedores", CLS_Conf_TransfVirtual.getObjectFromBookId(8).UTable)
    End Sub

    Private Class BookInsertScript
        Inherits CLS_Conf_Bloq
        Public Function Script(ByVal Book As CLS_BookInfo) As String
            Return GetInsertScript(Book)
        End Function
    End Class
End Class
