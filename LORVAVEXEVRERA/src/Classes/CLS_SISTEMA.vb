' Reads active systems from TB_SISTEMA ordered by name, with columns aliased to this class's
' property names. Query failures show a message box rather than propagate to the caller.
Namespace Classes
Public Class CLS_SISTEMA
    Public Property IDSISTEMA_CO As Integer
    Public Property SISTEMA_NO As String
    Public Property IDSISTEMA_PARAM_NR As String

    Public Shared Function [GetAllSistemas_] As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim dt0 As DataTable = DataAccess.SqlHelper.ExecuteDatatable(
                "SELECT
                    CO_IDSISTEMA IDSISTEMA_CO,
                    NO_SISTEMA SISTEMA_NO,
                    NR_IDSISTEMA_PARAM IDSISTEMA_PARAM_NR
                FROM
                    TB_SISTEMA
                WHERE
                    ST_ACTIVO = 1
                ORDER BY
                    NO_SISTEMA", [GLOBAL].CONFIG.CONN_STRING_PASS)

            ' Set only after a successful query, so on failure the method returns Nothing.
            dt = dt0
        Catch ex As Exception
            MessageBox.Show("Error al obtener sistemas: " + ex.Message)
        End Try

        Return dt
    End Function
End Class
End Namespace
