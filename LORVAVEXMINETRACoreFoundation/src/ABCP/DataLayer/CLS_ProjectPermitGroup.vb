' Reads project permission flags from two tables, using the connection taken from CONFIG_CORP.
' ProjectsGroupPermits is queried by group identifier and Permissions by numeric project id. Both
' queries alias their columns to cPermiso and lPermiso, matching the Hashtable shape that
' CLS_ProjectPermit returns. Each result maps the permission to its flag, with DBNull flags stored
' as False.
Namespace ABCP.DataLayer
Public Class CLS_ProjectPermitGroup
    Sub New()
        ' The test is on DbMinetraServer, but the value copied is DbMinetraConnectionString.
        ' Without it, ConnectionString stays Nothing.
        If (LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraServer)) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString
        End If
    End Sub
    Public Property ConnectionString As String
    ''' <summary>
    ''' Quotes in the group code are doubled before it is placed in the query. A duplicate Permiso
    ''' in the result makes Hashtable.Add throw.
    ''' </summary>
    Public Function GetProjectPermissions(GroupCode As String) As Hashtable
        Dim ht As New Hashtable
        Dim strSQL As String = String.Format("SELECT Permiso AS cPermiso,Habilitado AS lPermiso FROM ProjectsGroupPermits WHERE GroupIdentifier='{0}'", If(GroupCode, String.Empty).Replace("'", "''"))
        Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
            For Each dr As DataRow In dt.Rows
                ht.Add(dr("cPermiso"), If(Not IsDBNull(dr("lPermiso")), dr("lPermiso"), False))
            Next
        End If
        Return ht
    End Function

    ''' <summary>
    ''' No return type is declared, so the Hashtable is returned as Object. ProjectKey is parsed
    ''' with invariant culture and integer style, so " 42 " becomes 42 and the query uses
    ''' Project_Id=42, while "12a" throws. Failures are rethrown with the original exception kept as
    ''' the inner exception.
    ''' </summary>
    Public Function GetPermissionsByProject(ProjectKey As String)
        Dim ht As New Hashtable
        Try
            Dim lngProjectKey As Long
            If (Not Long.TryParse(ProjectKey, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, lngProjectKey)) Then
                Throw New ArgumentException("ProjectKey must be a numeric project identifier", NameOf(ProjectKey))
            End If
            Dim strSQL As String = String.Format("SELECT Permiso AS cPermiso, Habilitado AS lPermiso FROM Permissions WHERE Project_Id={0}", lngProjectKey.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
            If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                For Each dr As DataRow In dt.Rows
                    ht.Add(dr("cPermiso"), If(Not IsDBNull(dr("lPermiso")), dr("lPermiso"), False))
                Next
            End If
            Return ht
        Catch ex As Exception
            Throw New Exception(String.Format("Error when try to load Permissions by project: {0}", ex.Message), ex)
        End Try
    End Function

End Class
End Namespace
