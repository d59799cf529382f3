' Stand-in for Microsoft.Office.Interop.Outlook as CLS_Email.SendEmailByOutlook names it: the application,
' mail item and attachments interfaces and the item type. A plain stand-in: Outlook itself is reached over
' COM from its class id, which cannot be done here, so nothing implements these interfaces.

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Interface _Application
        Function CreateItem(ByVal ItemType As OlItemType) As Object
    End Interface

    Public Interface Application
        Inherits _Application
    End Interface

    Public Interface _MailItem
        Property Subject As String
        Property HTMLBody As String
        Property [To] As String
        Property CC As String
        ReadOnly Property Attachments As Attachments
        Sub Send()
    End Interface

    Public Interface Attachments
        Function Add(ByVal Source As Object, ByVal Type As Object, ByVal Position As Object, ByVal DisplayName As Object) As Object
    End Interface

End Namespace
