Namespace eBook.EntityObjects.DefaultBooks
''' <summary>
''' A product category; categories nest through ParentId.
''' </summary>
Public Class CLS_ProductCategoryInfo
    Public Property Id As Integer
    Public Property Code As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    Public Property ParentId As Integer
    Public Property IsActive As Boolean
End Class
End Namespace
