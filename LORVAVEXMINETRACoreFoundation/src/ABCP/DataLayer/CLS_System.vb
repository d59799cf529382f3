' Maps SystemInfo table rows to CLS_SystemInfo objects and builds and runs the SQL that reads and
' writes them. Both lookups by Id and by Code query the table and pass the first row they get to
' the DataRow overload, which does all the field mapping. Insert and Update build their text with
' GetInsertScript and GetUpdateScript and run it through the shared SQLDisconectedSchema helper on
' PassConnectionString. Every method catches any exception, writes a Spanish message to the
' console and throws a new Exception carrying only that message.
Namespace ABCP.DataLayer
Public Class CLS_System
    ''' <summary>
    ''' Reads Code, Description and WorkingPath as trimmed strings and converts Id with CInt.
    ''' </summary>
    Public Function GetEntityObject(Row As DataRow) As EntityObjects.CLS_SystemInfo
        Try
            ' A Nothing row skips the mapping and reaches the final Return Nothing, so callers get
            ' Nothing rather than an exception.
            If Row Is Nothing Then
            Else
                Dim SystemInfo As New EntityObjects.CLS_SystemInfo()
                With SystemInfo
                    .Code = Row("Code").ToString.Trim()
                    .Description = Row("Description").ToString().Trim()
                    .WorkingPath = Row("WorkingPath").ToString().Trim()
                    .Id = CInt(Row("Id"))
                End With
                Return SystemInfo
            End If
        Catch es As Exception
            ' The new exception keeps only the message text, so the original stack trace is
            ' dropped.
            Dim strMesage As String = String.Format("Error al convertir objeto {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
        Return Nothing
    End Function

    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_SystemInfo
        Dim Datatable As DataTable
        Dim Sql As String
        Try
            ' Id is an Integer, so it is written into the SQL text as a number with no quotes.
            Sql = String.Format("SELECT * FROM SystemInfo WHERE {0} = {1} ", "Id", Id)
            Datatable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(Sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
            If Not Datatable Is Nothing AndAlso Datatable.Rows.Count > 0 Then
                ' If several rows match, only the first is mapped. If none match, the method
                ' returns Nothing.
                Return Me.GetEntityObject(Datatable.Rows(0))
            End If
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al convertir objeto {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
        Return Nothing
    End Function

    Public Function GetEntityObject(Code As String) As EntityObjects.CLS_SystemInfo
        Dim Datatable As DataTable
        Dim Sql As String
        Try
            ' Each single quote is doubled so the Code can sit inside a quoted SQL literal. For
            ' example, a'b becomes a''b.
            Sql = String.Format("SELECT * FROM SystemInfo WHERE {0} = '{1}' ", "Code", Replace(Code, "'", "''"))
            Datatable = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(Sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString)
            If Not Datatable Is Nothing AndAlso Datatable.Rows.Count > 0 Then
                Return Me.GetEntityObject(Datatable.Rows(0))
            End If
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al convertir objeto {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Id is left out of the column list, so the database has to supply it.
    ''' </summary>
    Public Function GetInsertScript(SystemInfo As EntityObjects.CLS_SystemInfo) As String
        Try
            If Not SystemInfo Is Nothing Then
                Dim Sql As New System.Text.StringBuilder()
                ' Deleting by Code before inserting makes the script replace any row with the same
                ' Code instead of adding a second one. A replaced row gets a new Id.
                Sql.AppendLine(String.Format("DELETE FROM SystemInfo WHERE {0} = '{1}' ", "Code", Replace(SystemInfo.Code, "'", "''")))
                Sql.AppendLine(String.Format("INSERT INTO SystemInfo ({0}, {1}, {2} ) ", "Code", "Description", "WorkingPath"))
                ' Sql.Append is used here, with no line break, so Insert can add its SELECT right
                ' after the VALUES clause.
                Sql.Append(String.Format("VALUES ('{0}',  '{1}',  '{2}' ) ", Replace(SystemInfo.Code, "'", "''"), Replace(SystemInfo.Description, "'", "''"), Replace(SystemInfo.WorkingPath, "'", "''")))
                Return Sql.ToString()
            Else
                Throw New Exception("SystemInfo Object is Null")
            End If
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al producir script {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
    End Function

    Public Function GetUpdateScript(SystemInfo As EntityObjects.CLS_SystemInfo) As String
        Try
            If Not SystemInfo Is Nothing Then
                Dim Sql As New System.Text.StringBuilder()
                Sql.Append(String.Format("UPDATE SystemInfo SET {0} = '{1}' ", "Code", Replace(SystemInfo.Code, "'", "''")))
                Sql.Append(String.Format(", {0} = '{1}' ", "Description", Replace(SystemInfo.Description, "'", "''")))
                Sql.Append(String.Format(", {0} = '{1}' ", "WorkingPath", Replace(SystemInfo.WorkingPath, "'", "''")))
                ' Rows are found by Id, so Code itself can be changed by this script.
                Sql.Append(String.Format("WHERE {0} = {1} ", "Id", SystemInfo.Id))
                Return Sql.ToString()
            Else
                Throw New Exception("SystemInfo Object is Null")
            End If
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al producir script {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
    End Function

    Public Function Insert(SystemInfo As EntityObjects.CLS_SystemInfo) As Integer
        Try
            If Not SystemInfo Is Nothing Then
                ' The script is followed by ";SELECT @@IDENTITY" so the same batch returns the
                ' identity value the INSERT produced, and ExecuteScalar hands that back as the new
                ' Id.
                Dim Sql As String = String.Format("{0} {1}", Me.GetInsertScript(SystemInfo), ";SELECT @@IDENTITY")
                Return CType(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(Sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString), Integer)
            Else
                Throw New Exception("SystemInfo Object is Null")
            End If
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al producir registro {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
    End Function

    ''' <summary>
    ''' No Nothing check is made here. A Nothing argument is caught inside GetUpdateScript and
    ''' wrapped twice, giving "Error al producir registro Error al producir script SystemInfo Object
    ''' is Null".
    ''' </summary>
    Public Function Update(SystemInfo As EntityObjects.CLS_SystemInfo) As Integer
        Try
            ' Formatting with an empty second argument only adds a trailing space to the script.
            Dim Sql As String = String.Format("{0} {1}", Me.GetUpdateScript(SystemInfo), "")

            Return CType(LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(Sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString), Integer)
        Catch es As Exception
            Dim strMesage As String = String.Format("Error al producir registro {0} ", es.Message)
            System.Console.WriteLine(strMesage)
            Throw New Exception(strMesage)
        End Try
    End Function

End Class
End Namespace
