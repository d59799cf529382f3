' Maps one row of the Conf_VariablesX table to an object and runs its reads and writes as SQL text
' built by concatenation against the system connection string. The Id constructor calls Load to
' fill the properties from one row, and Insert, Update and Delete write the current property
' values back, with Delete running the statement that GetDeleteScript builds. FindBy turns a
' partly filled sample object into a WHERE clause and returns a fully loaded object for every
' matching Id. Every method with a Try block writes the failure message to the console before
' throwing again.
Imports LORVAVEX.EVRERA
Namespace eBOOK.DataLayer
Public Class CLS_Conf_Variablesx

    ''' <summary>
    ''' Key that Load, Update and GetDeleteScript use to pick the row; Insert leaves it out of its
    ''' column list.
    ''' </summary>
    Public Property Id As Integer
    Public Property Variable As String = String.Empty
    Public Property Descripcion As String = String.Empty
    Public Property Tipo_Dato As String = String.Empty
    Public Property TablaDato As String = String.Empty
    Public Property Campo As String = String.Empty
    Public Property Comparativo As String = String.Empty
    Public Property DefValue As String = String.Empty
    ''' <summary>
    ''' Integer columns are read in Load only when they are not DBNull, so a null column leaves the
    ''' value at 0.
    ''' </summary>
    Public Property Id_Conf As Integer
    Public Property HelpId As Integer
    Public Property EnvironmentVariable As Integer
    ''' <summary>
    ''' Leaves every property at its default; FindBy builds one of these as the baseline for
    ''' deciding which fields of a sample count as filters.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Loads at construction. An Id of zero or less throws, and an Id with no matching row leaves
    ''' every property at its default without any error.
    ''' </summary>
    Public Sub New(Id As Integer)
        Load(Id)
    End Sub
    Private Sub Load(ByVal Id As Integer)
        Try

            If Id > 0 Then

                Dim sSql As String = "Select 		* " & _
                                     "From 			Conf_VariablesX " & _
                                     "Where 		Id = " & CStr(Id)

                Dim dtTable As DataTable
                dtTable = DataAccess.SqlHelper.ExecuteDatatable(sSql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                If dtTable IsNot Nothing AndAlso dtTable.Rows.Count > 0 Then

                    Dim drRow As DataRow = dtTable.Rows(0)

                    ' ToString on a DBNull value gives an empty string, so null text columns
                    ' become String.Empty without a check; the integer columns need IsDBNull
                    ' because CInt cannot convert DBNull.
                    Me.Campo = drRow("Campo").ToString.Trim
                    Me.Comparativo = drRow("Comparativo").ToString.Trim.Trim
                    Me.DefValue = drRow("DefValue").ToString.Trim
                    Me.Descripcion = drRow("Descripcion").ToString.Trim
                    If Not IsDBNull(drRow("Id")) Then
                        Me.Id = CInt(drRow("Id"))
                    End If
                    If Not IsDBNull(drRow("Id_Conf")) Then
                        Me.Id_Conf = CInt(drRow("Id_Conf"))
                    End If
                    If Not IsDBNull(drRow("HelpId")) Then
                        Me.HelpId = CInt(drRow("HelpId"))
                    End If
                    Me.TablaDato = drRow("TablaDato").ToString.Trim
                    Me.Tipo_Dato = drRow("Tipo_Dato").ToString.Trim
                    Me.Variable = drRow("Variable").ToString.Trim
                    If Not IsDBNull(drRow("EnvironmentVariable")) Then
                        Me.EnvironmentVariable = CInt(drRow("EnvironmentVariable"))
                    End If

                End If

            Else

                ' This throw is caught by the handler below, so the caller receives it only after
                ' the console message.
                Throw New Exception("Se requiere un Id válido")

            End If

        Catch ex As Exception
            Console.WriteLine("Load: " & ex.Message)
            Throw ex
        End Try
    End Sub
    Public Function Insert() As Integer
        Try
            Dim sSQL As String
            ' Id is not in the column list, so its value comes from the database; text values pass
            ' through Funciones.SqlEscape and are wrapped in quotes, while integers are written
            ' bare.
            sSQL = "Insert Into Conf_VariablesX (Variable, Descripcion, Tipo_Dato, TablaDato, Campo, Comparativo, DefValue, Id_Conf, HelpId, EnvironmentVariable ) " & _
            "Values (" & _
            "'" & Funciones.SqlEscape(Me.Variable) & "', " & _
            "'" & Funciones.SqlEscape(Me.Descripcion) & "', " & _
            "'" & Funciones.SqlEscape(Me.Tipo_Dato) & "', " & _
            "'" & Funciones.SqlEscape(Me.TablaDato) & "', " & _
            "'" & Funciones.SqlEscape(Me.Campo) & "', " & _
            "'" & Funciones.SqlEscape(Me.Comparativo) & "', " & _
            "'" & Funciones.SqlEscape(Me.DefValue) & "', " & _
            CStr(Me.Id_Conf) & ", " & _
            CStr(Me.HelpId) & ", " & _
            CStr(Me.EnvironmentVariable) & ")"

            ' CType turns a Nothing result from the helper into 0, and a result that cannot be
            ' converted to Integer throws.
            Return CType(CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteScalar(sSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString), Integer)
        Catch ex As Exception
            Console.WriteLine("Insert: " & ex.Message)
            Throw ex
        End Try
    End Function
    Public Function Update() As Integer
        Try
            Dim sSQL As String
            ' Every column is written, not just the changed ones, so an object that was not loaded
            ' first overwrites the stored row with empty strings and zeros.
            sSQL = "Update Conf_VariablesX Set " & _
            "Variable = '" & Funciones.SqlEscape(Me.Variable) & "', " & _
            "Descripcion = '" & Funciones.SqlEscape(Me.Descripcion) & "', " & _
            "Tipo_Dato = '" & Funciones.SqlEscape(Me.Tipo_Dato) & "', " & _
            "TablaDato = '" & Funciones.SqlEscape(Me.TablaDato) & "', " & _
            "Campo = '" & Funciones.SqlEscape(Me.Campo) & "', " & _
            "Comparativo = '" & Funciones.SqlEscape(Me.Comparativo) & "', " & _
            "DefValue = '" & Funciones.SqlEscape(Me.DefValue) & "', " & _
            "Id_Conf = " & CStr(Me.Id_Conf) & ", " & _
            "HelpId = " & CStr(Me.HelpId) & ", " & _
            "EnvironmentVariable = " & CStr(Me.EnvironmentVariable) & " " & _
            "Where Id = " & CStr(Me.Id) & ""
            ' On failure the error is written to the console and then rethrown.
            Return CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(sSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("Update: " & ex.Message)
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Only builds the statement. Delete is the member in this class that executes it, appending a
    ''' semicolon.
    ''' </summary>
    Public Function GetDeleteScript() As String
        Try
            Dim sSQL As String = "Delete From Conf_VariablesX where Id = " & CStr(Me.Id) & ""
            Return sSQL
        Catch ex As Exception
            Dim msg As String = "GetDeleteScript" & ":" & ex.Message
            Console.WriteLine(msg)
            ' The original exception is replaced by a plain Exception whose message carries the
            ' method prefix, so its type does not reach the caller.
            Throw New Exception(msg)
        End Try
    End Function
    Public Function Delete() As Integer
        Try
            Dim sSQL As String = Me.GetDeleteScript & ";"
            Return CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(sSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim msg As String = "Delete" & ":" & ex.Message
            Console.WriteLine(msg)
            ' As in GetDeleteScript, callers receive a plain Exception prefixed with "Delete:"
            ' instead of the original one.
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Treats each property of the sample that differs from a new default instance as a filter and
    ''' joins all such filters with "and".
    ''' </summary>
    Public Shared Function FindBy(Variable As CLS_Conf_Variablesx) As List(Of CLS_Conf_Variablesx)

        Try
            Dim sSql As String = String.Empty
            Dim regAux As CLS_Conf_Variablesx = Nothing
            If Variable IsNot Nothing Then

                regAux = New CLS_Conf_Variablesx

                With Variable
                    ' The comparison is trimmed and case-insensitive, so an empty or
                    ' whitespace-only field matches the default and adds no filter; text fields
                    ' become prefix LIKE matches with single quotes doubled.
                    If regAux.Campo.Trim.ToUpper <> .Campo.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Campo like '" & .Campo.Trim.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and Campo like '" & .Campo.Trim.Replace("'", "''") & "%'"
                        End If

                    End If
                    If regAux.Comparativo.Trim.ToUpper <> .Comparativo.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Comparativo like '" & .Comparativo.Trim.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and Comparativo like '" & .Comparativo.Trim.Replace("'", "''") & "%'"
                        End If
                    End If
                    If regAux.DefValue.Trim.ToUpper <> .DefValue.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "DefValue like '" & .DefValue.Trim.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and DefValue like '" & .DefValue.Trim.Replace("'", "''") & "%'"
                        End If
                    End If
                    If regAux.Descripcion.Trim.ToUpper <> .Descripcion.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Descripcion like '" & .Descripcion.Trim.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and Descripcion like '" & .Descripcion.Trim.Replace("'", "''") & "%'"
                        End If
                    End If
                    ' Integer fields filter by equality only when they are non-zero, so a search
                    ' for a value of 0 cannot be expressed.
                    If regAux.HelpId <> .HelpId Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "HelpId = " & CStr(.HelpId)
                        Else
                            sSql &= " and HelpId = " & CStr(.HelpId)
                        End If
                    End If
                    If regAux.Id <> .Id Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Id = " & CStr(.Id)
                        Else
                            sSql &= " and Id = " & CStr(.Id)
                        End If
                    End If
                    If regAux.Id_Conf <> .Id_Conf Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Id_Conf = " & CStr(.Id_Conf)
                        Else
                            sSql &= " and Id_Conf = " & CStr(.Id_Conf)
                        End If
                    End If
                    If regAux.TablaDato.Trim.ToUpper <> .TablaDato.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "TablaDato like '" & .TablaDato.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and TablaDato like '" & .TablaDato.Replace("'", "''") & "%'"
                        End If
                    End If
                    If regAux.Tipo_Dato.Trim.ToUpper <> .Tipo_Dato.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Tipo_Dato like '" & .Tipo_Dato.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and Tipo_Dato like '" & .Tipo_Dato.Replace("'", "''") & "%'"
                        End If
                    End If
                    If regAux.Variable.Trim.ToUpper <> .Variable.Trim.ToUpper Then
                        If sSql.Trim = String.Empty Then
                            sSql &= "Variable like '" & .Variable.Replace("'", "''") & "%'"
                        Else
                            sSql &= " and Variable like '" & .Variable.Replace("'", "''") & "%'"
                        End If
                    End If
                End With
                ' Conditions follow the order of the checks above. For example, Variable "AB" with
                ' Id_Conf 3 gives " Where Id_Conf = 3 and Variable like 'AB%'". With no differing
                ' fields there is no Where clause, and every row is selected.
                If sSql.Trim <> String.Empty Then
                    sSql = " Where " & sSql
                End If

                ' Only Ids are selected here. Each result is then filled by its own Load query.
                Dim sSelectSQL As String = "Select " & _
                               "Id " & _
                               "From Conf_VariablesX " & _
                               sSql

                Dim ds As DataTable = DataAccess.SqlHelper.ExecuteDatatable(sSelectSQL, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
                If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
                    Dim _lista As New List(Of CLS_Conf_Variablesx)
                    For Each dr As DataRow In ds.Rows
                        If Not IsDBNull(dr("Id")) Then
                            ' The constructor runs one more query per matching row, and rows with
                            ' a null Id are skipped.
                            _lista.Add(New CLS_Conf_Variablesx(CInt(dr("Id"))))
                        End If
                    Next
                    Return _lista
                Else
                    ' No match returns Nothing rather than an empty list, so callers must check
                    ' for Nothing.
                    Return Nothing
                End If


            Else
                ' A Nothing argument raises this error, which the handler below logs and rethrows.
                Throw New Exception("Se requiere un objeto Grupo valido")
            End If
        Catch ex As Exception
            Console.WriteLine("FindWhere: " & ex.Message)
            Throw ex
        End Try
    End Function
End Class
End Namespace
