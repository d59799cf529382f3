Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A contact directory: the book that holds its contacts and whether every user sees it.
''' </summary>
Public Class CLS_ContactDirectoryConfigInfo
    Public Property Id As Integer
    Public Property Code As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property BookId As Integer
    Public Property IsPublic As Boolean
End Class
End Namespace
