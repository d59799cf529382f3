Namespace eBOOK.DataLayer.DefaultBooks
    Partial Public Class State
        ''' <summary>
        ''' Id of the help "Estados" over the book (key CF00ID and NameField), created on first use; 0
        ''' when the book is not installed.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return eBook.BusinessLayer.InternalBooks.CLS_SinfCatalogBook.GetOrCreateHelp(BookName, "Estados", "CF00ID", NameField)
        End Function
    End Class
End Namespace
