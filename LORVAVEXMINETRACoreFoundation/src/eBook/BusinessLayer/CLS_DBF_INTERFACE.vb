' Wraps CLS_DBFQUERY.QueryDBF. It returns a DataTable for a named table at a path, or Nothing when
' either argument is Nothing or blank, or when the query throws. Errors are only written to the
' console.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
Public Class CLS_DBF_INTERFACE
    Public Shared Function getDBFTable(ByVal TableName As String, ByVal Path As String) As System.Data.DataTable
        Try
            ' Whitespace-only values count as blank, but QueryDBF receives the untrimmed strings.
            If Not TableName Is Nothing AndAlso TableName.Trim <> String.Empty AndAlso Not Path Is Nothing AndAlso Path.Trim <> String.Empty Then
                Return CLS_DBFQUERY.QueryDBF(TableName, Path)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Console.WriteLine("Error in " & ex.TargetSite.Name & " " & ex.Message)
            Return Nothing
        End Try
    End Function
End Class
End Namespace
