Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports CLS_FieldValues = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_FieldValues
Imports CLS_GENERAL_FILTER = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.CLS_GENERAL_FILTER
Imports Functions = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions
Imports ModEnums = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Public Class EbookCoreTests
    ' Job 7: the layouts of the fixed eBook tables, as Chk_Net's VerifyEbookDatabaseSchema takes them.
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

    Private Shared Function Setting(name As String) As String
        Dim value As String = Environment.GetEnvironmentVariable("LORVAVEX_" & name)
        If String.IsNullOrEmpty(value) Then Throw New Exception("LORVAVEX_" & name & " is not set: run the tests with bash tests/run")
        Return value
    End Function

    ''' <summary>
    ''' A new database with the eBook tables these tests rely on; CONFIG points at it.
    ''' </summary>
    Private Shared Function NewEbookDatabase() As String
        Dim Server As String = String.Format("Data Source={0};User ID={1};Password={2};", Setting("SQLSERVER"), Setting("SQLSERVER_USER"), Setting("SQLSERVER_PASSWORD"))
        Dim Name As String = "ebook_" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Using cn As New SqlConnection(Server & "Initial Catalog=master")
            cn.Open()
            Using cmd As New SqlCommand("CREATE DATABASE " & Name, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Dim ConnectionString As String = Server & "Initial Catalog=" & Name
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            For Each Sql As String In {
                "CREATE TABLE CL_LIBROS (Id int IDENTITY(1,1) PRIMARY KEY, Nombre nvarchar(100), Descripcion nvarchar(500), ConfPlantillasId int, FechaCreacion datetime, FechaCierre datetime, FolioInicial int, FolioActual int, Status nvarchar(10), UltimoUsuario nvarchar(50), FechaUltimaModificacion datetime, ReporteFinal nvarchar(255), Posicion int, EsMensual char(1), ReporteIntermedio nvarchar(255), OptionalProcess nvarchar(255), OptionalParameters nvarchar(255), MandatoryProcess nvarchar(255), MandatoryParameters nvarchar(255), EsVirtual bit, EsAreaDeTrabajo bit, EsLibroInterno bit, EsLibroExcel bit, Parcial1 nvarchar(100), Parcial2 nvarchar(100), Parcial3 nvarchar(100), Parcial4 nvarchar(100), Parcial5 nvarchar(100), ListaTareas1 int, ListaTareas2 int, Carpeta nvarchar(255), EsForModule bit, ModuleName nvarchar(100), IdObjetoObligatorio int, Notas nvarchar(500), Documentacion nvarchar(max), Eliminado bit, PlantillaOrigenId int, TablaEncabezado nvarchar(128), TablaDetalle nvarchar(128), Icono nvarchar(255), FechaEliminacion datetime)",
                "CREATE TABLE TB_CONF_DOC (Cve_Doc int IDENTITY(1,1) PRIMARY KEY, Tipo_Doc int, Desc_Doc nvarchar(255), Ult_Pasw nvarchar(50), Ult_Acc datetime, Alto_Pnlenc int, Reporte nvarchar(255), PlantillaPadre int, Cve_Bloq int, Estatus char(1), Common_Template int, Version nvarchar(50))",
                "CREATE TABLE ebook_documentos_capturados_enc (id int, nom_tabla nvarchar(100), nombre nvarchar(128))",
                "CREATE TABLE ebook_documentos_capturados_details (id int, nom_tabla nvarchar(100), nombre nvarchar(128))"}
                Using cmd As New SqlCommand(Sql, cn)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
        LORVAVEX.EVRERA.[GLOBAL].CONFIG = New LORVAVEX.EVRERA.BusinessLayer.CLS_Config99() With {.SystemConnectionString = ConnectionString, .CONN_STRING_BOOK = ConnectionString}
        Return ConnectionString
    End Function

    Private Shared Sub Execute(ConnectionString As String, Sql As String)
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(Sql, cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Job 1: a book row is saved in CL_LIBROS and read back by its new Id.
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

    ' Job 1: books are found by example; the final report is one of the criteria.
    <Fact>
    Public Sub BooksAreFoundByTheirFinalReport()
        Dim ConnectionString As String = NewEbookDatabase()
        Dim Books As New CLS_Conf_Bloq(ConnectionString)
        Books.Insert(New CLS_BookInfo With {.Name = "VENTAS", .Report1 = "RPT_VENTAS"})
        Books.Insert(New CLS_BookInfo With {.Name = "COMPRAS", .Report1 = "RPT_COMPRAS"})
        Dim Found As List(Of CLS_BookInfo) = Books.FindBy(New CLS_BookInfo With {.Report1 = "RPT_COMPRAS"})
        Assert.Equal("COMPRAS", Found.Single().Name)
    End Sub

    ' Job 2: a template is saved in TB_CONF_DOC and loaded again by its key.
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

    ' Job 5: a record is saved in a book's header table (found through ebook_documentos_capturados_enc),
    ' changed by the identity the insert returned, and read back.
    <Fact>
    Public Sub RecordIsSavedChangedAndReadBackInItsBook()
        Dim ConnectionString As String = NewEbookDatabase()
        Execute(ConnectionString, "CREATE TABLE bloqenc_1 (" & CLS_MAESTRA.sqlEncCreateFields & ", Cliente nvarchar(50), Importe numeric(18,2), Alta datetime)")
        Execute(ConnectionString, "CREATE TABLE bloqdet_1 (" & CLS_MAESTRA.sqlDetCreateFields & ", Partida nvarchar(50))")
        Execute(ConnectionString, "INSERT INTO ebook_documentos_capturados_enc VALUES (1, 'VENTAS', 'bloqenc_1')")
        Execute(ConnectionString, "INSERT INTO ebook_documentos_capturados_details VALUES (1, 'VENTAS', 'bloqdet_1')")

        Dim Header As New List(Of CLS_FieldValues) From {
            New CLS_FieldValues("Cliente", "Ana O'Neil"),
            New CLS_FieldValues("Importe", "150.5", ModEnums.FieldType.Numero),
            New CLS_FieldValues("Alta", "2024-03-01", ModEnums.FieldType.Fecha)}
        Dim Lines As New List(Of List(Of CLS_FieldValues)) From {
            New List(Of CLS_FieldValues) From {New CLS_FieldValues("Partida", "A")},
            New List(Of CLS_FieldValues) From {New CLS_FieldValues("Partida", "B")}}
        Dim Id As Integer = Functions.InsertinBook("VENTAS", Header, Lines, ConnectionString)
        Assert.True(Id > 0)

        Dim Changed As Integer = Functions.UpdateinBook("VENTAS", New List(Of CLS_FieldValues) From {New CLS_FieldValues("Importe", 99, ModEnums.FieldType.Numero)}, Nothing, Id, ConnectionString)
        Assert.Equal(1, Changed)

        Dim Row As DataRow = Functions.GetSimpleQueryTable(Nothing, "bloqenc_1", New CLS_GENERAL_FILTER() {
            New CLS_GENERAL_FILTER(CLS_GENERAL_FILTER.JoinFilterOperator.None, "CVE_ENC", CLS_GENERAL_FILTER.Comparators.Equal, Id)}).Rows(0)
        Assert.Equal("Ana O'Neil", Row("Cliente").ToString.Trim)
        Assert.Equal(99D, CDec(Row("Importe")))
        Assert.Equal(New Date(2024, 3, 1), CDate(Row("Alta")))
        Assert.Equal(2, Functions.GetSimpleQueryTable({"Partida"}, "bloqdet_1", "CVE_ENC = " & Id).Rows.Count)
    End Sub

    ' Job 1: a book's header and detail tables are created from the fixed columns and the template's
    ' columns in catalogos.dbo.dic_datos.
    <Fact>
    Public Sub BookTablesAreCreatedWithFixedAndTemplateColumns()
        Dim ConnectionString As String = NewEbookDatabase()
        Execute(ConnectionString, "CREATE TABLE eBOOK_AREAS (id_nombres int IDENTITY(1,1) PRIMARY KEY, area nvarchar(128) NOT NULL)")
        Execute(ConnectionString, "IF DB_ID('catalogos') IS NULL CREATE DATABASE catalogos")
        Execute(ConnectionString, "IF OBJECT_ID('catalogos.dbo.dic_datos') IS NULL CREATE TABLE catalogos.dbo.dic_datos (nom_col nvarchar(128), tipo_col char(1), tamano int, id_ref int, nom_tabla nvarchar(128))")
        Dim TemplateId As Integer = New Random().Next(1000, 100000)
        Execute(ConnectionString, String.Format("INSERT INTO catalogos.dbo.dic_datos VALUES ('Cliente', 'C', 60, {0}, '{0}'), ('Importe', 'N', 0, {0}, '{0}')", TemplateId))

        Dim Maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Maestra.CreateTabEnc("bloqenc_" & TemplateId, TemplateId)
        Maestra.CreateTabDet("bloqdet_" & TemplateId, TemplateId)

        Dim Header As DataTable = Functions.getTableSchema("bloqenc_" & TemplateId, ConnectionString)
        For Each Column As String In {"CVE_ENC", "CVE_BLOQ", "NUM_DOC", "USUARIO", "ELIMINADO", "Cliente", "Importe"}
            Assert.True(Header.Columns.Contains(Column), Column)
        Next
        Assert.True(Header.Columns("CVE_ENC").AutoIncrement)
        Dim Detail As DataTable = Functions.getTableSchema("bloqdet_" & TemplateId, ConnectionString)
        Assert.True(Detail.Columns.Contains("CVE_ENC") AndAlso Detail.Columns.Contains("Cliente"))
        Assert.Equal(2, Functions.GetSimpleQueryTable(Nothing, "eBOOK_AREAS", "area LIKE 'bloq%_" & TemplateId & "'").Rows.Count)
    End Sub

    ' Job 15: a file is attached to a record and read back with its data, by section and by Id.
    <Fact>
    Public Sub AttachedFileIsReadBackBySectionAndId()
        Dim ConnectionString As String = NewEbookDatabase()
        Execute(ConnectionString, "CREATE TABLE FileAttach (Id int IDENTITY(1,1) PRIMARY KEY, FileName nvarchar(255), FileSize int, FileData varbinary(max), ContentType nvarchar(100), ProgramSec nvarchar(100), IdSec int, AttachDate datetime DEFAULT (getdate()))")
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

    Private Class BookInsertScript
        Inherits CLS_Conf_Bloq
        Public Function Script(ByVal Book As CLS_BookInfo) As String
            Return GetInsertScript(Book)
        End Function
    End Class
End Class
