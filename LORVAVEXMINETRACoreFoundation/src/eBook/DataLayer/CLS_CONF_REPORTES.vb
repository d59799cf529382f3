' Maps rows of the CONF_REPORTES table to objects and back, running SQL text built by string
' concatenation against the system connection string. An instance loads itself in its ID or name
' constructor through LoadReport, which hands the first matching row to LoadDataReader. Insert,
' Update, Delete and DeleteLogic write the current property values back, keyed by Id. The long
' text properties are split over three 4000-character columns when written and joined again on
' load. The shared FindBy and SimpleHelp_findBy treat an instance as a filter, adding a condition
' for each property that differs from a newly constructed instance, plus a status condition that
' is always added.
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer

Public Class CLS_CONF_REPORTES

#Region " miembros de la clase "

    Public Property Id As Integer
    Public Property Nombre As String = String.Empty
    ''' <summary>
    ''' Stored across CADENA, CADENA45 and CADENA89 in 4000-character parts, so at most 12000
    ''' characters are written. Longer text loses everything after character 12000.
    ''' </summary>
    Public Property Cadena As String = String.Empty
    Public Property Basico As Boolean = False
    ''' <summary>
    ''' Split into three parts the same way as Cadena.
    ''' </summary>
    Public Property SentenciaSql As String = String.Empty
    ''' <summary>
    ''' Although an Integer, it is written as 1 for any nonzero value and 0 otherwise, and it is
    ''' read back as 1 or 0.
    ''' </summary>
    Public Property ReporteX As Integer
    Public Property Tablero As Integer
    Public Property StoredProc As String = String.Empty
    ''' <summary>
    ''' Defaults to ACTIVO, and that default becomes a filter condition in FindBy and
    ''' SimpleHelp_findBy unless the caller changes it.
    ''' </summary>
    Public Property Estatus As String = "ACTIVO"
    Public Property Common_Template As Boolean = False
    Public Property GenerateXLS As Boolean
    Public Property GenerateXML As Boolean
    ''' <summary>
    ''' Only LoadDataReader assigns it, from the IDHELPMAIL column.
    ''' </summary>
    Public Property IdHelpMail As Integer

#End Region

