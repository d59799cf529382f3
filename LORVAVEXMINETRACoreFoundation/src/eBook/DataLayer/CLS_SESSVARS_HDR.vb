' Represents one SESSVARS_HDR session header (id, creation date, status and creating user) and
' persists it through PKG_EBOOK procedure calls run by SqlHelper. A new instance starts with
' today's date and the current user's initials from PROCNASA.GLOBAL.gUsuario. This matters to
' findBy, because those defaults are what a probe is compared against. The one-argument
' constructor loads a header by id, and findBy returns headers rebuilt through it. Errors are
' logged to the console and turned into -1, Nothing or an unloaded object.
Namespace eBOOK.DataLayer
Public Class CLS_SESSVARS_HDR
#Region "Declaraciones"
    Public Property Session_Id As Integer
    Public Property Create_Date As Date = Today
    Public Property Session_Status As Short
    Public Property Create_User As String = PROCNASA.GLOBAL.gUsuario.Iniciales
#End Region

#Region "CRUD"
    Public Function Insert() As Integer
        Try
            ' Only status and user are sent. Session_Id and Create_Date are not passed, and this
            ' object's Session_Id is not set from the result, which is simply returned.
            Dim insertString As String = "call PKG_EBOOK.SESSVARS_HDR_INS(" & Session_Status & "," & eBook.ModFunciones.sqlEscape(Create_User) & ")"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(insertString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Insert Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try
    End Function

    Public Function Update() As Integer
        Try
            ' Create_Date is placed inside quotes using Visual Basic's default Date-to-String
            ' conversion, so its text follows the current culture. Session_Id comes last and picks
            ' the row.
            Dim updateString As String = "call PKG_eBOOK.SESSVARS_HDR_UPD('" & Create_Date & "'," & Session_Status & ",'" & eBook.ModFunciones.sqlEscape(Create_User) & "'," & Session_Id & ")"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(updateString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Update Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try
    End Function

    Public Function Delete() As Integer
        Try
            Dim deleteString As String = "call PKG_eBOOK.SESSVARS_HDR_DEL(" & Session_Id & ")"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(deleteString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Delete Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try
    End Function
#End Region

#Region "Funciones Privadas"
    ''' <summary>
    ''' Session_Id, Create_Date and Session_Status are overwritten only when non-null. Create_User
    ''' is always replaced and becomes empty for a null column. With no row, every property keeps
    ''' its default, including Session_Id 0.
    ''' </summary>
    Private Sub loadRecord(ByVal sessionId As Integer)
        Try
            Dim sqlString As String = "call PKG_ebook.SESSVARS_HDR_LOD(" & sessionId & ")"
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim dtColl As Boolean = If(dt IsNot Nothing, dt.Rows.Count > 0, False)
            If (dtColl) Then
                If (Not IsDBNull(dt.Rows(0).Item("Session_Id"))) Then _Session_Id = CType(dt.Rows(0).Item("Session_Id"), Integer)
                If (Not IsDBNull(dt.Rows(0).Item("Create_Date"))) Then _Create_Date = CType(dt.Rows(0).Item("Create_Date"), Date)
                If (Not IsDBNull(dt.Rows(0).Item("Session_Status"))) Then _Session_Status = CType(dt.Rows(0).Item("Session_Status"), Short)
                _Create_User = dt.Rows(0).Item("Create_User").ToString().Trim
            End If
        Catch ex As Exception
            Console.WriteLine("Load by ID Failed: " & ex.TargetSite.Name & " === " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Find"
    ''' <summary>
    ''' Only properties that differ from a fresh instance become conditions, so a probe dated today
    ''' or created by the current user does not filter on those columns. For example, a new instance
    ''' with Session_Status = 2 yields SELECT * FROM SESSVARS_HDR WHERE SESSION_STATUS=2. Matches
    ''' come back as an array, or Nothing when none match or the query fails.
    ''' </summary>
    Public Overloads Shared Function findBy(ByVal Session As CLS_SESSVARS_HDR) As CLS_SESSVARS_HDR()
        Dim findString As String = String.Empty
        Dim retArr() As CLS_SESSVARS_HDR = Nothing
        Try
            If (Session IsNot Nothing) Then

                Dim tmpSession As New CLS_SESSVARS_HDR
                If (Session.Create_Date <> tmpSession.Create_Date) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE CREATE_DATE='" & Session.Create_Date & "'"
                    Else
                        findString += " AND CREATE_DATE='" & Session.Create_Date & "'"
                    End If
                End If
                ' The user comparison ignores case and surrounding spaces, but the filter uses the
                ' untrimmed value with single quotes doubled.
                If (Session.Create_User.Trim.ToUpper <> tmpSession.Create_User.Trim.ToUpper) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE CREATE_USER='" & Replace(Session.Create_User, "'", "''") & "'"
                    Else
                        findString += " AND CREATE_USER='" & Replace(Session.Create_User, "'", "''") & "'"
                    End If
                End If
                If (Session.Session_Id <> tmpSession.Session_Id) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE SESSION_ID=" & Session.Session_Id
                    Else
                        findString += " AND SESSION_ID=" & Session.Session_Id
                    End If
                End If
                If (Session.Session_Status <> tmpSession.Session_Status) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE SESSION_STATUS=" & Session.Session_Status
                    Else
                        findString += " AND SESSION_STATUS=" & Session.Session_Status
                    End If
                End If
                ' Normalises the clause to exactly one leading space before it is appended after
                ' the table name.
                If (findString.Trim <> String.Empty) Then findString = " " & findString.Trim
                Dim sql As String = "SELECT * FROM SESSVARS_HDR" & findString
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    Dim retColl() As CLS_SESSVARS_HDR = {}
                    For Each dr As DataRow In dt.Rows
                        ReDim Preserve retColl(retColl.Length)
                        ' Each match is reloaded by id through the constructor, one extra database
                        ' call per row.
                        retColl(retColl.Length - 1) = New CLS_SESSVARS_HDR(CType(dr("Session_Id"), Integer))
                    Next
                    retArr = retColl
                End If
            Else
                Console.WriteLine("No parameters were provided to findBy procedure.")
            End If
        Catch ex As Exception
            Console.WriteLine("SESSVARS_HDR Find Failed: " & ex.TargetSite.Name & " === " & ex.Message)
        End Try
        Return retArr
    End Function
#End Region

#Region "Constructores"
    Public Sub New()
    End Sub
    Public Sub New(ByVal Session_Id As Integer)
        loadRecord(Session_Id)
    End Sub
#End Region

End Class
End Namespace
