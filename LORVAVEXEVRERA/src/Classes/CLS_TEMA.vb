' Reads active subjects from TB_TEMA ordered by name, with columns aliased to this class's
' property names, using the same helper and connection string as the system query.
Namespace Classes
Public Class CLS_TEMA
    Public Property IDTEMA_CO As Integer
    Public Property TEMA_NO As String

    Public Shared Function [GetAllSubjects_] As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim dt0 As DataTable = DataAccess.SqlHelper.ExecuteDatatable(
                "SELECT
                    CO_IDTEMA IDTEMA_CO,
                    NO_TEMA TEMA_NO
                FROM
                    TB_TEMA
                WHERE
                    ST_ACTIVO = 1
                ORDER BY
                    NO_TEMA",
                [GLOBAL].CONFIG.CONN_STRING_PASS)

            ' Stays Nothing when the query throws, so callers must check for Nothing.
            dt = dt0
        Catch ex As Exception
            MessageBox.Show("Error al obtener sistemas: " + ex.Message)
        End Try

        Return dt
    End Function
End Class
End Namespace
