Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A page (tab) of a template's header, stored in the TemplatePages_Sist book.
''' </summary>
Public Class CLS_TemplateHeaderPageInfo
    Public Property Id As Integer
    Public Property TemplateId As Integer
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property Order As Integer
End Class
End Namespace
