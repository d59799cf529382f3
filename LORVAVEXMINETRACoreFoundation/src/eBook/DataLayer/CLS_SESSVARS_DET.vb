' Maps one SESSVARS_DET row, a named string value tied to a session id, to an object. Insert,
' Update and Delete each build a PKG_eBOOK procedure call from the current properties and run it
' through SqlHelper.ExecuteScalar. The two-argument constructor fills the object from
' SESSVARS_DET_LOD. The shared findBy builds a SELECT from the properties that differ from a fresh
' instance, then rebuilds each hit through that constructor. Failures are written to the console
' rather than thrown, so callers get -1, Nothing or an unfilled object instead.
Namespace eBOOK.DataLayer
Public Class CLS_SESSVARS_DET
#Region "Declaraciones"
    Public Property Session_Id As Integer
    Public Property Var_Name As String = String.Empty
    Public Property Var_Value As String = String.Empty
#End Region

#Region "CRUD"
    Public Function Insert() As Integer
        Try
            ' Session_Id goes in as a bare number and both strings pass through sqlEscape. The
            ' procedure's scalar result is returned, and any exception yields -1.
            Dim insertString As String = "call PKG_eBOOK.SESSVARS_DET_INS(" & Session_Id & ", " & eBook.ModFunciones.sqlEscape(Var_Name) & "," & eBook.ModFunciones.sqlEscape(Var_Value) & ")"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(insertString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Insert Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try
    End Function

    Public Function Update() As Integer
        Try
            ' The argument order differs from Insert: value first, then session id, then the name.
            ' The name is quoted here by doubling single quotes, so O'Brien becomes 'O''Brien'.
            Dim updateString As String = "call PKG_eBOOK.SESSVARS_DET_UPD(" & eBook.ModFunciones.sqlEscape(Var_Value) & "," & Session_Id & ",'" & Replace(Var_Name, "'", "''") & "')"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(updateString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Update Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try
    End Function

    Public Function Delete() As Integer
        Try
            Dim deleteString As String = "call PKG_eBOOK.SESSVARS_DET_DEL(" & Session_Id & ",'" & Replace(Var_Name, "'", "''") & "')"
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
    ''' Copies the first returned row into the backing fields. With no rows or on error, every
    ''' property keeps its prior value, so an object constructed for a missing pair stays at
    ''' Session_Id 0 with empty strings rather than echoing the arguments.
    ''' </summary>
    Private Sub loadRecord(ByVal sessionid As Integer, ByVal variable As String)
        Try
            Dim sqlString As String = "call PKG_ebook.SESSVARS_DET_LOD(" & sessionid & ",'" & Replace(variable, "'", "''") & "')"
            Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Dim dtColl As Boolean = If(dt IsNot Nothing, dt.Rows.Count > 0, False)
            If (dtColl) Then
                ' A null Session_Id leaves the field untouched, whereas null string columns become
                ' empty through DBNull's ToString.
                If (Not IsDBNull(dt.Rows(0).Item("Session_Id"))) Then _Session_Id = CType(dt.Rows(0).Item("Session_Id"), Integer)
                _Var_Name = dt.Rows(0).Item("VAR_NAME").ToString().Trim
                _Var_Value = dt.Rows(0).Item("VAR_VALUE").ToString().Trim
            End If
        Catch ex As Exception
            Console.WriteLine("Load by ID Failed: " & ex.TargetSite.Name & " === " & ex.Message)
        End Try
    End Sub
#End Region

#Region "Find"
    ''' <summary>
    ''' The probe object selects the filter: each property that differs from a fresh instance adds
    ''' one condition, joined by AND. For Session_Id 5 and Var_Name "lang" the query is SELECT *
    ''' FROM SESSVARS_DET WHERE SESSION_ID=5 AND VAR_NAME='lang'. An all-default probe reads the
    ''' whole table. Returns Nothing, not an empty array, when nothing matches or the query fails.
    ''' </summary>
    Public Overloads Shared Function findBy(ByVal Variable As CLS_SESSVARS_DET) As CLS_SESSVARS_DET()
        Dim findString As String = String.Empty
        Dim retArr() As CLS_SESSVARS_DET = Nothing
        Try
            If (Variable IsNot Nothing) Then

                Dim tmpVariable As New CLS_SESSVARS_DET
                If (Variable.Session_Id <> tmpVariable.Session_Id) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE SESSION_ID=" & Variable.Session_Id
                    Else
                        findString += " AND SESSION_ID=" & Variable.Session_Id
                    End If
                End If
                ' Names are compared trimmed and upper-cased, so a spaces-only name adds no
                ' condition. Var_Value below is compared exactly.
                If (Variable.Var_Name.Trim.ToUpper <> tmpVariable.Var_Name.Trim.ToUpper) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE VAR_NAME='" & Replace(Variable.Var_Name, "'", "''") & "'"
                    Else
                        findString += " AND VAR_NAME='" & Replace(Variable.Var_Name, "'", "''") & "'"
                    End If
                End If
                If (Variable.Var_Value <> tmpVariable.Var_Value) Then
                    If (findString.Trim = String.Empty) Then
                        findString += " WHERE VAR_VALUE='" & Replace(Variable.Var_Value, "'", "''") & "'"
                    Else
                        findString += " AND VAR_VALUE='" & Replace(Variable.Var_Value, "'", "''") & "'"
                    End If
                End If
                If (findString.Trim <> String.Empty AndAlso Not findString.TrimStart.StartsWith("WHERE ")) Then findString = " WHERE " & findString
                Dim sql As String = "SELECT * FROM SESSVARS_DET" & findString
                Dim dt As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    Dim retColl() As CLS_SESSVARS_DET = {}
                    For Each dr As DataRow In dt.Rows
                        ' Grows the array by one slot per row, keeping earlier entries.
                        ReDim Preserve retColl(retColl.Length)
                        ' Each element is rebuilt through the loading constructor, so every match
                        ' costs one more database call and reflects the row as read at that
                        ' moment.
                        retColl(retColl.Length - 1) = New CLS_SESSVARS_DET(CType(dr("Session_Id"), Integer), dr("VAR_NAME").ToString.Trim)
                    Next
                    retArr = retColl
                End If
            Else
                Console.WriteLine("No parameters were provided to findBy procedure.")
            End If
        Catch ex As Exception
            Console.WriteLine("SessVars_Detail Find Failed: " & ex.TargetSite.Name & " === " & ex.Message)
        End Try
        Return retArr
    End Function


    Public Overloads Shared Function ClearVariables(ByVal SessionId As Integer) As Integer
        Try
            ' Removes every variable of the given session in one procedure call and returns the
            ' scalar result, or -1 on error.
            Dim deleteString As String = "call PKG_eBOOK.SESSVARS_DET_ALL_DEL(" & SessionId & ")"
            Dim ret = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(deleteString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Return ret
        Catch ex As Exception
            Console.WriteLine("Delete Failed: " & ex.TargetSite.Name & " === " & ex.Message)
            Return -1
        End Try

    End Function
#End Region

#Region "Constructores"
    Public Sub New()
    End Sub

    Public Sub New(ByVal Session_Id As Integer, ByVal Var_Name As String)
        loadRecord(Session_Id, Var_Name)
    End Sub

#End Region

End Class
End Namespace
