Namespace eBOOK.DataLayer.DefaultBooks
    Partial Public Class Country
        ''' <summary>
        ''' Id of the help "Países" over the book (key rec_id and NameField), created on first use; 0
        ''' when the book is not installed.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return eBook.BusinessLayer.InternalBooks.CLS_SinfCatalogBook.GetOrCreateHelp(BookName, "Países", "rec_id", NameField)
        End Function
    End Class
End Namespace
