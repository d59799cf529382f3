Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class EbookBooksTests

    ' Job 1: the installer reads a template-only book (no members of its own declared by the
    ' contract) through IInternalBook; the base class hands each call to the book's own members.
    <Fact>
    Public Sub TemplateOnlyBookAnswersThroughTheContract()
        Dim Book As IInternalBook = New CLS_RH_Estado_Civil()
        Assert.Equal("RH_Estado_Civil_Sist", Book.BookName)
        Assert.Equal("RH_Estado_Civil_Sist", Book.BookDescription)
        Assert.True(Book.FixedHeaderTable)
        Dim Fields As CLS_Template_Field_Collection = Book.GetTemplateFieldStruct()
        Assert.Equal(3, Fields.Count)
        Assert.Equal("Descripcion", CType(Fields(0), CLS_Template_Fields).FieldName)
    End Sub

    ' Job 1 (error path): the base class itself is found by the installer too; it has no name and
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

    ' Job 2: after a book is created CLS_Book builds every default book and verifies the helps of
    ' the one whose Name is the book's name (trimmed, any case): the budget book has nothing to
    ' verify, while the clients book looks for its book and fails without one.
    <Fact>
    Public Sub DefaultBookHelpsAreVerifiedOnlyForTheNamedBook()
        Dim Books As New CLS_Book
        Books.VerifyDefaultBookHelps("ePresupuesto")
        Dim Failure As Exception = Assert.ThrowsAny(Of Exception)(Sub() Books.VerifyDefaultBookHelps(" eclient "))
        Assert.Contains("libro de clientes", Failure.Message)
    End Sub

    ' ---- Jobs against the SQL Server stand-in, on databases made by the project's setup ----

    Private Shared Function Scalar(Sql As String) As Object
        Return SqlHelper.ExecuteScalar(Sql, [GLOBAL].CONFIG.SystemConnectionString)
    End Function

    ' Job 1: the internal-book installation finds every book class and creates the template (text fields in DOC_GRL01,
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
    End Sub

    ' Job 2: a module's default book is verified through CLS_Book: the first time it is created (template, CL_LIBROS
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
    End Sub

    ''' <summary>A book "CONTRATOS" with its own header and detail tables, created through CLS_Book.</summary>
    Private Shared Function NewContractsBook() As Integer
        ProjectDatabases.Prepare("record")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Fields As New CLS_Template_Field_Collection
        Fields.Add(New CLS_Template_Fields With {.FieldName = "Contrato", .Description = "Contrato", .FieldType = "TEXTO", .SectionType = "E"c, .Length = 50})
        Dim Template As New CLS_Template With {.Description = "CONTRATOS", .Version = "1.0", .TemplateType = CLS_TemplateInfo.eType.classic, .Fields = Fields}
        Dim Book As New CLS_BookInfo With {.Name = "CONTRATOS", .Description = "Contratos", .HeaderTableName = "CONTRATOS", .DetailTableName = "CONTRATOS_Detalle",
                                           .InitialFolio = 1, .ActualFolio = 1, .LastUser = "admin"}
        Return New CLS_Book().CreateBook(New CLS_BookStructure("CONTRATOS", Book, String.Empty, Template))
    End Function

    ' Job 3: a document (header and two detail lines) is saved through CLS_Book_Document; its number is the header's key,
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
    End Sub

    ' Job 3: rows added to a book's dataset are stored with the book's key and the user, and a dataset opened with a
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

    ' Job 4: a help over a book's table is saved, found by its Id, lists the table's values and tells which exist.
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
    End Sub

    ' Job 4: a note on a book's document is saved, read back by table and number, and changed.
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

    ' Job 4: session variables are stored under the session, read back by name in any case, overwritten, and gone once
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

    ' Job 4: a user's workspace session (prompts, filter, query) is saved, found by report and user, loaded by its Id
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
