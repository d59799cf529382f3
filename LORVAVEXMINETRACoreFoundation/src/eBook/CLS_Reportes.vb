Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
Public Class CLS_Reportes
    ''' <summary>
    ''' Prefix that the Nombre setter puts in front of the name to form StoredProcedure;
    ''' createStoredProcedure uses it the same way to build procedure names.
    ''' </summary>
    Public Const spBaseName As String = "usp_RPT_"

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Loads the adm_reportes row for this id at once. If no row is found, a warning box is shown
    ''' and every property keeps its field default.
    ''' </summary>
    Public Sub New(ByVal idReporte As Integer)
        MyBase.New()
        Me.Id = idReporte
        GatherInfo()
    End Sub
    ''' <summary>
    ''' Filled the first time dtVariables is called and reused after that, so later changes to
    ''' adm_reporte_variable are not seen by this instance.
    ''' </summary>
    Private dtReportVariables As DataTable
    ''' <summary>
    ''' Zero marks a report that has no row yet; Save relies on this to choose between an insert and
    ''' an update.
    ''' </summary>
    Private idReporteInt As Integer = 0
    Private nombreStr As String = String.Empty
    Public Property Id() As Integer
        Get
            Return idReporteInt
        End Get
        Set(ByVal Valor As Integer)
            idReporteInt = Valor
        End Set
    End Property
    Public Property Nombre As String
        Get
            Return nombreStr
        End Get
        Set(ByVal Valor As String)
            nombreStr = Valor
            ' Each assignment to Nombre overwrites StoredProcedure with the prefix plus the name,
            ' so a custom procedure name must be set after Nombre. For example, Nombre = "VENTAS"
            ' gives "usp_RPT_VENTAS".
            Me.StoredProcedure = spBaseName + nombreStr
        End Set
    End Property
    ''' <summary>
    ''' Saved as up to three 4000-character pieces in consulta_1..consulta_3, and rebuilt by joining
    ''' them in GatherInfo.
    ''' </summary>
    Private cadenaStr As String = String.Empty
    Public Property Cadena As String
        Get
            Return cadenaStr
        End Get
        Set(ByVal value As String)
            cadenaStr = value
        End Set
    End Property
    Private Basicc As Boolean = False
    Public Property Basico As Boolean
        Get
            Return Basicc
        End Get
        Set(ByVal value As Boolean)
            Basicc = value
        End Set
    End Property
    ''' <summary>
    ''' Saved split by position, not by SQL clause, into query_Sel, query_from and query_where, and
    ''' rejoined in that order when loaded.
    ''' </summary>
    Private sentenciaSqlStr As String = String.Empty
    Public Property SentenciaSql As String
        Get
            Return sentenciaSqlStr
        End Get
        Set(ByVal Valor As String)
            sentenciaSqlStr = Valor
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 1 when neither the database nor a caller supplies a value;
    ''' validateExistingReport filters on the stored value being 0 or 1.
    ''' </summary>
    Private esReporteX As Integer = 1
    Public Property ReporteX As Integer
        Get
            Return esReporteX
        End Get
        Set(ByVal Valor As Integer)
            esReporteX = Valor
        End Set
    End Property
    Private esTablero As Integer = 0
    Public Property Tablero As Integer
        Get
            Return esTablero
        End Get
        Set(ByVal Valor As Integer)
            esTablero = Valor
        End Set
    End Property
    Private storedProcedureStr As String = String.Empty
    Public Property StoredProcedure As String
        Get
            Return storedProcedureStr
        End Get
        Set(ByVal Valor As String)
            storedProcedureStr = Valor
        End Set
    End Property
    ''' <summary>
    ''' Default status used for new reports until a caller or the loaded row replaces it.
    ''' </summary>
    Private estatusX As String = "ACTIVO"
    Public Property Estatus As String
        Get
            Return estatusX
        End Get
        Set(ByVal Valor As String)
            estatusX = Valor
        End Set
    End Property
    Private commonTemplateBool As Boolean = False

    Public Property CommonTemplate As Boolean
        Get
            Return commonTemplateBool
        End Get
        Set(ByVal Valor As Boolean)
            commonTemplateBool = Valor
        End Set
    End Property

    ''' <summary>
    ''' Copies the first row returned by getReportConf into the backing fields. Columns that hold
    ''' DBNull for esreporteX, es_tablero and common_template leave their defaults unchanged. Any
    ''' exception is shown in a message box, so construction still completes with partly filled
    ''' fields.
    ''' </summary>
    Private Sub GatherInfo()
        Try
            Dim data As DataTable = getReportConf(idReporteInt)
            ' getReportConf returns Nothing after an exception, so both Nothing and an empty table
            ' are treated as "not found".
            Dim hasData = If(data IsNot Nothing, data.Rows.Count > 0, False)
            If hasData Then
                ' Writes the field directly instead of using the Nombre setter, so the loaded
                ' sp_name is not replaced by a name rebuilt from the prefix.
                Me.nombreStr = data.Rows(0)("nombre").ToString.Trim
                ' The three pieces are joined before trimming. A piece of 4000 characters that
                ' ends in a space therefore keeps that space inside the text, and only the outer
                ' ends are trimmed.
                Me.Cadena = (data.Rows(0)("consulta_1").ToString + data.Rows(0)("consulta_2").ToString + data.Rows(0)("consulta_3").ToString).Trim
                ' DBNull makes the inner condition True, so IIf yields False. A stored 0 also
                ' yields False. Any other number, such as 1 or 2, yields True.
                Me.Basicc = IIf(If(IsDBNull(data.Rows(0)("basico")), True, data.Rows(0)("basico") = 0), False, True)
                Me.sentenciaSqlStr = data.Rows(0)("query_Sel").ToString() + data.Rows(0)("query_from").ToString + data.Rows(0)("query_where").ToString

                If Not IsDBNull(data.Rows(0)("esreporteX")) Then
                    Me.esReporteX = data.Rows(0)("esreporteX")
                End If

                If Not IsDBNull(data.Rows(0)("es_tablero")) Then
                    Me.esTablero = data.Rows(0)("es_tablero")
                End If

                ' Set after Nombre was written straight to its field, so this column's value is
                ' what StoredProcedure holds.
                Me.storedProcedureStr = data.Rows(0)("sp_name").ToString.Trim
                Me.estatusX = data.Rows(0)("estatus").ToString.Trim

                If Not IsDBNull(data.Rows(0)("common_template")) Then
                    Me.commonTemplateBool = data.Rows(0)("common_template")
                End If
            Else
                MessageBox.Show("Reporte is not found", "Reports", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the row id on success and 0 when validation fails or an error is reported. SaveNew
    ''' does not store the new id in Id, so a caller that saves again must first assign the returned
    ''' id, or a second row is inserted.
    ''' </summary>
    Public Function Save() As Integer
        If idReporteInt = 0 Then
            Save = SaveNew()
        Else
            Save = SaveChanges()
        End If
    End Function

    Private Function SaveNew() As Integer
        Dim id As Integer
        Dim v1 As String = String.Empty
        Dim v2 As String = String.Empty
        Dim v3 As String = String.Empty

        Dim w1 As String = String.Empty
        Dim w2 As String = String.Empty
        Dim w3 As String = String.Empty

        Try
            ' Nombre, Cadena and SentenciaSql must all be non-blank. Otherwise nothing is written
            ' and 0 is returned.
            If cadenaStr.Trim <> String.Empty AndAlso Me.sentenciaSqlStr.Trim <> String.Empty AndAlso nombreStr.Trim <> String.Empty Then
                ' Mid is 1-based and returns an empty string when the start is past the end. For
                ' example, a 9500-character text gives v1 = characters 1–4000, v2 = 4001–8000 and
                ' v3 = 8001–9500. Text beyond 12000 characters is not stored.
                v1 = Mid(cadenaStr, 1, 4000)
                v2 = Mid(cadenaStr, 4001, 4000)
                v3 = Mid(cadenaStr, 8001, 4000)

                w1 = Mid(sentenciaSqlStr, 1, 4000)
                w2 = Mid(sentenciaSqlStr, 4001, 4000)
                w3 = Mid(sentenciaSqlStr, 8001, 4000)

                ' The insert and SCOPE_IDENTITY run in one batch on one connection, so the scalar
                ' returned is the identity generated by this insert.
                Dim scriptstr As String =
                    "insert into adm_reportes(nombre, consulta_1, consulta_2, consulta_3, basico, query_Sel, query_from, query_where, esReporteX, es_tablero,sp_name, estatus, common_template) " +
                    "values ('" + sqlEscape(nombreStr) + "','" + sqlEscape(v1) + "','" + sqlEscape(v2) + "','" + sqlEscape(v3) + "'," &
                    IIf(Basicc, 1, 0) &
                    ",'" & sqlEscape(w1) & "','" & sqlEscape(w2) & "','" & sqlEscape(w3) & "'," &
                    esReporteX.ToString & "," &
                    esTablero.ToString & ",'" &
                    sqlEscape(storedProcedureStr) & "','" & sqlEscape(estatusX) & "','" &
                    IIf(Me.commonTemplateBool, 1, 0) &
                    "'); " & vbCrLf &
                    "SELECT SCOPE_IDENTITY();" & vbCrLf

                ' The scalar result is converted to Integer on assignment. If that conversion
                ' fails, the catch block below reports it and 0 is returned.
                id = SqlHelper.ExecuteScalar(scriptstr, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return id
    End Function

    Private Function SaveChanges() As Integer
        Dim id As Integer
        Dim v1 As String = String.Empty
        Dim v2 As String = String.Empty
        Dim v3 As String = String.Empty

        Dim w1 As String = String.Empty
        Dim w2 As String = String.Empty
        Dim w3 As String = String.Empty

        Try
            ' Uses the same non-blank rule as SaveNew. When it fails, no update runs and 0 is
            ' returned, even though the report already has an id.
            If cadenaStr.Trim <> String.Empty AndAlso Me.sentenciaSqlStr.Trim <> String.Empty AndAlso nombreStr.Trim <> String.Empty Then
                v1 = Mid(cadenaStr, 1, 4000)
                v2 = Mid(cadenaStr, 4001, 4000)
                v3 = Mid(cadenaStr, 8001, 4000)

                w1 = Mid(sentenciaSqlStr, 1, 4000)
                w2 = Mid(sentenciaSqlStr, 4001, 4000)
                w3 = Mid(sentenciaSqlStr, 8001, 4000)

                ' basico is written as an unquoted number, while common_template is written as the
                ' quoted text '1' or '0', the same way SaveNew writes it.
                Dim scriptstr As String =
                    "UPDATE adm_reportes " +
                    "Set nombre = '" + sqlEscape(nombreStr) + "', consulta_1 = '" + sqlEscape(v1) + "', consulta_2 = '" + sqlEscape(v2) + "', consulta_3 = '" + sqlEscape(v3) + "', " +
                    "query_Sel = '" + sqlEscape(w1) + "', query_From = '" + sqlEscape(w2) + "', query_Where = '" + sqlEscape(w3) + "', " +
                    "basico = " + If(Basicc, "1", "0") + ", esReporteX = " + esReporteX.ToString + ", es_tablero = " + esTablero.ToString + ", " +
                    "sp_name = '" + sqlEscape(storedProcedureStr) + "', estatus = '" + sqlEscape(estatusX) + "', common_template = '" + If(commonTemplateBool, "1", "0") + "' " +
                    "WHERE id = " + idReporteInt.ToString + ";"

                SqlHelper.ExecuteNonQuery(scriptstr, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                ' The id is returned only after ExecuteNonQuery finishes without an exception. The
                ' number of rows affected is not checked, so an id with no matching row still
                ' returns that id.
                id = idReporteInt
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return id
    End Function

    ''' <summary>
    ''' Hands the delete to the shared overload using this instance's id. When Id is 0 or negative,
    ''' a message is shown and the function's default value of 0 is returned.
    ''' </summary>
    Public Function deletelog() As Integer
        Try
            If idReporteInt > 0 Then
                Return CLS_Reportes.deletelog(idReporteInt)
            Else
                MessageBox.Show("Report is not found", "Reports", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns the cached table if one exists. Otherwise it loads every variable row for this
    ''' report's id and keeps it. The result is Nothing if the load throws.
    ''' </summary>
    Public Function dtVariables() As DataTable
        'Proceso de consulta
        dtVariables = Nothing

        Try
            'Validaciones Previas
            If dtReportVariables Is Nothing Then
                Dim consulta As String = "select * from adm_reporte_variable where id_reporte=" + idReporteInt.ToString
                dtReportVariables = SqlHelper.ExecuteDatatable(consulta, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            End If
            dtVariables = dtReportVariables
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns a table that can be empty when no row has that id, or Nothing when opening or
    ''' filling fails. GatherInfo treats both cases as missing.
    ''' </summary>
    Public Shared Function getReportConf(ByVal IdReporte As Integer) As DataTable
        'Definición de la estructura de datos
        Dim dt As New DataTable
        getReportConf = Nothing

        Try
            'Proceso de consulta
            Dim consulta As String = "select * from adm_reportes where id=" + IdReporte.ToString

            ' The nested Using blocks close the connection and dispose the command and adapter
            ' even when Fill throws.
            Using dataCnx As New SqlClient.SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                dataCnx.Open()
                Using dataCmd As New SqlClient.SqlCommand
                    dataCmd.Connection = dataCnx
                    dataCmd.CommandType = CommandType.Text
                    dataCmd.CommandText = consulta

                    Using dataDb As New SqlClient.SqlDataAdapter(dataCmd)
                        dataDb.Fill(dt)
                    End Using
                End Using
            End Using

            getReportConf = dt

        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Loads every adm_reportes row with the same connection pattern as getReportConf. It returns
    ''' Nothing on failure.
    ''' </summary>
    Public Shared Function getAllReports() As DataTable
        'Definición de la estructura de datos
        Dim dt As New DataTable
        getAllReports = Nothing

        Try
            'Proceso de consulta
            Dim consulta As String = "select * from adm_reportes "

            Using dataCnx As New SqlClient.SqlConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                dataCnx.Open()
                Using dataCmd As New SqlClient.SqlCommand
                    dataCmd.Connection = dataCnx
                    dataCmd.CommandType = CommandType.Text
                    dataCmd.CommandText = consulta

                    Using dataDb As New SqlClient.SqlDataAdapter(dataCmd)
                        dataDb.Fill(dt)
                    End Using
                End Using
            End Using

            getAllReports = dt

        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Deletes only the adm_reportes row; the cached table in dtVariables does not read deleted
    ''' rows again. Ids of 0 or less show a message, and the function then returns 0.
    ''' </summary>
    Public Shared Function deletelog(ByVal idReporte As Integer) As Integer
        Try
            If idReporte > 0 Then
                Dim script As String = "DELETE FROM adm_reportes WHERE id=" + idReporte.ToString + ";"
                deletelog = SqlHelper.ExecuteNonQuery(script, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("Report is not found", "Reports", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Public Shared Function createStoredProcedure(ByVal ReportName As String, ByVal ReportQuery As String, ByVal Login As String) As String
        'definición de variables para el proceso.
        Dim newStoredprocedure As String = String.Empty
        Dim script As String = String.Empty
        Dim scriptobject As String = String.Empty
        Dim lastNewStoredprocedure As String = String.Empty
        Dim procedureHeader As String
        Dim dtObject As DataTable

        Try
            'Proceso de construcción del stored procedure
            newStoredprocedure = CLS_Reportes.spBaseName + ReportName.Trim.ToUpper

            If Login.Trim <> String.Empty Then
                newStoredprocedure = newStoredprocedure + "_" + Login.Trim
            End If

            ' Windows line breaks in the user query become plain LF before the query is placed in
            ' the procedure body.
            Dim sentence As String = Replace(ReportQuery.Trim, vbCrLf, vbLf)
            Dim WhereSent As String = String.Empty

            ' Looks the name up in sys.objects so the header below can choose ALTER for an
            ' existing procedure and CREATE for a new one. This lets the same name be generated
            ' again without failing.
            scriptobject = "DECLARE @object_id_name as NVARCHAR(200) = '" + sqlEscape(newStoredprocedure) + "' "
            scriptobject += "select * from sys.objects where object_id=OBJECT_ID(QUOTENAME(@object_id_name))"

            dtObject = SqlHelper.ExecuteDatatable(scriptobject, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)

            If dtObject IsNot Nothing AndAlso dtObject.Rows.Count > 0 Then
                procedureHeader = "alter procedure " + quoteIdentifier(newStoredprocedure) + " as "
            Else
                procedureHeader = "create procedure " + quoteIdentifier(newStoredprocedure) + " as "
            End If

            ' Header comment lines go before CREATE/ALTER, which SQL Server allows in the same
            ' batch because they are only comments.
            script = "-- Stored procedure de reporte" + vbCrLf
            script = script + "-- SP Creado el " + CStr(Now) + vbCrLf
            script += "-- Generado por el modulo de reportes" + vbCrLf
            script += "-- Consulta definida por el usuario" + vbCrLf
            script += "-- =============================================" + vbCrLf
            script += procedureHeader
            ' WhereSent is never given a value here, so this only adds the line break after "as".
            script = script + WhereSent + vbCrLf
            script += "BEGIN" + vbCrLf
            ' Placed first in the body so row-count messages do not come before the report's
            ' result set.
            script += "set nocount on" + vbCrLf
            script = script + sentence + vbCrLf
            script += vbCrLf
            script += "END" + vbCrLf

            SqlHelper.ExecuteNonQuery(script, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)

            ' Set only after the script runs without error, so the caller gets an empty string
            ' whenever the lookup or the create/alter fails.
            lastNewStoredprocedure = newStoredprocedure

        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return lastNewStoredprocedure
    End Function

    Private Shared Function quoteIdentifier(ByVal name As String) As String
        ' Each closing bracket is doubled so that it stays part of the name. For example, a]b
        ' becomes [a]]b].
        Return "[" + name.Replace("]", "]]") + "]"
    End Function

    ''' <summary>
    ''' isWS selects rows with esreporteX = 1 instead of 0, and both queries require es_tablero = 0.
    ''' On exception the function returns its default, False.
    ''' </summary>
    Public Shared Function validateExistingReport(ByVal ReportName As String, ByVal isWS As Boolean) As Boolean
        Dim x As Integer = 0
        Dim sentence As String = String.Empty

        Try
            If isWS = False Then
                sentence = "select count(*) from adm_reportes where sp_name='" + sqlEscape(ReportName) + "' and es_tablero=0 and esreporteX=0"
            Else
                sentence = "select count(*) from adm_reportes where sp_name='" + sqlEscape(ReportName) + "' and es_tablero=0 and esreporteX=1"
            End If

            x = SqlHelper.ExecuteScalar(sentence, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)

            ' Exactly one match is required. Both zero and duplicate rows with the same sp_name
            ' give False.
            If x = 1 Then
                validateExistingReport = True
            Else
                validateExistingReport = False
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds the procedure name from a fixed prefix and the number, so 7 gives
    ''' usp_RPT_TOOLS_CARGAEXCEL_7. It then loads the full report through the id constructor.
    ''' </summary>
    Public Shared Function findByWS(ByVal cve_bloq As Integer) As CLS_Reportes
        Dim id As Integer
        Dim sentence As String

        findByWS = Nothing

        Try
            sentence = "select id from adm_reportes where sp_name='usp_RPT_TOOLS_CARGAEXCEL_" + cve_bloq.ToString + "'"

            id = SqlHelper.ExecuteScalar(sentence, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)

            ' Any id of zero or less, including one returned when no row matched, returns Nothing
            ' rather than an empty report object.
            If id > 0 Then
                Dim rep As New CLS_Reportes(id)
                findByWS = rep
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " + ex.TargetSite.Name + vbCrLf + ex.Message, "Exception", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
