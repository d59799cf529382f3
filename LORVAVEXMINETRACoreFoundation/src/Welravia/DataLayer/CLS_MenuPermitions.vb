' Reads and writes menu permissions kept in three tables: NIVMEN19 by user initials, NIVMEN20 by
' position code and NIVMEN21 by group code. Each SQL statement is built as text, with SqlText
' doubling single quotes inside quoted values. The save methods insert one row per call and return
' True, and any database exception reaches the caller. GetAllUserPermitions reads the
' VW_UserMenuPermitions view by user, by position and by group, and merges the three results.
' Every query uses the ConnectionString property, so it must be set by a constructor or directly
' before any call.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports System.Runtime.InteropServices
Imports System.Text
Imports LORVAVEX.EVRERA.Classes

Namespace Welravia.DataLayer
''' <summary>
''' Clase para la gestion de permisos de menu
''' </summary>
Public Class CLS_MenuPermitions

    ''' <summary>
    ''' Takes the connection string from the global configuration when one is loaded; otherwise
    ''' ConnectionString stays Nothing until a caller assigns it. _ConnectionString is the
    ''' auto-property's backing field.
    ''' </summary>
    Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            _ConnectionString = [GLOBAL].CONFIG.WelraviaConnectionString
        End If
    End Sub
    Sub New(ByVal ConnectionString As String)
        _ConnectionString = ConnectionString
    End Sub

    Public Property ConnectionString As String


    ''' <summary>
    ''' Inserts without checking for an existing row. Initials go in untrimmed, while the position
    ''' and group savers trim their codes. Permition is stored as 1 or 0.
    ''' </summary>
    Public Function SaveMenuPermition(ByVal Initials As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
        Dim sqlstr As String = $"INSERT INTO NIVMEN19 (nms_initials, nms_item, Permition)
                    VALUES ('{SqlText(Initials)}', {ItemId}, {IIf(Permition, 1, 0)})"

        SqlHelper.ExecuteNonQuery(sqlstr, ConnectionString)
        Return True
    End Function

    ''' <summary>
    ''' Grants every item of the simple menu table to one user: each row's id becomes one INSERT
    ''' with Permition 1, and all of them run as a single batch, so three menu rows give three
    ''' INSERT lines in one call. With a null or empty menu table nothing runs and the function ends
    ''' without Return, which yields False.
    ''' </summary>
    Public Function ActivateMenuForUser(ByVal Initials As String) As Boolean

        Dim nivmen As New CLS_NIVMEN00 With {.ConnectionString = ConnectionString}
        Dim dtMenu As DataTable = nivmen.GetSimpleMenuTable()

        If dtMenu IsNot Nothing AndAlso dtMenu.Rows.Count > 0 Then
            Dim sqlStr As New StringBuilder
            For Each drItem As DataRow In dtMenu.Rows
                sqlStr.AppendLine($"INSERT INTO NIVMEN19 (nms_initials, nms_item, Permition)
                                    VALUES ('{SqlText(Initials)}', {drItem("id")}, {1})")
            Next
            SqlHelper.ExecuteNonQuery(sqlStr.ToString(), ConnectionString)
            Return True
        End If

    End Function

    Public Function SavePositionMenuPermition(ByVal PositionCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean

        Dim sqlstr As String = $"INSERT INTO NIVMEN20 (nms_positioncode, nms_item, Permition)
                    VALUES ('{SqlText(PositionCode.Trim)}', {ItemId}, {IIf(Permition, 1, 0)})"
        SqlHelper.ExecuteNonQuery(sqlstr, ConnectionString)
        Return True

    End Function

    Public Function SaveGroupMenuPermition(ByVal GroupCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean

        Dim sqlstr As String = $"INSERT INTO NIVMEN21 (nms_groupcode, nms_item, Permition)
                    VALUES ('{SqlText(GroupCode.Trim)}', {ItemId}, {IIf(Permition, 1, 0)})"
        SqlHelper.ExecuteNonQuery(sqlstr, ConnectionString)
        Return True

    End Function

    Public Function GetMenuPermitionsByUser(ByVal Initials As String) As DataTable

        Dim sqlstr As String = $"SELECT * FROM nivmen19 WHERE nms_initials='{SqlText(Initials.Trim)}'"
        Return SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

    End Function
    Public Function GetMenuPermitionByPositionCode(ByVal PositionCode As String) As DataTable
        Dim sqlstr As String = $"SELECT * FROM nivmen20 WHERE nms_positioncode='{SqlText(PositionCode.Trim)}'"
        Return SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

    End Function

    Public Function GetMenuPermitionByGroupCode(ByVal GroupCode As String) As DataTable
        Dim sqlstr As String = $"SELECT * FROM nivmen21 WHERE nms_groupcode='{SqlText(GroupCode.Trim)}'"
        Return SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)
    End Function

    ''' <summary>
    ''' Position rows and then group rows are imported into the user's table. All three come from
    ''' the same view, so the columns line up. Rows are not de-duplicated, so an item granted to
    ''' both the user and one of their groups appears twice.
    ''' </summary>
    Public Function GetAllUserPermitions(ByVal Initials As String, ByVal PositionCode As String, ByVal GroupCode As String) As DataTable


        Dim sqlstr As String = $"SELECT * FROM VW_UserMenuPermitions WHERE nms_initials='{SqlText(Initials)}'"
        Dim dtAll As DataTable = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

        sqlstr = $"SELECT * FROM VW_UserMenuPermitions WHERE nms_positioncode='{SqlText(PositionCode)}'"
        Dim dtPos As DataTable = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

        Dim dtGrp As DataTable
        ' With blank Initials the groups come from GroupCode. Otherwise they come from the user's
        ' own groups (the group codes both user readers fill; a user in no group is in their default
        ' group AD, so the list is never empty), and GroupCode is ignored.
        If String.IsNullOrWhiteSpace(Initials) Then
            sqlstr = $"SELECT * FROM VW_UserMenuPermitions WHERE nms_groupcode='{SqlText(GroupCode)}'"
        Else

            Dim usuarios As CLS_USUARIO = CLS_USUARIO.GetUsuaurioByIniciales_(Initials)
            ' Appends each quoted group name with a trailing comma, then trims the last comma;
            ' groups A and B give "WHere nms_groupcode IN ('A','B') ".
            Dim lstGrp = "WHere nms_groupcode IN ("
            For Each itg As String In usuarios.GroupsNames
                lstGrp &= $"'{SqlText(itg)}',"
            Next
            lstGrp = lstGrp.TrimEnd(",")
            lstGrp &= ") "
            sqlstr = $"SELECT * FROM VW_UserMenuPermitions {lstGrp}"
        End If
        dtGrp = SqlHelper.ExecuteDatatable(sqlstr, ConnectionString)

        For i = 1 To dtPos.Rows.Count
            dtAll.ImportRow(dtPos.Rows(i - 1))
        Next

        For i = 1 To dtGrp.Rows.Count
            dtAll.ImportRow(dtGrp.Rows(i - 1))
        Next

        Return dtAll
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value fits inside a quoted SQL literal: O'Neil becomes
    ''' O''Neil. Nothing is returned unchanged, and an interpolated Nothing becomes an empty string,
    ''' so the literal reads ''.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace
