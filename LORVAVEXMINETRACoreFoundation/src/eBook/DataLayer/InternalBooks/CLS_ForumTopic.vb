' Returns the visible rows of the iForumTopic book, ordered by ListOrder, after resolving its
' physical table through CLS_MAESTRA on each call with the instance's connection string.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
Public Class CLS_ForumTopic

    Public Const BookName As String = "iForumTopic"

    Public Property ConnectionString As String

    Public Sub New()
        If [GLOBAL].CONFIG IsNot Nothing AndAlso
           (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
            ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

#Region "General"

    Public Function GetSimpleHelpTable() As DataTable
        Dim HeaderTable As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        Dim SchemaName As String = HeaderTable.GetHeaderTableName(BookName)

        ' An empty or Nothing table name throws before any SQL is sent, instead of running a query
        ' with no table.
        If String.IsNullOrEmpty(SchemaName) Then Throw New Exception(String.Format("No se obtuvo el nombre físico de la entidad {0}", BookName))
        ' Rows are kept only where the database function dbo.Uf_iForumTopic_IsVisible returns 1
        ' for the row's ListOrder.
        Dim Sql As String = String.Format("SELECT * FROM {0} where dbo.Uf_iForumTopic_IsVisible(ListOrder)=1 ORDER BY ListOrder ASC", SchemaName)
        Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)

    End Function

#End Region

End Class
End Namespace
