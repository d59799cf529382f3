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

End Class
