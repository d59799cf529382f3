' Lists the header ids recorded for one reporting year and month across the header tables of
' several books. It resolves each book's table through CLS_MAESTRA and joins the per-table selects
' with UNION. The combined query runs once on the connection string taken from global
' configuration at construction.
Imports Oracle.ManagedDataAccess.Client

Namespace eBook.DataLayer.Facturak

    Public Class CLS_OperacionDAL

#Region "Properties"
        Public Property ConnectionString() As String

#End Region

#Region "Constructor"

        Sub New()
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing Then
                ' SET EL STRING DE CONEXION DE LA CONFIGURACION DEL SISTEMA.
                If Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                    Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                End If
            End If
        End Sub
#End Region

#Region "Methods"

        ''' <summary>
        ''' Each book id costs one table-name lookup. For books 3 and 5, the text becomes "select
        ''' id_head from T3 where ... UNION select id_head from T5 where ...". UNION removes
        ''' duplicate ids, and an empty list leaves the query text empty.
        ''' </summary>
        Public Function GetComprobantesXContabilizar(ByVal BookIds As ArrayList, ByVal AnioProceso As Integer, ByVal MesProceso As Integer) As DataTable

            Dim dtResultado As DataTable = Nothing
            Dim sQuery As String = String.Empty

            For Each iBook As Integer In BookIds
                Dim headerTableName = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}.GetHeaderTableName(iBook)

                sQuery = sQuery & IIf(String.IsNullOrEmpty(sQuery), String.Empty, " UNION ") & " select id_head from " & headerTableName & " where ANIO_REP = " & AnioProceso & " AND MES_REP = " & MesProceso & ""

            Next
            dtResultado = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sQuery, Me.ConnectionString)
            Return dtResultado
        End Function

#End Region

    End Class
End Namespace
