' Loads and saves project permission flags in the PermisosPro table for one cIniciales value.
' GetProjectPermitions passes through to a private loader that returns a Hashtable from cPermiso
' to lPermiso. GetProjectPermitionsDbMinetra returns the same rows as named tuples that also carry
' Level. SaveProjectPermitions writes a Hashtable of that shape back as a single batch.
' ConnectionString is taken from the global configuration when that value is non-empty; otherwise
' it stays Nothing until a caller sets it.
Namespace ABCP.DataLayer
Public Class CLS_ProjectPermit
    Public Sub New()
        If (LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)) Then
            Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString
        End If
    End Sub

    Public Property ConnectionString As String

    Public Function GetProjectPermitions(Iniciales As String) As Hashtable
        Return Me.HGetProjectPermitions(Iniciales)
    End Function

    Private Function HGetProjectPermitions(Iniciales As String) As Hashtable
        Dim objHashTable As New Hashtable
        ' Quotes in the initials are doubled, and Nothing becomes '', which matches only rows with
        ' empty initials.
        Dim strSQL As String = String.Format("SELECT cPermiso,lPermiso FROM PermisosPro WHERE cIniciales='{0}'", If(Iniciales, String.Empty).Replace("'", "''"))
        Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
            For Each dr As DataRow In dt.Rows
                ' A DBNull flag is stored as False. Hashtable.Add throws ArgumentException if the
                ' same cPermiso appears twice.
                objHashTable.Add(dr("cPermiso"), IIf((Not IsDBNull(dr("lPermiso"))), dr("lPermiso"), False))
            Next
        End If
        Return objHashTable
    End Function

    Public Function GetProjectPermitionsDbMinetra(Iniciales As String) As List(Of (Permiso As String, Habilitado As Boolean, Level As Integer))
        Dim liPermisos As New List(Of (Permiso As String, Habilitado As Boolean, Level As Integer))
        Dim strSQL As String = String.Format("SELECT cPermiso,lPermiso,Level FROM PermisosPro WHERE cIniciales='{0}'", If(Iniciales, String.Empty).Replace("'", "''"))
        Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
        If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
            For Each dr As DataRow In dt.Rows
                ' A row with cPermiso "5", lPermiso NULL and Level NULL becomes ("5", False, 99).
                liPermisos.Add((Permiso:=dr("cPermiso"),
                                Habilitado:=If(IsDBNull(dr("lPermiso")) = False, dr("lPermiso"), False),
                                Level:=If(IsDBNull(dr("Level")) = False, dr("Level"), 99)))
            Next
        End If
        Return liPermisos
    End Function

    ''' <summary>
    ''' Each key is written as an Integer. Each value is written as 1 when true and 0
    ''' otherwise. All statements go to the server as one batch, and True is returned once it runs.
    ''' </summary>
    Public Function SaveProjectPermitions(Iniciales As String, ProjectPermitions As Hashtable) As Boolean
        Dim strSQL As New System.Text.StringBuilder
        Dim strIniciales As String = If(Iniciales, String.Empty).Replace("'", "''")
        ' A Nothing hashtable throws here. A key that CInt cannot convert throws before any SQL is
        ' sent, because the batch executes only after the loop.
        For Each Permiso As Object In ProjectPermitions.Keys
            ' For each key, the batch deletes the row, then runs the UPDATE, then inserts a fresh
            ' row. Key 5 with value True for "AB" leaves the single row ('AB','5',1). Permissions
            ' that are not keys in the table are left untouched.
            strSQL.AppendLine(String.Format("Delete From PermisosPro Where cIniciales='{0}' And cPermiso='{1}';", strIniciales, CInt(Permiso)))
            strSQL.AppendLine(String.Format("UPDATE PermisosPro SET lPermiso={0} WHERE cIniciales='{1}' AND cPermiso='{2}';", IIf(ProjectPermitions(Permiso), 1, 0), strIniciales, CInt(Permiso)))
            strSQL.AppendLine(String.Format(""))
            strSQL.AppendLine(String.Format("INSERT INTO PermisosPro(cIniciales, cPermiso, lPermiso) VALUES('{0}', '{1}', {2});", strIniciales, CInt(Permiso), IIf(ProjectPermitions(Permiso), 1, 0)))
        Next
        LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString, Me.ConnectionString)
        Return True
    End Function

End Class
End Namespace
