Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' Link of a complementary control: a field of the source book that fills a prompt of the
''' template (table coen_compcontrolrelations).
''' </summary>
Public Class CLS_ComplementaryTemplateControlRelationInfo
    Public Const Column_BookSourceField As String = "book_sourcefield"
    Public Const Column_TargetPrompt As String = "target_prompt"

    Public Sub New()
    End Sub

    Public Sub New(ByVal BookSourceField As String, ByVal TargetPrompt As String)
        Me.BookSourceField = BookSourceField
        Me.TargetPrompt = TargetPrompt
    End Sub

    Public Property BookSourceField As String = String.Empty
    Public Property TargetPrompt As String = String.Empty
End Class
End Namespace
