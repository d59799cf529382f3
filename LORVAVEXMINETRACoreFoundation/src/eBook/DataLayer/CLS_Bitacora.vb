' Reads, builds and runs SQL for rows of the Bitacora table, converting between DataRow values and
' CLS_Bitacora_Info objects. The Id lookup runs a query and passes the first row to the DataRow
' overload, which fills the entity. Insert and Update get their statement text from
' GetInsertScript and GetUpdateScript and then execute it against the system connection string.
' Every method catches any exception, writes an HTML-formatted message to the console and throws a
' new Exception carrying that text, so callers see only the wrapped message.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

Namespace eBOOK.DataLayer
Public Class CLS_Bitacora

    ''' <summary>
    ''' Returns Nothing when the query gives no table or no rows. If several rows match, only the
    ''' first is mapped. The integer Id is formatted straight into the WHERE clause.
    ''' </summary>
    Public Shared Function GetEntityObject(Id As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info
        Try
            Dim CompleteSQL As String
            CompleteSQL = String.Format("SELECT * FROM Bitacora where Id = {0}", Id)
            Dim Dt As DataTable = SQL.SQLDisconectedSchema.ExecuteDatatable(CompleteSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            If Not Dt Is Nothing Then
                If Dt.Rows.Count > 0 Then
                    Return GetEntityObject(Dt.Rows(0))
                End If
            End If
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.GetEntityObject(Id):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing row. Columns holding DBNull are skipped, so the entity keeps
    ''' its default values for them.
    ''' </summary>
    Public Shared Function GetEntityObject(Row As DataRow) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info
        Dim Entity As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info = Nothing
        Try
            If Row IsNot Nothing Then
                Entity = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info
                With Entity
                    If Not IsDBNull(Row(WhatCollection.Id)) Then .Id = Row(WhatCollection.Id)
                    If Not IsDBNull(Row(WhatCollection.LogDate)) Then .LogDate = Row(WhatCollection.LogDate)
                    If Not IsDBNull(Row(WhatCollection.LogType)) Then .LogType = Row(WhatCollection.LogType)
                    ' Message has no DBNull check because DBNull.ToString yields an empty string,
                    ' so a null message becomes "". Surrounding whitespace is trimmed.
                    .Message = Row(WhatCollection.Message).ToString.Trim()
                    If Not IsDBNull(Row(WhatCollection.UserId)) Then .UserId = Row(WhatCollection.UserId)
                End With
            End If

            Return Entity
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.GetEntityObject(Id):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Only builds text and does not touch the database. Id is left out of the column list, so the
    ''' database supplies it. LogDate is formatted with DATABASE_DATEFORMAT_FULL and quoted, and
    ''' Message goes through sqlEscape and is quoted. LogType and UserId are written unquoted.
    ''' </summary>
    Public Shared Function GetInsertScript(Bitacora As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info) As String
        Dim SQL As String = String.Empty
        Try
            Dim SB As New StringBuilder
            SB.Append(String.Format("INSERT INTO Bitacora ( {0}, {1}, {2} ", WhatCollection.LogDate, WhatCollection.Message, WhatCollection.LogType))
            SB.Append(String.Format(", {0}", WhatCollection.UserId))
            SB.Append(String.Format(") VALUES ('{0}', '{1}', {2} ", Format(Bitacora.LogDate, DATABASE_DATEFORMAT_FULL), LORVAVEX.EVRERA.Funciones.sqlEscape(Bitacora.Message), Bitacora.LogType))
            SB.Append(String.Format(", {0} )", Bitacora.UserId))
            SQL = SB.ToString
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.GetInsertScript():<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
        Return SQL
    End Function

    Public Shared Function Insert(Bitacora As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info) As Integer
        Try
            If Bitacora IsNot Nothing Then
                Dim CompleteSQL As String = String.Format("{0} Select @@Identity", GetInsertScript(Bitacora))
                Dim NewId As Integer = SQL.SQLDisconectedSchema.ExecuteScalar(CompleteSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                Return NewId
            End If
            ' Reached only for a Nothing argument. Because this throw is inside the Try, the catch
            ' below wraps the message again in the HTML error text.
            Throw New Exception("Debe especificar un Bitacora válido")
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.Insert(Bitacora):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

    ''' <summary>
    ''' Sets all four non-key columns, each value inside quotes, and selects the row by Bitacora.Id.
    ''' The Id column itself is never changed.
    ''' </summary>
    Public Shared Function GetUpdateScript(Bitacora As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info) As String
        Dim SQL As String = String.Empty
        Try
            Dim SB As New StringBuilder
            SB.Append(String.Format("UPDATE Bitacora SET {0} = '{1}' ", WhatCollection.LogDate, Format(Bitacora.LogDate, DATABASE_DATEFORMAT_FULL)))
            SB.Append(String.Format(", {0} = '{1}' ", WhatCollection.Message, LORVAVEX.EVRERA.Funciones.sqlEscape(Bitacora.Message)))
            SB.Append(String.Format(", {0} = '{1}' ", WhatCollection.LogType, Bitacora.LogType))
            SB.Append(String.Format(", {0} = '{1}' ", WhatCollection.UserId, Bitacora.UserId))

            SB.Append(String.Format("WHERE Id = {0}", Bitacora.Id))
            SQL = SB.ToString
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.GetUpdateScript():<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
        Return SQL
    End Function

    ''' <summary>
    ''' Runs the UPDATE through ExecuteNonQuery and returns whatever integer that call gives back,
    ''' unchanged.
    ''' </summary>
    Public Shared Function Update(Bitacora As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_Bitacora_Info) As Integer
        Try
            If Bitacora IsNot Nothing Then
                Dim CompleteSQL As String = String.Format("{0} ", GetUpdateScript(Bitacora))
                Dim NewId As Integer = SQL.SQLDisconectedSchema.ExecuteNonQuery(CompleteSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                Return NewId
            End If
            Throw New Exception("Debe especificar un Bitacora válido")
        Catch ex As Exception
            Dim strError As String = String.Format("<p style='Color:red'>Error encontrado en CLS_Bitacora.Insert(Bitacora):<br><b>{0}</b>", ex.Message)
            Console.WriteLine(strError)
            Throw New Exception(strError)
        End Try
    End Function

End Class
End Namespace
