' Keeps module variable records in table NOMINA65, where ModuleName and VariableName together
' identify a record. The constructor that takes a CLS_ModuleVariablesInfo fills that object in
' place from the database. Insert, Update and Delete each write one record, and findBy turns the
' non-default fields of a sample object into a filter. The writes, the loading constructor and
' findBy connect through the global configuration's connection string, while only the two
' GetSimpleHelpTable overloads use the ConnectionString property. Writes and loads log failures to
' the console and report them by return value, whereas the table readers log and rethrow.
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.EVRERA

Namespace Welravia.DataLayer
Public Class CLS_ModuleVariablesDAL
    ''' <summary>
    ''' Loads the stored record for the given ModuleName and VariableName into that same object.
    ''' When no row matches or the read fails, the object keeps the values it came with.
    ''' </summary>
    Sub New(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo)
        CargarDatos(ModuleVariablesInfo)
    End Sub
    ''' <summary>
    ''' Empty data layer for the business layer, which sets the connection string first.
    ''' </summary>
    Sub New()
    End Sub
    Public Property ConnectionString As String

    ''' <summary>
    ''' Returns the ExecuteScalar result converted with CInt. Any exception inside the Try is
    ''' written to the console and turned into -1.
    ''' </summary>
    Public Function Insert(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
        Try
            Dim sqlstring As String
            ' Every text value is quoted here after sqlEscape doubles its quotes. CStr writes the date
            ' in the current culture's format, so the server has to accept that format.
            sqlstring = "INSERT INTO NOMINA65 (ModuleName, VariableName,Description,Type,CreateDate, Mode)" &
                        "VALUES (" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.ModuleName) & "'" & ", " &
                                  "'" & Funciones.sqlEscape(ModuleVariablesInfo.VariableName) & "'" & ", " &
                                  "'" & Funciones.sqlEscape(ModuleVariablesInfo.Description) & "'" & ", " &
                                  "'" & Funciones.sqlEscape(ModuleVariablesInfo.Type) & "'" & ", " &
                                  "'" & CStr(ModuleVariablesInfo.CreateDate) & "'" & ", " &
                                  "'" & Funciones.sqlEscape(ModuleVariablesInfo.Mode) & "'" & ")"
            Return CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sqlstring, [GLOBAL].CONFIG.WelraviaConnectionString))
        Catch ex As Exception
            Console.WriteLine(" Error GFM.DAL.CLS_ModuleVariablesDAL.Insert -> " & ex.TargetSite.Name & " : " & ex.Message)
            Return -1
        End Try

    End Function
    ''' <summary>
    ''' Sets every column from the object but finds the row by the object's own ModuleName and
    ''' VariableName. The two key columns are therefore written back with the values they already
    ''' hold, and a record cannot be renamed through this method. Returns the ExecuteNonQuery
    ''' result, or -1 after logging an error.
    ''' </summary>
    Public Function Update(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
        Try
            Dim sqlstring As String
            sqlstring = "UPDATE NOMINA65 SET ModuleName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.ModuleName) & "'" & ", " &
                                            "VariableName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.VariableName) & "'" & ", " &
                                            "Description=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.Description) & "'" & ", " &
                                            "Type=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.Type) & "'" & ", " &
                                            "CreateDate='" & CStr(ModuleVariablesInfo.CreateDate) & "', " &
                                            "Mode=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.Mode) & "'" & " " &
                                            "WHERE ModuleName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.ModuleName) & "'" &
                                            " AND VariableName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.VariableName) & "'"
            Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlstring, [GLOBAL].CONFIG.WelraviaConnectionString)
        Catch ex As Exception
            Console.WriteLine(" Error GFM.DAL.CLS_ModuleVariablesDAL.Update -> " & ex.TargetSite.Name & " : " & ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Removes the record that matches both names. Returns the ExecuteNonQuery result, or -1 after
    ''' logging an error.
    ''' </summary>
    Public Function Delete(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo) As Integer
        Try
            Dim sqlstring As String
            sqlstring = "DELETE NOMINA65 WHERE ModuleName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.ModuleName) & "'" & " AND " &
                                               "VariableName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.VariableName) & "'"
            Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlstring, [GLOBAL].CONFIG.WelraviaConnectionString)
        Catch ex As Exception
            Console.WriteLine(" Error GFM.DAL.CLS_ModuleVariablesDAL.Delete -> " & ex.TargetSite.Name & " : " & ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Reads through the ConnectionString property, so a caller using the parameterless constructor
    ''' must set it first. Errors are logged and then rethrown rather than turned into a return
    ''' value.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim sqlstring As String
        Dim dt As DataTable = Nothing

        Try
            sqlstring = "SELECT * FROM NOMINA65"
            dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, Me.ConnectionString)
        Catch ex As Exception
            Console.WriteLine("GFM.DAl.CLS_Module Variables.vb : GetSimpleData" & ex.Message)
            Throw ex
        End Try
        Return dt
    End Function
    Public Function GetSimpleHelpTable(ByVal OptionType As String) As DataTable
        Dim sqlstring As String
        Dim dt As DataTable = Nothing

        Try
            ' OptionType "X" gives SELECT * FROM NOMINA65 WHERE Mode='X'. SqlText leaves Nothing
            ' as Nothing, and String.Format writes a null argument as empty text, so the filter
            ' becomes Mode=''.
            sqlstring = String.Format("SELECT * FROM NOMINA65 WHERE Mode='{0}'", SqlText(OptionType))
            dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, Me.ConnectionString)
        Catch ex As Exception
            Console.WriteLine("GFM.DAl.CLS_Module Variables.vb : GetSimpleData" & ex.Message)
            Throw ex
        End Try
        Return dt
    End Function
#Region " Desarrollo "
    ''' <summary>
    ''' Copies only the first matching row into the object, trimming each text column. Errors are
    ''' written to the console and swallowed, which can leave the object partly or wholly unchanged.
    ''' </summary>
    Private Sub CargarDatos(ByVal ModuleVariablesInfo As CLS_ModuleVariablesInfo)
        Dim dt As DataTable
        Try
            Dim sqlstring As String = "SELECT * FROM NOMINA65 WHERE ModuleName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.ModuleName) & "'" & " AND " &
                                                               "VariableName=" & "'" & Funciones.sqlEscape(ModuleVariablesInfo.VariableName) & "'"
            dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, [GLOBAL].CONFIG.WelraviaConnectionString)
            Dim dtRowValida As Boolean
            If dt IsNot Nothing Then
                dtRowValida = dt.Rows.Count > 0
            Else
                dtRowValida = False
            End If

            If dtRowValida Then
                ModuleVariablesInfo.ModuleName = dt.Rows(0)("ModuleName").ToString.Trim()
                ModuleVariablesInfo.VariableName = dt.Rows(0)("VariableName").ToString.Trim()
                ModuleVariablesInfo.Description = dt.Rows(0)("Description").ToString.Trim()
                ModuleVariablesInfo.Type = dt.Rows(0)("Type").ToString.Trim()
                ' A null date leaves the object's CreateDate as it was.
                If Not IsDBNull(dt.Rows(0)("CreateDate")) Then
                    ModuleVariablesInfo.CreateDate = CDate(dt.Rows(0)("CreateDate"))
                End If
                ModuleVariablesInfo.Mode = dt.Rows(0)("Mode").ToString.Trim()
            End If
        Catch ex As Exception
            Console.WriteLine(" Error GFM.DAL.CLS_ModuleVariablesDAL.CargarDatos -> " & ex.TargetSite.Name & " : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Query by example: each field of Var that differs from a new CLS_ModuleVariablesInfo adds an
    ''' equality test, joined with AND in the order CreateDate, ModuleName, Description, Mode,
    ''' VariableName, Type. Text fields are compared trimmed and case-insensitively to decide
    ''' whether to filter, but the filter uses the value as given. If only ModuleName "PAY" and Mode
    ''' "A" differ, the query is SELECT * FROM NOMINA65 WHERE ModuleName='PAY' AND  Mode='A'.
    ''' </summary>
    Public Function findBy(ByVal Var As CLS_ModuleVariablesInfo) As CLS_ModuleVariablesInfo()
        Dim Where As String = String.Empty
        Try
            If Var IsNot Nothing Then
                Dim DefaultVar As New CLS_ModuleVariablesInfo
                ' The date is compared exactly, so any difference from the new instance's default
                ' date turns this filter on.
                Dim ModuleVariablesChange As Boolean = Var.CreateDate <> DefaultVar.CreateDate
                If ModuleVariablesChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "CreateDate='" & CStr(Var.CreateDate) & "'"
                    Else
                        Where &= " AND CreateDate='" & CStr(Var.CreateDate) & "'"
                    End If
                End If
                ' A string field set to Nothing makes Trim throw, and the catch makes the result
                ' Nothing.
                Dim ModuleNameChange As Boolean = Var.ModuleName.Trim.ToUpper <> DefaultVar.ModuleName.Trim.ToUpper
                If ModuleNameChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "ModuleName='" & SqlText(Var.ModuleName) & "'"
                    Else
                        Where &= " AND ModuleName='" & SqlText(Var.ModuleName) & "'"
                    End If
                End If
                Dim DescriptionChange As Boolean = Var.Description.Trim.ToUpper <> DefaultVar.Description.Trim.ToUpper
                If DescriptionChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "Description='" & SqlText(Var.Description) & "'"
                    Else
                        Where &= " AND Description='" & SqlText(Var.Description) & "'"
                    End If
                End If
                Dim ModeChange As Boolean = Var.Mode.Trim.ToUpper <> DefaultVar.Mode.Trim.ToUpper
                If ModeChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "Mode='" & SqlText(Var.Mode) & "'"
                    Else
                        Where &= " AND  Mode='" & SqlText(Var.Mode) & "'"
                    End If
                End If
                Dim VariableNameChange As Boolean = Var.VariableName.Trim.ToUpper <> DefaultVar.VariableName.Trim.ToUpper
                If VariableNameChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "VariableName='" & SqlText(Var.VariableName) & "'"
                    Else
                        Where &= " AND VariableName='" & SqlText(Var.VariableName) & "'"
                    End If
                End If
                Dim TypeNameChange As Boolean = Var.Type.Trim.ToUpper <> DefaultVar.Type.Trim.ToUpper
                If TypeNameChange Then
                    If Where.Trim = String.Empty Then
                        Where &= "Type='" & SqlText(Var.Type) & "'"
                    Else
                        Where &= " AND Type='" & SqlText(Var.Type) & "'"
                    End If
                End If
                ' The WHERE keyword is added only when some condition was built; with no differing
                ' field the SELECT reads every row.
                If Where.Trim <> String.Empty Then
                    Where = "WHERE " & Where
                End If
                Dim sqlstring As String = "SELECT * FROM NOMINA65 " & Where

                Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlstring, [GLOBAL].CONFIG.WelraviaConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Vars(-1) is an empty array. Each row grows it by one with ReDim Preserve
                    ' Vars(Vars.Length), whose new upper bound equals the old length. So the first
                    ' row makes a one-element array, and the newest element is always at Length -
                    ' 1.
                    Dim Vars(-1) As CLS_ModuleVariablesInfo
                    For Each dr As DataRow In dt.Rows
                        ReDim Preserve Vars(Vars.Length)
                        Vars(Vars.Length - 1) = New CLS_ModuleVariablesInfo With {
                            .ModuleName = dr("ModuleName").ToString.Trim(), .VariableName = dr("VariableName").ToString.Trim(),
                            .Description = dr("Description").ToString.Trim(), .Type = dr("Type").ToString.Trim(), .Mode = dr("Mode").ToString.Trim()}
                        ' A null CreateDate keeps the new instance's default date.
                        If Not IsDBNull(dr("CreateDate")) Then Vars(Vars.Length - 1).CreateDate = CDate(dr("CreateDate"))
                    Next
                    Return Vars
                End If
            Else
                Console.WriteLine("No hay parametros para buscar")
            End If
        Catch ex As Exception
            ' After logging, the function falls off its end. This path, a null Var and an empty
            ' result all return Nothing rather than an empty array.
            Console.WriteLine(" Error GFM.DAL.CLS_ModuleVariablesDAL.findBy -> " & ex.TargetSite.Name & " : " & ex.Message)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Doubles single quotes the same way as the permissions class: O'Neil becomes O''Neil, and
    ''' Nothing passes through unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

End Class
End Namespace
