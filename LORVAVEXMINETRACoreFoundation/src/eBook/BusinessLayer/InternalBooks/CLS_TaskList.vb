' Provides the task-list internal book's fixed name, "Task_List", which callers read through the
' read-only BookName property.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_TaskList

    Private dd As Global.LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks.CLS_TaskList
    Public ReadOnly Property BookName() As String
        Get
            Return "Task_List"
        End Get
    End Property

End Class
End Namespace
