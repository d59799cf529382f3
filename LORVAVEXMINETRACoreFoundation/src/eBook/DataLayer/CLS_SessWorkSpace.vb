' Maps one saved session workspace row to an object and back. The Id constructor loads a row
' through Find. GetInsertScript and GetUpdateScript build literal SQL text from the properties,
' and Insert and Update run that text with a trailing SELECT that returns the new Id or the
' affected row count. Chain and SqlStatement are each stored across three columns and joined again
' on load. FindBy builds a filter from whichever properties differ from their defaults and reloads
' each match by Id. Each method logs a failure to the console and rethrows a new Exception with a
' prefixed message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer
Public Class CLS_SessWorkSpace
    Public Property Id As Integer
    Public Property WsReport_Id As Integer
    Public Property User_Ini As String = String.Empty
    ''' <summary>
    ''' Held here as one string, but split across the Chain_1 to Chain_3 columns on write and
    ''' concatenated back on read.
    ''' </summary>
    Public Property Chain As String = String.Empty
    ''' <summary>
    ''' Stored the same way as Chain, across SQL_Statement_1 to SQL_Statement_3.
    ''' </summary>
    Public Property SqlStatement As String = String.Empty
    Public Property Actual_Prompts As String = String.Empty
    Public Property Filter_Selection As String = String.Empty
    Public Property Aditional_Info1 As String = String.Empty
    Public Property Aditional_Info2 As String = String.Empty
    Public Property Aditional_Info3 As String = String.Empty

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Fills the instance from the database during construction, so the constructor throws if no
    ''' row has this Id.
    ''' </summary>
    Public Sub New(Id As Integer)
        Call [Find](Id)
    End Sub


    Private Sub [Find](ByVal sessionId As Integer)
        Try
            ' The Id is an Integer, so it is formatted straight into the query text with no
            ' quoting.
            Dim qry As String = String.Format("SELECT * FROM [dbo].WorkSpaceReports WHERE Id={0}", sessionId)
            Dim dtt As DataTable = SQLDisconectedSchema.ExecuteDatatable(qry, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            ' A Nothing table and a table with zero rows are both treated as not found.
            Dim hasRows As Boolean = If(dtt IsNot Nothing, If(dtt.Rows.Count > 0, True, False), False)
            If hasRows Then
                Dim dr As DataRow = dtt.Rows(0)
                With Me
                    Me.Actual_Prompts = dr("Actual_Prompts").ToString().Trim()
                    Me.Aditional_Info1 = dr("Aditional_Info1").ToString().Trim()
                    Me.Aditional_Info2 = dr("Aditional_Info2").ToString().Trim()
                    Me.Aditional_Info3 = dr("Aditional_Info3").ToString().Trim()
                    ' The pieces are joined before trimming, so only the outer ends are trimmed.
                    ' For example, 'ab ' + 'cd' + '' gives 'ab cd'.
                    Me.Chain = (dr("Chain_1").ToString() + dr("Chain_2").ToString() + dr("Chain_3").ToString()).Trim()
                    Me.Filter_Selection = dr("Filter_Selection").ToString().Trim()
                    ' The nullable integer columns are copied only when present. Otherwise the
                    ' property keeps its default of 0.
                    If Not IsDBNull(dr("Id")) Then Me.Id = CInt(dr("Id"))
                    Me.SqlStatement = (dr("SQL_Statement_1").ToString() + dr("SQL_Statement_2").ToString() + dr("SQL_Statement_3").ToString()).Trim()
                    Me.User_Ini = dr("User_Ini").ToString().Trim()
                    If Not IsDBNull(dr("WsReport_Id")) Then Me.WsReport_Id = CInt(dr("WsReport_Id"))
                End With
            Else
                ' This is caught by the handler below, so callers see "Error al buscar Session :
                ' No encontrado".
                Throw New Exception("No encontrado")
            End If
        Catch ex As Exception
            Dim msgerror As String = "Error al buscar Session : " + ex.Message
            Console.WriteLine(msgerror)
            ' The new Exception carries only the message text, and the original exception is not
            ' attached as an inner exception.
            Throw New Exception(msgerror)
        End Try
    End Sub

    Public Function GetInsertScript() As String
        Dim qry As String
        Try
            ' Mid uses 1-based positions. A 2500-character Chain puts characters 1–2000 in
            ' Chain_1, 2001–2500 in Chain_2 and an empty string in Chain_3, because Mid past the
            ' end returns an empty string. String values go through Funciones.sqlEscape inside
            ' N'...' literals, while WsReport_Id is written unquoted.
            qry = "INSERT INTO SessWorkSpace (WsReport_Id, User_Ini,Chain_1,Chain_2,Chain_3,SQL_Statement_1,SQL_Statement_2,SQL_Statement_3,Actual_Prompts, Filter_Selection, Aditional_Info1,Aditional_Info2,Aditional_Info3) VALUES(" & WsReport_Id & ", N'" & Funciones.sqlEscape(User_Ini.Trim()) & "', N'" & Funciones.sqlEscape(Mid(Chain.Trim(), 1, 2000)) & "', N'" & Funciones.sqlEscape(Mid(Chain.Trim(), 2001, 4000)) & "', N'" & Funciones.sqlEscape(Mid(Chain.Trim(), 4001, 6000)) & "', N'" & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 1, 2000)) & "', N'" & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 2001, 4000)) & "', N'" & Funciones.sqlEscape(Mid(SqlStatement.Trim(), 4001, 6000)) & "', N'" & Funciones.sqlEscape(Actual_Prompts.Trim()) & "', N'" & Funciones.sqlEscape(Filter_Selection.Trim()) & "', N'" & Funciones.sqlEscape(Aditional_Info1.Trim()) & "', N'" & Funciones.sqlEscape(Aditional_Info2.Trim()) & "', N'" & Funciones.sqlEscape(Aditional_Info3.Trim()) & "')"
            Return qry
        Catch ex As Exception
            Dim msgerror As String = "Error Generando la instruccion INSERT : " + ex.Message
            Console.WriteLine(msgerror)
            Throw New Exception(msgerror)
        End Try
    End Function

    Public Function Insert() As Integer
        Dim qry As String
        Try
            ' The SELECT runs in the same batch, so @@IDENTITY refers to the row just inserted.
            ' The new Id is returned but is not stored in the Id property.
            qry = GetInsertScript() + " Select Id From dbo.SessWorkSpace Where Id = @@IDENTITY"
            Return CInt(SQLDisconectedSchema.ExecuteScalar(qry, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString))
        Catch ex As Exception
            Dim msgerror As String = "Error al Insertar Session : " + ex.Message
            Console.WriteLine(msgerror)
            Throw New Exception(msgerror)
        End Try
    End Function

    Public Function GetUpdateScript() As String
        Dim qry As String
        Try
            ' Unlike GetInsertScript, this method does not trim the values. The WHERE clause uses
            ' the current Id, so the instance must already carry its row's Id, for example from
            ' New(Id).
            qry = "UPDATE SessWorkSpace SET WsReport_Id=" & WsReport_Id & ", User_Ini=N'" & Funciones.sqlEscape(User_Ini) & "', Chain_1=N'" & Funciones.sqlEscape(Mid(Chain, 1, 2000)) & "', Chain_2=N'" & Funciones.sqlEscape(Mid(Chain, 2001, 4000)) & "', Chain_3=N'" & Funciones.sqlEscape(Mid(Chain, 4001, 6000)) & "', SQL_Statement_1=N'" & Funciones.sqlEscape(Mid(SqlStatement, 1, 2000)) & "', SQL_Statement_2=N'" & Funciones.sqlEscape(Mid(SqlStatement, 2001, 4000)) & "', SQL_Statement_3=N'" & Funciones.sqlEscape(Mid(SqlStatement, 4001, 6000)) & "', Actual_Prompts=N'" & Funciones.sqlEscape(Actual_Prompts) & "', Filter_Selection=N'" & Funciones.sqlEscape(Filter_Selection) & "', Aditional_Info1=N'" & Funciones.sqlEscape(Aditional_Info1) & "', Aditional_Info2=N'" & Funciones.sqlEscape(Aditional_Info2) & "', Aditional_Info3=N'" & Funciones.sqlEscape(Aditional_Info3) & "' WHERE Id=" & Id & " "
            Return qry
        Catch ex As Exception
            Dim msgerror As String = "Error Generando la instruccion UPDATE : " + ex.Message
            Console.WriteLine(msgerror)
            Throw New Exception(msgerror)
        End Try
    End Function

    Public Function Update() As Integer
        Dim qry As String
        Try
            ' Returns the affected row count, which is 1 when the Id matched and 0 when it did
            ' not.
            qry = GetUpdateScript() + " Select @@ROWCOUNT"
            Return CInt(SQLDisconectedSchema.ExecuteScalar(qry, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString))
        Catch ex As Exception
            Dim msgerror As String = "Error al Actualizar Session : " + ex.Message
            Console.WriteLine(msgerror)
            Throw New Exception(msgerror)
        End Try
    End Function

    ''' <summary>
    ''' Works as a query by example. Each property of Session that differs from a freshly
    ''' constructed instance becomes one condition, and the conditions are joined with AND. Chain
    ''' and SqlStatement are never used as filters.
    ''' </summary>
    Public Shared Function FindBy(Session As CLS_SessWorkSpace) As List(Of CLS_SessWorkSpace)
        Dim dtt As DataTable
        Dim result As List(Of CLS_SessWorkSpace) = Nothing
        Try
            If Session IsNot Nothing Then
                ' The defaults come from a new instance: empty strings and 0. Because of this, an
                ' Id or WsReport_Id of 0 cannot be searched for.
                Dim emptySession As New CLS_SessWorkSpace()
                Dim str As New StringBuilder()
                With Session
                    ' The difference check is trimmed and case-insensitive, but the pattern uses
                    ' the untrimmed escaped value and matches it anywhere in the column. For
                    ' example, Actual_Prompts 'ab' becomes Actual_Prompts LIKE '%' + N'ab' + '%'.
                    If (.Actual_Prompts.Trim().ToUpper() <> emptySession.Actual_Prompts.Trim().ToUpper()) Then
                        ' An AND is added only once an earlier condition exists, so the first
                        ' condition has no prefix.
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("Actual_Prompts LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.Actual_Prompts))
                    End If

                    If (.Aditional_Info1.Trim().ToUpper() <> emptySession.Aditional_Info1.Trim().ToUpper()) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("Aditional_Info1 LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.Aditional_Info1))
                    End If
                    If (.Aditional_Info2.Trim().ToUpper() <> emptySession.Aditional_Info2.Trim().ToUpper()) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("Aditional_Info2 LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.Aditional_Info2))
                    End If
                    If (.Aditional_Info3.Trim().ToUpper() <> emptySession.Aditional_Info3.Trim().ToUpper()) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("Aditional_Info3 LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.Aditional_Info3))
                    End If
                    If (.Filter_Selection.Trim().ToUpper() <> emptySession.Filter_Selection.Trim().ToUpper()) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("Filter_Selection LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.Filter_Selection))
                    End If
                    If (.Id <> emptySession.Id) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        ' The integer filters are exact matches rather than LIKE patterns.
                        str.AppendFormat("Id={0} ", .Id)
                    End If
                    If (.User_Ini.Trim().ToUpper() <> emptySession.User_Ini.Trim().ToUpper()) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("User_Ini LIKE '%' + N'{0}' + '%' ", Funciones.sqlEscape(.User_Ini))
                    End If
                    If (.WsReport_Id <> emptySession.WsReport_Id) Then
                        If str.ToString().Trim() <> String.Empty Then
                            str.Append(" AND ")
                        End If
                        str.AppendFormat("WsReport_Id ={0} ", .WsReport_Id)
                    End If
                End With
                ' If no property differs from its default, nothing follows the WHERE keyword.
                Dim qry As String = String.Format("select * from dbo.SessWorkSpace Where {0}", str.ToString().Trim())
                dtt = SQLDisconectedSchema.ExecuteDatatable(qry, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                Dim hasRows As Boolean = If(dtt IsNot Nothing, If(dtt.Rows.Count > 0, True, False), False)
                If hasRows Then
                    Dim lst As New List(Of CLS_SessWorkSpace)()
                    For Each dr As DataRow In dtt.Rows()
                        If (Not IsDBNull(dr("Id"))) Then
                            ' Each match is reloaded through the Id constructor, which costs one
                            ' extra query per row.
                            lst.Add(New CLS_SessWorkSpace(CInt(dr("Id"))))
                        End If
                    Next
                    ' When nothing matches, result stays Nothing rather than becoming an empty
                    ' list.
                    result = lst
                End If
            Else
                ' A Nothing argument is raised as an error instead of being treated as a search
                ' with no filters.
                Throw New Exception("Session Nulo")
            End If
        Catch ex As Exception
            Dim msgerror As String = "Error al Buscar Session : " + ex.Message
            Console.WriteLine(msgerror)
            Throw New Exception(msgerror)
        End Try
        Return result
    End Function
End Class

End Namespace
