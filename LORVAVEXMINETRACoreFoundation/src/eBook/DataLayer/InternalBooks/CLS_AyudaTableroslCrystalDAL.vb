' Returns the help entries of the AyudaTablerosCrystal book for one filter value as Id and Valor
' columns, taking the table name and the connection from the global configuration. A missing table
' and any query error both reach the caller wrapped with the Error cargando ayudas prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
    Public Class CLS_AyudaTableroslCrystalDAL


        Public Const BookName As String = "AyudaTablerosCrystal"

        Public Shared Function GetSimpleHelpTable(idfiltro As Integer) As DataTable
            Try
                Dim HeaderTable = Functions.GetHeaderTableName(BookName, [GLOBAL].CONFIG.SystemConnectionString)

                If Not String.IsNullOrEmpty(HeaderTable) Then
                    ' The format slots are {0} the table, {1} the integer filter and {2} the Ayuda
                    ' column, which comes back as Id while Descripcion becomes Valor. A fixed list
                    ' of Ayuda values is excluded through the chained <> tests, and each further
                    ' exclusion needs another and-clause in this literal.
                    Dim sSQL = String.Format(
                        "SELECT {2} AS Id, Descripcion AS Valor FROM {0}  where [idfiltro]={1}" &
                        " and {2}<>'Error_20210909_01' and {2}<>'Error_20210909_02' and {2}<>'Error_20210909_03'" &
                        " and {2}<>'Error_20210910_01' and {2}<>'Error_20210910_02' and {2}<>'Error_20210910_03'" &
                        " and {2}<>'Error_20211028_02' and {2}<>'Error_20211028_04' and {2}<>'moveMainToStartPoint(Blue 8 100)'" &
                        " and {2}<>'Error_20211101_04' and {2}<>'Error_20211101_05'" &
                        " and {2}<>'Error_20211202_01' and {2}<>'Error_20211202_02' and {2}<>'Error_230324_01' ORDER BY Id",
                        HeaderTable, idfiltro, "Ayuda")

                    Dim dt = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.SystemConnectionString)
                    Return dt
                Else
                    Throw New Exception("No se encuentra la tabla de " & BookName & " en la bases de datos.")
                End If
            Catch ex As Exception
                Dim msg As String = $"Error cargando ayudas: {ex.Message}"
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
    End Class
End Namespace
