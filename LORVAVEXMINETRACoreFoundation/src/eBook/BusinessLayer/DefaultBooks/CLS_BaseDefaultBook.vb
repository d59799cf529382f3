Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Base of the default books (clients, suppliers, employees, accounts...). CLS_Book creates
    ''' every direct heir after a book is created, and calls Verify on the one whose Name is the
    ''' book's name, so the helps of its fields exist.
    ''' </summary>
    Public MustInherit Class CLS_BaseDefaultBook
        Public Sub New()
        End Sub

        ''' <summary>Name of the default book.</summary>
        Public MustOverride ReadOnly Property Book_Name As String

        ''' <summary>Creates the helps (lookups) of the book's fields when they are missing.</summary>
        Public MustOverride Sub VerifyHelpinFields()

        Public Property BookId As String

        Public Property ConnectionString As String

        ''' <summary>Book_Name trimmed and upper-cased, as CLS_Book compares it.</summary>
        Public ReadOnly Property Name As String
            Get
                If Book_Name Is Nothing Then Return String.Empty
                Return Book_Name.Trim.ToUpper
            End Get
        End Property

        Public Sub Verify()
            VerifyHelpinFields()
        End Sub
    End Class
End Namespace
