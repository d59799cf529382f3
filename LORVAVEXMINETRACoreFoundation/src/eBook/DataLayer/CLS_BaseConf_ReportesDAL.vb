' Stores and reads report definitions in the ReportesXconsulta table on SQL Server, converting
' each row to and from a CLS_ReportInfo. Write methods build statements with numeric and flag
' columns embedded as literals, while free-text columns travel as NVarChar parameters made by
' TextParameter. Each write batch ends with a SELECT, so one scalar call returns either the new
' identity or the affected row count. Read methods fill a DataTable and pass each row through the
' protected GetReport(DataRow) mapper. Every query uses ConnectionString, so it must hold a value
' before the first call.
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK

Namespace eBOOK.DataLayer
Public Class CLS_BaseConf_ReportesDAL

    ''' <summary>
    ''' Copies the system connection string only when the global configuration exists and its string
    ''' is non-empty; otherwise ConnectionString stays Nothing until a caller assigns it.
    ''' </summary>
    Public Sub New()

        'Inicializando el connectionString si no se suministro algun valor
        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub

    ''' <summary>
    ''' Read by every query at call time, so assigning it later redirects all following calls; it is
    ''' overridable so a subclass can supply it another way.
    ''' </summary>
    Public Overridable Property ConnectionString() As String


    Public Overridable Function Insert(ByVal ReportInfo As CLS_ReportInfo) As Integer
        Dim sqlQuery As String
        Dim iResultado As Integer

        sqlQuery = "INSERT INTO ReportesXconsulta(Nombre,Descripcion,Tipo,Configuracion,Esbasico,SqlStatement,ReporteX," & _
                    "IdWBookMaster,NombreProcedimiento,IsActive,IsCommonTemplate,GenerateXls,GenerateXml,IdMailHelp,ActualizarPorChk) " & _
                    "VALUES(@Nombre,@Descripcion," & _
                    ReportInfo.ReportType & ",@Configuracion," & _
                    IIf(ReportInfo.IsBasic, 1, 0) & ",@SqlStatement," & _
                    IIf(ReportInfo.ReporteX, 1, 0) & "," & ReportInfo.BookWorkSpaceId & ",@NombreProcedimiento,'" & _
                    IIf(ReportInfo.IsActive, "1", "0") & "'," & IIf(ReportInfo.IsCommonTemplate, 1, 0) & "," & IIf(ReportInfo.GenerateXls, 1, 0) & "," & IIf(ReportInfo.GenerateXml, 1, 0) & "," & ReportInfo.IdMailHelp & "," & IIf(ReportInfo.ActualizarPorChk, 1, 0) & ");" & _
                    "select @@Identity;"

        iResultado = CInt(ExecuteParameterizedScalar(sqlQuery, _
                          TextParameter("@Nombre", ReportInfo.Name), _
                          TextParameter("@Descripcion", ReportInfo.Description), _
                          TextParameter("@Configuracion", ReportInfo.Configuration), _
                          TextParameter("@SqlStatement", ReportInfo.SQLStatement), _
                          TextParameter("@NombreProcedimiento", ReportInfo.StoredProcedure)))

        Return iResultado
    End Function

    Public Function Update(ByVal ReportInfo As CLS_ReportInfo) As Integer
        Dim sqlQuery As String
        Dim iResultado As Integer

        sqlQuery = "UPDATE ReportesXconsulta SET " & _
                    "Nombre=@Nombre," & _
                    "Descripcion=@Descripcion," & _
                    "Tipo=" & ReportInfo.ReportType & "," & _
                    "Configuracion=@Configuracion," & _
                    "Esbasico=" & IIf(ReportInfo.IsBasic, 1, 0) & "," & _
                    "SqlStatement=@SqlStatement," & _
                    "ReporteX=" & IIf(ReportInfo.ReporteX, 1, 0) & "," & _
                    "IdWBookMaster=" & ReportInfo.BookWorkSpaceId & "," & _
                    "NombreProcedimiento=@NombreProcedimiento," & _
                    "IsActive='" & IIf(ReportInfo.IsActive, "1", "0") & "'," & _
                    "IsCommonTemplate=" & IIf(ReportInfo.IsCommonTemplate, 1, 0) & "," & _
                    "GenerateXls=" & IIf(ReportInfo.GenerateXls, 1, 0) & "," & _
                    "GenerateXml=" & IIf(ReportInfo.GenerateXml, 1, 0) & "," & _
                    "IdMailHelp=" & ReportInfo.IdMailHelp & "," & _
                    "ActualizarPorChk=" & IIf(ReportInfo.ActualizarPorChk, 1, 0) & " " & _
                    "WHERE Id=" & ReportInfo.Id & ";" & _
                    "select @@rowcount as QtyRecords;"

        iResultado = CInt(ExecuteParameterizedScalar(sqlQuery, _
                          TextParameter("@Nombre", ReportInfo.Name), _
                          TextParameter("@Descripcion", ReportInfo.Description), _
                          TextParameter("@Configuracion", ReportInfo.Configuration), _
                          TextParameter("@SqlStatement", ReportInfo.SQLStatement), _
                          TextParameter("@NombreProcedimiento", ReportInfo.StoredProcedure)))

        Return iResultado
    End Function

    Public Function Delete(ByVal Id As Integer) As Integer
        Dim sqlQuery As String
        Dim iResultado As Integer

        sqlQuery = "DELETE FROM ReportesXconsulta WHERE Id=" & CStr(Id) & ";" & _
                  "select @@rowcount as QtyRecords;"

        iResultado = CInt(DataAccess.SqlHelper.ExecuteScalar(sqlQuery, Me.ConnectionString))

        Return iResultado

    End Function


    ''' <summary>
    ''' Soft delete: sets IsActive to '0' and returns the affected count. FindBy and
    ''' SimpleHelpFindBy filter on IsActive=1, so the row drops out of those searches, but GetReport
    ''' by name or number can still return it.
    ''' </summary>
    Public Function DeleteLogic(ByVal Id As Integer) As Integer
        Dim sqlQuery As String
        Dim iResultado As Integer

        sqlQuery = "UPDATE ReportesXconsulta SET IsActive ='0' WHERE Id=" & CStr(Id) & ";" & _
                  "select @@rowcount as QtyRecords;"

        iResultado = CInt(DataAccess.SqlHelper.ExecuteScalar(sqlQuery, Me.ConnectionString))

        Return iResultado

    End Function


    ''' <summary>
    ''' Maps one row to a CLS_ReportInfo. Every column named below must exist in the row's table, or
    ''' Row.Item throws. Where a column is DBNull, the property keeps the value a new CLS_ReportInfo
    ''' starts with.
    ''' </summary>
    Protected Function GetReport(ByVal Row As DataRow) As CLS_ReportInfo
        Dim result As CLS_ReportInfo = Nothing

        If Row IsNot Nothing Then

            result = New CLS_ReportInfo

            With result
                If Not IsDBNull(Row.Item("esbasico")) Then .IsBasic = Row.Item("esbasico")

                ' Configuracion, Descripcion and Nombre go through ToString.Trim instead of a
                ' DBNull check, so a null column becomes an empty string.
                .Configuration = Row.Item("Configuracion").ToString.Trim

                .Description = Row.Item("Descripcion").ToString.Trim

                If Not IsDBNull(Row.Item("IscommonTemplate")) Then .IsCommonTemplate = Row.Item("IscommonTemplate")

                ' IsActive is only ever set to False here, when the trimmed text is exactly "0";
                ' any other text, or DBNull, leaves the default of a new CLS_ReportInfo.
                If Row.Item("IsActive").ToString.Trim = "0" Then .IsActive = False

                If Not IsDBNull(Row.Item("GenerateXls")) Then .GenerateXls = Row.Item("GenerateXls")

                If Not IsDBNull(Row.Item("GenerateXml")) Then .GenerateXml = Row.Item("GenerateXml")

                If Not IsDBNull(Row.Item("Id")) Then .Id = Row.Item("Id")

                If Not IsDBNull(Row.Item("IdMailHelp")) Then .IdMailHelp = Row.Item("IdMailHelp")

                .Name = Row.Item("Nombre").ToString.Trim

                If Not IsDBNull(Row.Item("ReporteX")) Then .ReporteX = Row.Item("ReporteX")

                If Not IsDBNull(Row.Item("SqlStatement")) Then .SQLStatement = Row.Item("SqlStatement")

                If Not IsDBNull(Row.Item("NombreProcedimiento")) Then .StoredProcedure = Row.Item("NombreProcedimiento")

                If Not IsDBNull(Row.Item("IdWBookMaster")) Then .BookWorkSpaceId = Row.Item("IdWBookMaster")

                If Not IsDBNull(Row.Item("Tipo")) Then .ReportType = Row.Item("Tipo")

                If Not IsDBNull(Row.Item("ActualizarPorChk")) Then .ActualizarPorChk = Row.Item("ActualizarPorChk")

            End With

        Else
            Throw New Exception("El parámetro Row no puede ser NULL")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Filters on idWBookMaster using the argument. When several rows match, only the first row
    ''' returned is mapped, and no match gives Nothing.
    ''' </summary>
    Public Function GetReport(ByVal ReportId As Integer) As CLS_ReportInfo
        Dim result As CLS_ReportInfo = Nothing
        Dim sqlquery As String
        Dim dtReport As DataTable

        sqlquery = "Select * from ReportesXconsulta where idWBookMaster= " & CStr(ReportId) & " "

        dtReport = DataAccess.SqlHelper.ExecuteDatatable(sqlquery, Me.ConnectionString)

        If dtReport IsNot Nothing AndAlso dtReport.Rows.Count > 0 Then
            result = GetReport(dtReport.Rows(0))
        End If

        Return result
    End Function


    ''' <summary>
    ''' Looks up by exact name with no IsActive filter, so inactive reports are found too; the first
    ''' matching row is mapped, or Nothing is returned.
    ''' </summary>
    Public Function GetReport(ByVal ReportName As String) As CLS_ReportInfo
        Dim result As CLS_ReportInfo = Nothing
        Dim sqlquery As String
        Dim dtReport As DataTable

        sqlquery = "Select * from ReportesXconsulta where Nombre=@Nombre"

        dtReport = ExecuteParameterizedDatatable(sqlquery, TextParameter("@Nombre", ReportName))

        If dtReport IsNot Nothing AndAlso dtReport.Rows.Count > 0 Then
            result = GetReport(dtReport.Rows(0))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Counts EncuestaLog rows whose IdReporte equals Id.
    ''' </summary>
    Public Function HasQuestion(ByVal Id As Integer) As Boolean
        Dim sqlQuery As String
        Dim talley As Integer

        sqlQuery = "select count(*) as Qty from EncuestaLog where IdReporte=" & Id & ";"

        talley = CInt(DataAccess.SqlHelper.ExecuteScalar(sqlQuery, Me.ConnectionString))

        ' This returns True when the count is at least 1. A count of 0 falls through to the
        ' Boolean default, False.
        If talley > 0 Then
            Return True
        End If
    End Function

    Public Overridable Function FindBy(ByVal Reporte As CLS_ReportInfo) As List(Of CLS_ReportInfo)
        Dim sqlquery As String
        Dim oCondicion As String
        Dim dtReports As DataTable
        Dim reports As List(Of CLS_ReportInfo)
        Dim objEtidadValorDefecto As CLS_ReportInfo
        Dim parameters As New List(Of SqlParameter)

        If Reporte IsNot Nothing Then
            objEtidadValorDefecto = New CLS_ReportInfo

            oCondicion = "WHERE IsActive=1 "
            With Reporte
                If .Id <> objEtidadValorDefecto.Id Then
                    oCondicion += " AND Id=" & CStr(.Id)
                End If

                If .Name <> objEtidadValorDefecto.Name Then
                    oCondicion += " AND Nombre = @Nombre"
                    parameters.Add(TextParameter("@Nombre", .Name))
                End If

                ' The comparison ignores case, so a description that differs from the default only
                ' in case adds no filter. The LIKE pattern wraps the value in wildcards, making
                ' this a substring match.
                If String.Compare(.Description, objEtidadValorDefecto.Description, True) <> 0 Then
                    oCondicion += " AND Descripcion LIKE '%' + @Descripcion + '%'"
                    parameters.Add(TextParameter("@Descripcion", .Description))
                End If

                If .ReportType <> objEtidadValorDefecto.ReportType Then
                    oCondicion += " AND Tipo = @Tipo"
                    ' ReportType is sent as text through CStr in an NVarChar parameter.
                    parameters.Add(TextParameter("@Tipo", CStr(.ReportType)))
                End If


                If .StoredProcedure <> objEtidadValorDefecto.StoredProcedure Then
                    oCondicion += " AND NombreProcedimiento = @NombreProcedimiento"
                    parameters.Add(TextParameter("@NombreProcedimiento", .StoredProcedure))
                End If

                If .BookWorkSpaceId <> objEtidadValorDefecto.BookWorkSpaceId Then
                    oCondicion += " AND IdWBookMaster = " & CStr(.BookWorkSpaceId)
                End If


            End With

            ' The column list is exactly the set GetReport(DataRow) reads, so each returned row
            ' maps fully.
            sqlquery = String.Format("Select Id,Nombre,Descripcion,Tipo,Configuracion,Esbasico,SqlStatement,ReporteX," & _
                                     "IdWBookMaster,NombreProcedimiento,IsActive,IsCommonTemplate,GenerateXls,GenerateXml," & _
                                     "IdMailHelp,ActualizarPorChk  from ReportesXconsulta {0}", oCondicion)

            dtReports = ExecuteParameterizedDatatable(sqlquery, parameters.ToArray())

            reports = New List(Of CLS_ReportInfo)
            ' When nothing matches, the caller receives an empty list, not Nothing.
            If dtReports IsNot Nothing AndAlso dtReports.Rows.Count > 0 Then
                For Each row As DataRow In dtReports.Rows
                    reports.Add(GetReport(row))
                Next
            End If

            Return reports
        Else
            Throw New Exception("El parámetro Reporte no puede ser NULL")
        End If

    End Function

    ''' <summary>
    ''' A lighter version of FindBy that returns only Id and Name for each active match. Name and
    ''' StoredProcedure are compared after Trim and ToUpper, so differences in whitespace or case
    ''' from the default add no filter. Both must be non-Nothing, because Trim is called on them.
    ''' There is no BookWorkSpaceId criterion here.
    ''' </summary>
    Public Function SimpleHelpFindBy(ByVal Report As CLS_ReportInfo) As List(Of CLS_ReportInfo)
        Dim sqlquery As String
        Dim oCondicion As String
        Dim dtReports As DataTable
        Dim reports As List(Of CLS_ReportInfo)
        Dim objEtidadValorDefecto As CLS_ReportInfo

        If Report IsNot Nothing Then

            Dim parameters As New List(Of SqlParameter)
            oCondicion = "WHERE IsActive=1 "
            objEtidadValorDefecto = New CLS_ReportInfo

            With Report
                If .Id <> objEtidadValorDefecto.Id Then
                    oCondicion += " AND Id=" & CStr(.Id)
                End If

                If .Name.Trim.ToUpper() <> objEtidadValorDefecto.Name.Trim.ToUpper() Then
                    oCondicion += " AND Nombre = @Nombre"
                    parameters.Add(TextParameter("@Nombre", .Name))
                End If

                If String.Compare(.Description, objEtidadValorDefecto.Description, True) <> 0 Then
                    oCondicion += " AND Descripcion LIKE '%' + @Descripcion + '%'"
                    parameters.Add(TextParameter("@Descripcion", .Description))
                End If

                If .ReportType <> objEtidadValorDefecto.ReportType Then
                    oCondicion += " AND Tipo = @Tipo"
                    parameters.Add(TextParameter("@Tipo", CStr(.ReportType)))
                End If


                If .StoredProcedure.Trim.ToUpper() <> objEtidadValorDefecto.StoredProcedure.Trim.ToUpper() Then
                    oCondicion += " AND NombreProcedimiento = @NombreProcedimiento"
                    parameters.Add(TextParameter("@NombreProcedimiento", .StoredProcedure))
                End If
            End With

            sqlquery = "Select Id, Nombre from ReportesXconsulta " & oCondicion

            dtReports = ExecuteParameterizedDatatable(sqlquery, parameters.ToArray())

            reports = New List(Of CLS_ReportInfo)
            If dtReports IsNot Nothing AndAlso dtReports.Rows.Count > 0 Then
                For Each row As DataRow In dtReports.Rows
                    ' Builds a partial CLS_ReportInfo; every property other than Id and Name keeps
                    ' its constructor default.
                    reports.Add(New CLS_ReportInfo With {.Id = row.Item("Id"), .Name = row.Item("Nombre").ToString.Trim})
                Next
            End If

            Return reports

        Else
            Throw New Exception("El parámetro Reporte no puede ser NULL")
        End If

    End Function

    ''' <summary>
    ''' ExecuteScalar gives the Id of the first matching row. With no match it returns Nothing, and
    ''' CInt(Nothing) is 0, so 0 means the name was not found.
    ''' </summary>
    Public Function GetId(ByVal ReportName As String) As Integer
        Dim sqlquery As String
        Dim iResult As Integer

        sqlquery = "Select Id from ReportesXconsulta where Nombre=@Nombre"

        iResult = CInt(ExecuteParameterizedScalar(sqlquery, TextParameter("@Nombre", ReportName)))

        Return iResult
    End Function

    ''' <summary>
    ''' Each call creates a new SqlParameter. A parameter can belong to only one command's
    ''' collection, so this lets every query build its own set.
    ''' </summary>
    Private Shared Function TextParameter(ByVal name As String, ByVal value As String) As SqlParameter
        Return New SqlParameter(name, SqlDbType.NVarChar) With {.Value = If(value, String.Empty)}
    End Function

    ''' <summary>
    ''' Opens a dedicated connection for each call; both Using blocks dispose the command and
    ''' connection when the scalar result is returned or an exception propagates.
    ''' </summary>
    Private Function ExecuteParameterizedScalar(ByVal sqlQuery As String, ByVal ParamArray parameters() As SqlParameter) As Object
        Using cn As New SqlConnection(Me.ConnectionString)
            Using cmd As New SqlCommand(sqlQuery, cn)
                cmd.Parameters.AddRange(parameters)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' SqlDataAdapter.Fill opens and closes the still-closed connection itself, so no explicit Open
    ''' is needed. The returned table is empty rather than Nothing when no rows match.
    ''' </summary>
    Private Function ExecuteParameterizedDatatable(ByVal sqlQuery As String, ByVal ParamArray parameters() As SqlParameter) As DataTable
        Using cn As New SqlConnection(Me.ConnectionString)
            Using cmd As New SqlCommand(sqlQuery, cn)
                cmd.Parameters.AddRange(parameters)
                Using da As New SqlDataAdapter(cmd)
                    Dim dt As New DataTable
                    da.Fill(dt)
                    Return dt
                End Using
            End Using
        End Using
    End Function

End Class
End Namespace