#Region " constructores de la clase "

    ''' <summary>
    ''' FindBy and SimpleHelp_findBy build an instance with this constructor to get the default
    ''' values that their filters are compared against.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' When no row has this ID, the instance keeps its defaults, so Id stays 0.
    ''' </summary>
    Public Sub New(ReportId As Integer)
        Call LoadReport(ReportId)
    End Sub

    ''' <summary>
    ''' Matches NOMBRE exactly. When several rows share the name, the first row returned is used.
    ''' </summary>
    Public Sub New(ReportName As String)
        Call LoadReport(ReportName)
    End Sub

#End Region

#Region " métodos de la clase "

    Public Overridable Function Insert() As Integer
        Try
            ' The new ID is computed inside the statement as SEC_CONF_REPORTES.MAX_ID + 1. Each
            ' Boolean is written as 1 or 0. Long text is cut with Mid. For example, a
            ' 9000-character Cadena goes in as characters 1 to 4000, 4001 to 8000 and 8001 to
            ' 9000, and Mid gives an empty part when the start is past the end. An Estatus of
            ' Nothing is written as an empty string.
            Dim sql As String = "insert  into CONF_REPORTES (ID,NOMBRE,CADENA,CADENA45,CADENA89," &
                  "BASICO,SENTENCIA_SQL,SENTENCIA_SQL45,SENTENCIA_SQL89," &
                  "REPORTEX,TABLERO,STODPROC,ESTATUS,COMMON_TEMPLATE,GENERATE_XLS,GENERATE_XML) " &
                  "values (SEC_CONF_REPORTES.MAX_ID + 1," &
                  "'" & LORVAVEX.EVRERA.Funciones.sqlEscape(Me.Nombre) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.Cadena, 1, 4000)) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.Cadena, 4001, 4000)) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.Cadena, 8001, 4000)) & "'," &
                  IIf(Me.Basico, 1, 0) & ",'" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.SentenciaSql, 1, 4000)) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.SentenciaSql, 4001, 4000)) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Me.SentenciaSql, 8001, 4000)) & "'," &
                  IIf(Me.ReporteX, 1, 0) & "," & Me.Tablero & ",'" & LORVAVEX.EVRERA.Funciones.sqlEscape(Me.StoredProc) & "','" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(Me.Estatus, String.Empty)) & "'," & IIf(Me.Common_Template, 1, 0) & "," &
                  IIf(Me.GenerateXLS, 1, 0) & "," & IIf(Me.GenerateXML, 1, 0) & ")"
            ' The scalar result is converted to Integer on return.
            Return SQLDisconectedSchema.ExecuteScalar(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("error al insertar registro en la tabla conf_reports, en " & ex.TargetSite.Name & ", " & ex.Message)
            ' The error is logged first and then rethrown, so the caller still sees the failure.
            Throw ex
        End Try
    End Function

    Public Function Update() As Integer
        Try
            ' Uses the same column layout and splitting as Insert. The row is matched only by
            ' Me.Id, so Id must already hold an existing key; otherwise no row matches.
            Dim sql As String = "update conf_reportes set NOMBRE='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Me.Nombre) & "'," &
                "           CADENA='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Cadena, 1, 4000)) & "'," &
                "           CADENA45='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Cadena, 4001, 4000)) & "'," &
                "           CADENA89='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(Cadena, 8001, 4000)) & "'," &
                "           BASICO=" & IIf(Me.Basico, 1, 0) & "," &
                "           SENTENCIA_SQL='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(SentenciaSql, 1, 4000)) & "'," &
                "           SENTENCIA_SQL45='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(SentenciaSql, 4001, 4000)) & "'," &
                "           SENTENCIA_SQL89='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Mid(SentenciaSql, 8001, 4000)) & "'," &
                "           REPORTEX=" & IIf(Me.ReporteX, 1, 0) & "," &
                "           TABLERO=" & Me.Tablero & "," &
                "           STODPROC='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Me.StoredProc) & "'," &
                "           ESTATUS='" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(Me.Estatus, String.Empty)) & "'," &
                "           COMMON_TEMPLATE=" & IIf(Me.Common_Template, 1, 0) & "," &
                "           GENERATE_XLS=" & IIf(Me.GenerateXLS, 1, 0) & "," &
                "           GENERATE_XML=" & IIf(Me.GenerateXML, 1, 0) &
                "           where ID=" & Me.Id
            ' Returns the count reported by ExecuteNonQuery.
            Return SQLDisconectedSchema.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("error al actualizar registro en la tabla conf_reportes, en " & ex.TargetSite.Name & ", " & ex.Message)
            Throw ex
        End Try
    End Function

    Public Function Delete() As Integer
        Try
            ' Removes the row physically, by Id only.
            Dim sql As String = "delete from conf_reportes where ID=" & Me.Id
            Return SQLDisconectedSchema.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("error al eliminar registro de la tabla CONF_REPORTES, en " & ex.TargetSite.Name & ", " & ex.Message)
            Throw ex
        End Try
    End Function

    Public Function DeleteLogic() As Integer
        Try
            ' Only changes the status column. The in-memory Estatus is not updated. With the
            ' default ACTIVO filter, FindBy no longer returns this row.
            Dim sql As String = "update conf_reportes set ESTATUS='ELIMINADO' where ID=" & Me.Id
            Return SQLDisconectedSchema.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Console.WriteLine("error al eliminar registro de la tabla CONF_REPORTES, en " & ex.TargetSite.Name & ", " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Fills the properties from one row of CONF_REPORTES. The columns read here must exist in the
    ''' row, so callers select all columns.
    ''' </summary>
    Private Sub LoadDataReader(dr As DataRow)
        Try
            If dr IsNot Nothing Then
                ' Value-typed properties are assigned only when the column is not DBNull.
                ' Otherwise they keep their current value.
                If Not IsDBNull(dr("ID")) Then
                    Me.Id = dr("ID")
                End If

                ' String columns go through ToString, which turns DBNull into an empty string, so
                ' they need no null check.
                Me.Nombre = dr("NOMBRE").ToString.Trim
                ' The 4000-character parts are joined and then trimmed, so only spaces at the start
                ' or at the end are not kept. SentenciaSql below is joined untrimmed.
                Me.Cadena = (dr("CADENA").ToString & dr("CADENA45").ToString & dr("CADENA89").ToString).Trim
                If Not IsDBNull(dr("BASICO")) Then
                    Me.Basico = dr("BASICO")
                End If
                Me.SentenciaSql = dr("SENTENCIA_SQL").ToString & dr("SENTENCIA_SQL45").ToString & dr("SENTENCIA_SQL89").ToString
                If Not IsDBNull(dr("REPORTEX")) Then
                    ' The column value is treated as a Boolean by IIf and stored as 1 or 0,
                    ' matching how Insert and Update write it.
                    Me.ReporteX = IIf(dr("REPORTEX"), 1, 0)
                End If
                If Not IsDBNull(dr("TABLERO")) Then
                    Me.Tablero = dr("TABLERO")
                End If
                Me.StoredProc = dr("STODPROC").ToString.Trim
                Me.Estatus = dr("ESTATUS").ToString.Trim
                If Not IsDBNull(dr("COMMON_TEMPLATE")) Then
                    Me.Common_Template = dr("COMMON_TEMPLATE")
                End If
                If Not IsDBNull(dr("GENERATE_XLS")) Then
                    Me.GenerateXLS = dr("GENERATE_XLS")
                End If
                If Not IsDBNull(dr("GENERATE_XML")) Then
                    Me.GenerateXML = dr("GENERATE_XML")
                End If
                If Not IsDBNull(dr("IDHELPMAIL")) Then
                    Me.IdHelpMail = dr("IDHELPMAIL")
                End If
            Else
                ' This exception is caught by the Catch below and wrapped again like any other
                ' load error.
                Throw New Exception("se requiere un objeto de datos válido")
            End If
        Catch ex As Exception
            ' The original exception type and stack are replaced by a plain Exception carrying
            ' only the message. LoadReport wraps once more, so the prefix appears twice in the
            ' final message.
            Dim str As String = String.Format("error al cargar los datos, mensaje: {0}", ex.Message)
            Console.WriteLine(str)
            Throw New Exception(str)
        End Try
    End Sub

    Private Sub LoadReport(ReportId As Integer)
        Try
            ' The ID is an Integer, so it is concatenated without quotes.
            Dim sql As String = "select * from conf_reportes where ID=" & ReportId
            Dim tables As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            ' A missing table and an empty table are handled alike: nothing is loaded and no error
            ' is raised.
            Dim hasdata As Boolean = If(tables IsNot Nothing AndAlso tables.Rows.Count > 0, True, False)
            If hasdata Then
                ' Only the first row is used, even if the query returns more.
                LoadDataReader(tables.Rows(0))
            End If
        Catch ex As Exception
            Dim str As String = String.Format("error al cargar los datos, mensaje: {0}", ex.Message)
            Console.WriteLine(str)
            Throw New Exception(str)
        End Try
    End Sub

    Private Sub LoadReport(ReportName As String)
        Try
            ' A name of Nothing is searched for as an empty string. The comparison is exact, so
            ' spaces and case must match the stored value.
            Dim sql As String = String.Format("select * from conf_reportes where NOMBRE='{0}'", LORVAVEX.EVRERA.Funciones.sqlEscape(If(ReportName, String.Empty)))
            Dim tables As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Dim hasdata As Boolean = If(tables IsNot Nothing AndAlso tables.Rows.Count > 0, True, False)
            If hasdata Then
                LoadDataReader(tables.Rows(0))
            End If
        Catch ex As Exception
            Dim str As String = String.Format("error al cargar los datos, mensaje: {0}", ex.Message)
            Console.WriteLine(str)
            Throw New Exception(str)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the current Id, so it is only meaningful after the report has been loaded or Id has
    ''' been set.
    ''' </summary>
    Public Function HasQuestion() As Boolean
        Try
            Dim sql As String = "select count(*) from conf_reportes_pgaskables where ID_CONF_REPORTES=" & Me.Id
            Dim count As Integer = SQLDisconectedSchema.ExecuteScalar(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            ' Returns True when at least one row is counted. Otherwise execution reaches the end
            ' of the function, which returns the Boolean default False.
            If count > 0 Then
                Return True
            End If
        Catch ex As Exception
            Console.WriteLine("error al determinar si el reporte tiene preguntas configuradas, " & ex.Message)
            Throw ex
        End Try
    End Function

#End Region

#Region " métodos estáticos "

    ''' <summary>
    ''' Builds a WHERE clause from the properties that differ from a new instance, runs it ordered
    ''' by SENTENCIA_SQL, and returns fully loaded reports. It returns Nothing, not an empty list,
    ''' when the filter is Nothing or no rows match. Query errors are rethrown.
    ''' </summary>
    Public Shared Function FindBy(Reporte As CLS_CONF_REPORTES) As List(Of CLS_CONF_REPORTES)
        ' aqui se crea la lista con los elementos que cumplen con el criterio
        Dim results As List(Of CLS_CONF_REPORTES) = Nothing
        Try
            Dim criterio As String = String.Empty
            Dim tables As DataTable
            If Reporte IsNot Nothing Then

                ' en el criterio se revisa cada propiedad del filtro
                ' para ver si tiene valores
                Dim filtro As New CLS_CONF_REPORTES
                With Reporte
                    ' Booleans default to False, so only True adds a condition, and this filter
                    ' cannot ask for False.
                    If .Basico <> filtro.Basico Then
                        If criterio.Trim = String.Empty Then
                            criterio &= " basico=" & IIf(.Basico, 1, 0)
                        Else
                            criterio &= " and" & " basico=" & IIf(.Basico, 1, 0)
                        End If
                    End If

                    If .Common_Template <> filtro.Common_Template Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " common_template=" & IIf(.Common_Template, 1, 0)
                        Else
                            criterio = criterio & " and" & " common_template=" & IIf(.Common_Template, 1, 0)
                        End If
                    End If

                    ' The status condition is added every time, so the WHERE clause is never empty
                    ' here. An Estatus of Nothing searches for ESTATUS=''.
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " ESTATUS='" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(.Estatus, String.Empty)) & "'"
                    Else
                        criterio = criterio & " and" & " ESTATUS='" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(.Estatus, String.Empty)) & "'"
                    End If

                    ' Id, ReporteX and Tablero default to 0, so a value of 0 adds no condition.
                    If .Id <> filtro.Id Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " ID=" & .Id
                        Else
                            criterio = criterio & " and" & " ID=" & .Id
                        End If
                    End If

                    ' Because the status condition always comes first, the criterio is never empty
                    ' at this point. The name therefore takes the like branch. For example, Nombre
                    ' "ventas" becomes and upper(NOMBRE) like'VENTAS'.
                    If .Nombre.Trim.ToUpper <> filtro.Nombre.Trim.ToUpper Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " upper(NOMBRE)='" & LORVAVEX.EVRERA.Funciones.sqlEscape(.Nombre.ToUpper) & "'"
                        Else
                            criterio = criterio & " and" & " upper(NOMBRE) like'" & LORVAVEX.EVRERA.Funciones.sqlEscape(.Nombre.ToUpper) & "'"
                        End If
                    End If

                    If .ReporteX <> filtro.ReporteX Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " REPORTEX=" & .ReporteX
                        Else
                            criterio = criterio & " and" & " REPORTEX=" & .ReporteX
                        End If
                    End If

                    ' Matched with LIKE, so a % in StoredProc acts as a wildcard.
                    If .StoredProc.Trim.ToUpper <> filtro.StoredProc.Trim.ToUpper Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " upper(STODPROC) like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(.StoredProc.ToUpper) & "'"
                        Else
                            criterio = criterio & " and" & " upper(STODPROC) like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(.StoredProc.ToUpper) & "'"
                        End If
                    End If

                    If .Tablero <> filtro.Tablero Then
                        If criterio.Trim = String.Empty Then
                            criterio = criterio & " TABLERO=" & .Tablero
                        Else
                            criterio = criterio & " and" & " TABLERO=" & .Tablero
                        End If
                    End If

                End With

                ' Worked example: a filter with only Tablero set to 3 gives " where
                ' ESTATUS='ACTIVO' and TABLERO=3".
                If criterio.Trim <> String.Empty Then
                    criterio = String.Format(" where {0}", criterio)
                End If

                Dim sql As String = String.Format("select *  from CONF_REPORTES {0} order by SENTENCIA_SQL", criterio)
                tables = SQLDisconectedSchema.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                ' si se recupera una colección de filas de la base de datos
                ' entonces se crea la lista con los elementos recuperados
                ' de lo contrario se regresa un valor Nothing
                If tables IsNot Nothing AndAlso tables.Rows.Count > 0 Then
                    results = New List(Of CLS_CONF_REPORTES)

                    For Each dr As DataRow In tables.Rows
                        ' Each row is loaded again through the ID constructor, so n matches cost n
                        ' extra queries. A row whose ID is DBNull makes CInt throw.
                        results.Add(New CLS_CONF_REPORTES(CInt(dr("ID"))))
                    Next
                End If
            Else
                ' No query is run, and Nothing is returned.
                Console.WriteLine("es necesario un filtro para efectuar la búsqueda...")
            End If
        Catch ex As Exception
            Console.WriteLine("error al cargar la colección de reportes, en " & ex.TargetSite.Name & ", " & ex.Message)
            Throw ex
        End Try

        ' se retornan los elementos encontrados
        Return results
    End Function

    ''' <summary>
    ''' Applies the same filter rules as FindBy except that Tablero is ignored. It selects only ID
    ''' and NOMBRE and returns an array whose elements have just those two properties set; the rest
    ''' keep their defaults.
    ''' </summary>
    Public Shared Function SimpleHelp_findBy(Report As CLS_CONF_REPORTES) As CLS_CONF_REPORTES()
        ' aqui se crea la lista con los elementos que cumplen con el criterio
        Dim results As CLS_CONF_REPORTES() = Nothing
        Try
            Dim criterio As String = String.Empty
            Dim reportes As CLS_CONF_REPORTES()
            Dim tables As DataTable
            If Report IsNot Nothing Then

                ' en el criterio se revisa cada propiedad del filtro
                ' para ver si tiene valores
                Dim filtro As New CLS_CONF_REPORTES
                ' As in FindBy, only True adds a condition.
                If Report.Basico <> filtro.Basico Then
                    If criterio.Trim = String.Empty Then
                        criterio &= " basico=" & IIf(Report.Basico, 1, 0)
                    Else
                        criterio &= " and" & " basico=" & IIf(Report.Basico, 1, 0)
                    End If
                End If

                If Report.Common_Template <> filtro.Common_Template Then
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " common_template=" & IIf(Report.Common_Template, 1, 0)
                    Else
                        criterio = criterio & " and" & " common_template=" & IIf(Report.Common_Template, 1, 0)
                    End If
                End If

                ' Always added, so the later conditions always take their and branches.
                If criterio.Trim = String.Empty Then
                    criterio = criterio & " ESTATUS='" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(Report.Estatus, String.Empty)) & "'"
                Else
                    criterio = criterio & " and" & " ESTATUS='" & LORVAVEX.EVRERA.Funciones.sqlEscape(If(Report.Estatus, String.Empty)) & "'"
                End If

                If Report.Id <> filtro.Id Then
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " ID=" & Report.Id
                    Else
                        criterio = criterio & " and" & " ID=" & Report.Id
                    End If
                End If

                ' The name therefore goes through the like branch here too.
                If Report.Nombre.Trim.ToUpper <> filtro.Nombre.Trim.ToUpper Then
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " upper(NOMBRE)='" & LORVAVEX.EVRERA.Funciones.sqlEscape(Report.Nombre.ToUpper) & "'"
                    Else
                        criterio = criterio & " and" & " upper(NOMBRE) like'" & LORVAVEX.EVRERA.Funciones.sqlEscape(Report.Nombre.ToUpper) & "'"
                    End If
                End If

                If Report.ReporteX <> filtro.ReporteX Then
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " REPORTEX=" & Report.ReporteX
                    Else
                        criterio = criterio & " and" & " REPORTEX=" & Report.ReporteX
                    End If
                End If

                If Report.StoredProc.Trim.ToUpper <> filtro.StoredProc.Trim.ToUpper Then
                    If criterio.Trim = String.Empty Then
                        criterio = criterio & " upper(STODPROC) like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(Report.StoredProc.ToUpper) & "'"
                    Else
                        criterio = criterio & " and" & " upper(STODPROC) like '" & LORVAVEX.EVRERA.Funciones.sqlEscape(Report.StoredProc.ToUpper) & "'"
                    End If
                End If

                If criterio.Trim <> String.Empty Then
                    criterio = " where " & criterio
                End If
                Dim sql = "select ID,NOMBRE   from conf_reportes " & criterio
                ' Uses SqlHelper rather than SQLDisconectedSchema, which the other methods use.
                tables = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                ' si se recupera una colección de filas de la base de datos
                ' entonces se crea la lista con los elementos recuperados
                ' de lo contrario se regresa un valor Nothing
                If tables IsNot Nothing AndAlso tables.Rows.Count > 0 Then
                    ' Starts from a zero-length array, which grows by one element per row.
                    ReDim reportes(-1)

                    For Each dr As DataRow In tables.Rows
                        ' Each ReDim Preserve allocates a new array one element longer and copies
                        ' the existing elements into it.
                        ReDim Preserve reportes(reportes.Length)
                        reportes(reportes.Length - 1) = New CLS_CONF_REPORTES
                        reportes(reportes.Length - 1).Id = CInt(dr("ID"))
                        reportes(reportes.Length - 1).Nombre = dr("NOMBRE").ToString.Trim
                    Next
                    ' results is assigned only after the loop finishes, so a failure during the
                    ' loop leaves it as Nothing.
                    results = reportes
                End If
            Else
                Console.WriteLine("es necesario un filtro para efectuar la búsqueda...")
            End If
        Catch ex As Exception
            ' The error is only logged and not rethrown, so callers receive Nothing and cannot
            ' tell an error from no matches.
            Console.WriteLine("error al cargar la colección de reportes, en " & ex.TargetSite.Name & ", " & ex.Message)
        End Try

        ' se retornan los elementos encontrados
        Return results
    End Function

    ''' <summary>
    ''' Looks up NOMBRE with the same exact comparison as the name constructor, without loading the
    ''' rest of the row.
    ''' </summary>
    Public Shared Function GetId(ReportName As String) As Integer
        Try
            Dim sql As String = String.Format("select ID from conf_reportes where NOMBRE='{0}'", LORVAVEX.EVRERA.Funciones.sqlEscape(If(ReportName, String.Empty)))
            ' The scalar result is converted to Integer on return.
            Return SQLDisconectedSchema.ExecuteScalar(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim str As String = String.Format("error al obtener el id del reporte, mensaje: {0}", ex.Message)
            Console.WriteLine(str)
            ' Wrapped in a plain Exception that carries only the message, like the load errors.
            Throw New Exception(str)
        End Try
    End Function

#End Region

End Class

End Namespace
