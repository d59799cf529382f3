' Loads every row of the iQuestions book in ascending ListOrder, resolving its physical table
' through CLS_MAESTRA on each call with the same connection string the query uses.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook.DataLayer.InternalBooks
    Public Class CLS_ForumQuestionDAL
        Public Const BookName As String = "iQuestions"
        Public Property ConnectionString As String

        ''' <summary>
        ''' A missing config only leaves ConnectionString Nothing, and no table name is resolved
        ''' here.
        ''' </summary>
        Public Sub New()

            If [GLOBAL].CONFIG IsNot Nothing AndAlso
               (Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString)) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If

        End Sub

        Public Function GetSimpleHelpTable() As DataTable
            ' The lookup receives this instance's connection string, so changing ConnectionString
            ' after construction also redirects the table-name lookup.
            Dim Mvalue As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim SchemaName As String = Mvalue.GetHeaderTableName(BookName)
            Dim Sql As String = String.Format("SELECT * FROM {0} ORDER BY ListOrder ASC", SchemaName)
            Return SqlHelper.ExecuteDatatable(Sql, ConnectionString)
        End Function

    End Class
End Namespace
