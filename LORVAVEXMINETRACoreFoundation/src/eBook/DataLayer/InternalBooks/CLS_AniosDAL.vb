' Supplies the Anios lookup table as Id and Nombre sorted ascending by Nombre, resolving the table
' name and the connection from the global configuration on every call.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_AniosDAL


        Public Const BookName As String = "Anios"


        Public Shared Function GetSimpleHelpTable() As DataTable
            Try
                ' The function is Shared and reads [GLOBAL].CONFIG directly, so a missing
                ' configuration or a failed lookup reaches the caller wrapped with the Error
                ' cargando tablero prefix.
                Dim HeaderTable = Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)

                Dim sSQL = String.Format("SELECT Id,{0} FROM {1} ORDER BY {2} ASC", "Nombre", HeaderTable, "Nombre")

                Dim dt = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.SystemConnectionString)
                Return dt

            Catch ex As Exception
                Dim msg As String = String.Format("Error cargando tablero: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
    End Class
End Namespace
