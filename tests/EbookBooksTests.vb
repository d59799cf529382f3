Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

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

    ' Job 1: the internal-book installation finds every book class, creates the template (text fields in
    ' DOC_GRL01, numbers in Doc_Num03), the CL_LIBROS row and the tables named after the book, and goes on past
    ' the books that fail (hidden names and fields, field types the engine does not know).
    <Fact>
    Public Sub InternalBookInstallationCreatesTheBooksWhoseNamesAreKnown()
        ProjectDatabases.Prepare("ibook")
        [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "admin", .Iniciales = "ADM"}
        Dim Installer As New CLS_InternalBook_StructVerification With {.ProgressTable = New Data.GeneralTables.ProgressTableDataTable}
        Installer.ExecuteBookVerification()

        For Each Book As String In {"RH_Estado_Civil_Sist", "RH_Idiomas_Sist", "IND_AN_PROF", "iEmailTemplate", "Usuario_ConTabPwd"}
            Assert.Equal(Book, Scalar("SELECT TablaEncabezado FROM CL_LIBROS WHERE EsLibroInterno = 1 AND Nombre = '" & Book & "'"))
            Assert.True(SqlHelper.TableExists(Book, [GLOBAL].CONFIG.SystemConnectionString), Book)
            Assert.True(SqlHelper.TableExists(Book & "_Detalle", [GLOBAL].CONFIG.SystemConnectionString), Book)
        Next
        Assert.Equal("Libro de Idiomas", Scalar("SELECT Descripcion FROM CL_LIBROS WHERE Nombre = 'RH_Idiomas_Sist'"))
        Assert.Equal(3, CInt(Scalar("SELECT COUNT(*) FROM DOC_GRL01 g JOIN CL_LIBROS l ON g.Cve_Doc = l.ConfPlantillasId WHERE l.Nombre = 'RH_Estado_Civil_Sist'")))
        Assert.True(CInt(Scalar("SELECT COUNT(*) FROM Doc_Num03 n JOIN CL_LIBROS l ON n.Cve_Doc = l.ConfPlantillasId WHERE l.Nombre = 'IND_AN_PROF'")) > 0)
        ' A book whose name and fields are hidden strings is not installed.
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM CL_LIBROS WHERE Nombre = '" & New CLS_TemplateFilters().BookName & "'")))
        Assert.StartsWith("Validando", Installer.ProgressTable.Rows(0)("Message").ToString())
    End Sub

End Class
