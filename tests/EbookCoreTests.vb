Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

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

    Private Class BookInsertScript
        Inherits CLS_Conf_Bloq
        Public Function Script(ByVal Book As CLS_BookInfo) As String
            Return GetInsertScript(Book)
        End Function
    End Class
End Class
