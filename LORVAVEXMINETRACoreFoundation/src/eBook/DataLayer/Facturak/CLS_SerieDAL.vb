' Reads series data through SqlHelper, using the connection string taken from the global
' configuration when the class is built. Each query first asks CLS_MAESTRA for the physical table
' name behind the logical name, then puts that name into the SQL text. One method returns only the
' series Ids, and the other joins series to their assignment rows.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.DataLayer.Facturak
Public Class CLS_SerieDAL

    Public Sub New()

        ' The null check on CONFIG lets construction succeed without configuration, and in that
        ' case ConnectionString stays Nothing until a caller sets it.
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub
    Public Property ConnectionString As String

    ''' <summary>
    ''' Logical table name, resolved to a physical name through CLS_MAESTRA on every call.
    ''' </summary>
    Private m_HeaderTableName As String = "Series_0"

    Public Function GetSeriesBookIds() As ArrayList
        Dim DBIds As ArrayList = Nothing
        Dim EntityObjects As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
        Dim HeaderTableName As String = EntityObjects.GetHeaderTableName(m_HeaderTableName)
        Dim sqlstr As String = String.Format("SELECT *  FROM {0} BOOKS ", HeaderTableName)
        Dim ds As DataTable = SqlHelper.ExecuteDatatable(sqlstr, Me.ConnectionString)
        Dim Ids As ArrayList = New ArrayList()

        ' When the query returns no rows or Nothing, the loop is skipped and the caller still gets
        ' an empty ArrayList, never Nothing.
        If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
            For Each l_Row As DataRow In ds.Rows
                Ids.Add(l_Row("Id"))
            Next
        End If

        DBIds = Ids
        Return DBIds
    End Function

    Public Function GetSeriesPAG() As DataTable

        Dim EntityObjects As CLS_MAESTRA = New CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
        Dim HeaderTableName As String = EntityObjects.GetHeaderTableName(m_HeaderTableName)
        Dim AsignacionName As String = EntityObjects.GetHeaderTableName("Asignacion_0")


        ' The aliases keep the column references valid whatever physical names are resolved. The
        ' inner join drops series that have no assignment and repeats a series once per assignment
        ' row, so a series with two assignments appears twice, next to each other because of the
        ' Id ordering.
        Dim sqlstr As String = String.Format("SELECT Series_0.Id, Series_0.Serie, Asignacion_0.Fin, Asignacion_0.Seccion FROM {0} Series_0 INNER JOIN {1} Asignacion_0 ON Series_0.Id = Asignacion_0.serie order by Series_0.Id ", HeaderTableName, AsignacionName)
        Dim dsResult As DataTable = SqlHelper.ExecuteDatatable(sqlstr, Me.ConnectionString)

        Return dsResult
    End Function

End Class
End Namespace
