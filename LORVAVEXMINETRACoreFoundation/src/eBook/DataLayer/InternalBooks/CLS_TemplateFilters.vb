Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks

    ''' <summary>
    ''' Holds one filter header (id, template, selection text, description, modified flag) and its
    ''' detail lines. Insert, Update and the id constructor persist and load one filter, writing to
    ''' CFG_TemplateFilters and CFG_TemplateFilters_Detail by name. The shared readers resolve the
    ''' header and detail tables of the TemplateFilters_Sist book through
    ''' Functions.GetHeaderTableName and GetDetailTableName.
    ''' </summary>
    Public Class CLS_TemplateFilters

        ''' <summary>
        ''' Nombre del libro, se usará en las funciones que exponen tablas que deben ser encriptadas/desencriptadas.
        ''' </summary>
        Public Const bookName As String = "TemplateFilters_Sist"


#Region "Propiedades"
        ''' <summary>
        ''' Update and its detail inserts use the absolute value, so FilterId -12 reads, backs up
        ''' and rewrites FILTER_ID 12.
        ''' </summary>
        Public Property FilterId As Integer 'filter_id, número entero
        ''' <summary>
        ''' Written on the header and on every detail row by both Insert and Update.
        ''' </summary>
        Public Property TemplateId As Integer 'template_id, número entero

        ''' <summary>
        ''' Starts empty rather than Nothing, so FindBy can call Trim and ToUpper on a freshly built
        ''' object and treat empty as "not set".
        ''' </summary>
        Private _filterSelection As String = String.Empty
        ''' <summary>
        ''' Insert and Update cut it to 4000 characters with Left before escaping.
        ''' </summary>
        Public Property FilterSelection As String 'filter_selection, texto de longitud variable hasta 4000 carácteres
            Get
                Return _filterSelection
            End Get
            Set(value As String)
                _filterSelection = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default; FindBy compares against this default to decide whether a description
        ''' was given.
        ''' </summary>
        Private _filterDescription As String = String.Empty
        ''' <summary>
        ''' Insert and Update cut it to 1000 characters before escaping.
        ''' </summary>
        Public Property FilterDescription As String 'filter_description, texto de longitud variable hasta 1000 carácteres
            Get
                Return _filterDescription
            End Get
            Set(value As String)
                _filterDescription = value
            End Set
        End Property


        ''' <summary>
        ''' Insert and Update write it as the literal TRUE or FALSE, while FindBy compares
        ''' MODIFIED_QUERY with 1 or 0.
        ''' </summary>
        Private _modifiedQuery As Boolean = False
        Public Property ModifiedQuery As Boolean 'modified_query, valor de tipo bool
            Get
                Return _modifiedQuery
            End Get
            Set(value As Boolean)
                _modifiedQuery = value
            End Set
        End Property

        ''' <summary>
        ''' Colección de detalles del filtro.
        ''' </summary>
        Public Property FilterCollection As List(Of CLS_TemplateFilters_Detail)
#End Region

        ''' <summary>
        ''' Método constructor vacío para la clase de configuracion de filtros.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Método constructor que recibe como parámetro el identificador del filtro.
        ''' </summary>
        ''' <param name="filterid">Identificador del filtro</param>
        Sub New(filterid As Integer)
            ' Loading runs in the constructor, so New CLS_TemplateFilters(id) performs a header
            ' query and, when a header exists, a detail query, and it throws on any failure. An id
            ' with no header only writes a console message and keeps the defaults.
            LoadFilterbyId(filterid)
        End Sub

#Region "Métodos"

        ''' <summary>
        ''' Inserta una nueva confgiguracion de filtro en la tabla CFG_TemplateFilters y CFG_TemplateFitlers_Detail
        ''' </summary>
        ''' <returns>Valor entero que representa el identificador insertado</returns>
        Public Function Insert() As Integer
            ' Stays 0 whenever a precondition fails, because those branches only write to the
            ' console and do not throw.
            Dim ID As Integer
            Dim Consulta As String
            Dim dtResultado As DataTable
            Try
                ' Runs only with a configuration whose system connection string is not blank;
                ' otherwise nothing is written and 0 is returned.
                If ([GLOBAL].CONFIG IsNot Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim() = String.Empty) Then
                    ' The text passed to ExecuteDatatable; the first row it returns must hold
                    ' FILTER_ID and TEMPLATE_ID columns.
                    Consulta = "ObtieneSecuenciaCFG_TemplateFilters"
                    dtResultado = SqlHelper.ExecuteDatatable(Consulta, [GLOBAL].CONFIG.SystemConnectionString)
                    If (dtResultado IsNot Nothing AndAlso dtResultado.Rows.Count > 0) Then
                        Dim filtro As String = dtResultado.Rows(0)("FILTER_ID").ToString().Trim()
                        Dim templateid As String = dtResultado.Rows(0)("TEMPLATE_ID").ToString().Trim()
                        Dim usuario As String = String.Empty
                        ' LASTUSER gets the current user's initials only when a global user with a
                        ' non-blank login exists; otherwise it is written empty.
                        If (gUsuario IsNot Nothing AndAlso Not gUsuario.Login.Trim() = String.Empty) Then
                            usuario = gUsuario.Iniciales
                        End If
                        ' Both returned values must be non-blank. Only filtro becomes the new
                        ' FILTER_ID; templateid is checked here, but TEMPLATE_ID is taken from
                        ' Me.TemplateId.
                        If (Not filtro.Trim() = String.Empty AndAlso Not templateid.Trim() = String.Empty) Then
                            Consulta = String.Empty
                            ' The statement is built back to front. This first part is only the
                            ' VALUES tuple of the header, and the INSERT INTO prefix is added just
                            ' before execution.
                            Consulta &= "('" & filtro & "', '" & usuario & "', " & Me.TemplateId & ",'"
                            ' Selection and description are cut to 4000 and 1000 characters and
                            ' then escaped, so quotes inside them do not end the literal.
                            Consulta &= Funciones.sqlEscape(Left(Me.FilterSelection, 4000)) & "', '" & Funciones.sqlEscape(Left(Me.FilterDescription, 1000)) & "', "
                            ' ModifiedQuery is written as the literal TRUE or FALSE.
                            Consulta &= IIf(Me.ModifiedQuery, "TRUE", "FALSE") & ")" & Chr(13) & Chr(10)
                            ' Each non-Nothing detail appends its own INSERT after a semicolon,
                            ' reusing the header's FILTER_ID, LASTUSER and TEMPLATE_ID, so header
                            ' and details share one id. Nothing entries are skipped.
                            If (Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0) Then
                                Dim detalle As CLS_TemplateFilters_Detail
                                For Each d As CLS_TemplateFilters_Detail In Me.FilterCollection
                                    If (Not d Is Nothing) Then
                                        detalle = d
                                        ' Text fields go through Funciones.sqlEscape, Ask and
                                        ' Obligatorio become TRUE or FALSE, and
                                        ' EnvironmentVariable and FieldHelpId are written unquoted
                                        ' as numbers.
                                        Consulta &= ";" & Chr(13) & Chr(10) & "INSERT INTO CFG_TemplateFilters_Detail (FILTER_ID, LASTUSER, TEMPLATE_ID, VARIABLE_NAME, CONCATENA, FIELD_DESCRIPTION, FIELD_NAME, FIELD_BOOKTYPE, SECTION_TYPE, OPERATOR, DEFVALUE, ASK, ENVIRONMENT_VARIABLE, FIELD_HELP_ID, OBLIGATORIO) VALUES " &
                                            "('" & filtro & "', '" & usuario & "', " & Me.TemplateId & ", '" & Funciones.sqlEscape(detalle.VariableName) & "', '" & Funciones.sqlEscape(detalle.Concatena) &
                                            "', '" & Funciones.sqlEscape(detalle.FieldDescription) & "', '" & Funciones.sqlEscape(detalle.FieldName) & "', '" & Funciones.sqlEscape(detalle.FieldBookType) & "', '" &
                                            Funciones.sqlEscape(detalle.SectionType) & "', '" & Funciones.sqlEscape(detalle.Operator) & "', '" & Funciones.sqlEscape(detalle.DefValue) & "', " &
                                            IIf(detalle.Ask, "TRUE", "FALSE") & ", " & detalle.EnvironmentVariable & ", " & detalle.FieldHelpId &
                                            ", " & IIf(detalle.Obligatorio, "TRUE", "FALSE") & ")" & Chr(13)
                                        detalle = Nothing
                                    End If
                                Next
                            End If
                            ' The batch ends with SELECT @@IDENTITY, whose value ExecuteScalar
                            ' returns and which is stored in ID.
                            Consulta += ";"
                            Consulta += Chr(13) + Chr(10) + "SELECT @@IDENTITY;" + Chr(13) + Chr(10)
                            ' Prefixing here makes the header INSERT the first statement of the
                            ' batch, ahead of every detail insert, and all of them run in one
                            ' ExecuteScalar call.
                            Consulta = "INSERT INTO CFG_TemplateFilters (FILTER_ID, LASTUSER, TEMPLATE_ID, FILTER_SELECTION, FILTER_DESCRIPTION, MODIFIED_QUERY) VALUES " + Consulta + Chr(13) + Chr(10)
                            ' The scalar result is converted implicitly to the Integer ID.
                            ID = SqlHelper.ExecuteScalar(Consulta, [GLOBAL].CONFIG.SystemConnectionString)
                        Else
                            Console.WriteLine("Credenciales no válidas")
                        End If
                    Else
                        Console.WriteLine("Credenciales no válidas")
                    End If
                Else
                    Console.WriteLine("Conections Incorrectas")
                End If
            Catch ex As Exception
                ' Any failure is logged and rethrown as a new Exception that carries only the
                ' original message.
                Dim errDescription = String.Format("Error: al insertar la configuracion de filtros ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return ID
        End Function

        ''' <summary>
        ''' Actualiza el filtro
        ''' </summary>
        ''' <returns>Número de filtros Actualizados</returns>
        Public Function Update() As Integer
            Dim ID As Integer 'id del elemento afectado
            Dim Consulta As String 'texto de la consulta SQL
            Dim dtResultado As DataTable
            Try

                ' Same precondition as Insert: without a configuration and a non-blank system
                ' connection string, nothing runs and 0 is returned.
                If ([GLOBAL].CONFIG IsNot Nothing AndAlso Not [GLOBAL].CONFIG.SystemConnectionString.Trim() = String.Empty) Then
                    'obtiene el siguiente valor de la secuencia como identificador para insertar en la BBDD
                    Consulta = "ObtieneSecuenciaCFG_TemplateFilters"
                    dtResultado = SqlHelper.ExecuteDatatable(Consulta, [GLOBAL].CONFIG.SystemConnectionString)
                    If (dtResultado IsNot Nothing AndAlso dtResultado.Rows.Count > 0) Then
                        ' filtro is used as BCK_ID of the header backup and templateid as BCK_ID
                        ' of the detail backup; neither replaces the filter's own id.
                        Dim filtro As String = dtResultado.Rows(0)("FILTER_ID").ToString().Trim()
                        Dim templateid As String = dtResultado.Rows(0)("TEMPLATE_ID").ToString().Trim()
                        Dim usuario As String = String.Empty
                        ' LASTUSER gets the current user's initials, or an empty string when no
                        ' user with a login is set.
                        If (gUsuario IsNot Nothing AndAlso Not gUsuario.Login.Trim() = String.Empty) Then
                            usuario = gUsuario.Iniciales
                        End If
                        If (Not filtro.Trim() = String.Empty AndAlso Not templateid.Trim() = String.Empty) Then
                            ' Order matters: the header is copied to CFG_TemplateFilters_Backup
                            ' before the UPDATE below overwrites it, so the backup keeps the old
                            ' values.
                            Consulta = "INSERT INTO CFG_TemplateFilters_Backup (BCK_ID, FILTER_ID, BKP_LASTUSER, TEMPLATE_ID, FILTER_SELECTION, FILTER_DESCRIPTION, MODIFIED_QUERY)" +
                                " SELECT '" + filtro + "', FILTER_ID, LASTUSER, TEMPLATE_ID, FILTER_SELECTION, FILTER_DESCRIPTION, MODIFIED_QUERY FROM" +
                                " CFG_TemplateFilters  WHERE FILTER_ID = " + CStr(System.Math.Abs(FilterId)) + ";" 'Bloque de inserción de Copia de Seguridad
                            ' The header is updated in place by the absolute FilterId, with the
                            ' same 1000/4000 cuts and escaping that Insert uses.
                            Consulta &= "UPDATE CFG_TemplateFilters SET LASTUSER = '" & usuario & "', FILTER_DESCRIPTION = '" & Funciones.sqlEscape(Left(Me.FilterDescription, 1000)) & "'," &
                                " TEMPLATE_ID = " & CStr(Me.TemplateId) & ", FILTER_SELECTION = '" & Funciones.sqlEscape(Left(Me.FilterSelection, 4000)) & "', MODIFIED_QUERY = " &
                                IIf(Me.ModifiedQuery, "TRUE", "FALSE") & " WHERE FILTER_ID = " & Math.Abs(FilterId) & ";" & Chr(13) & Chr(10) & Chr(13) 'Bloque de Actualización de la Configuracion del Filtro
                            ' Details are copied to the backup before they are deleted and then
                            ' rewritten from FilterCollection, so the detail set is replaced as a
                            ' whole, not merged.
                            Consulta += "INSERT INTO CFG_TemplateFilters_Detail_Backup (BCK_ID, FILTER_ID, BKP_LASTUSER, TEMPLATE_ID, VARIABLE_NAME, CONCATENA, FIELD_DESCRIPTION, FIELD_NAME, FIELD_BOOKTYPE, " +
                                " SECTION_TYPE, OPERATOR, DEFVALUE, ASK, ENVIRONMENT_VARIABLE, FIELD_HELP_ID, OBLIGATORIO) SELECT '" + templateid + "', FILTER_ID, LASTUSER, " +
                                " TEMPLATE_ID, VARIABLE_NAME, CONCATENA, FIELD_DESCRIPTION, FIELD_NAME, FIELD_BOOKTYPE, SECTION_TYPE, OPERATOR, DEFVALUE, ASK, ENVIRONMENT_VARIABLE, " +
                                " FIELD_HELP_ID, OBLIGATORIO FROM CFG_TemplateFilters_Detail WHERE FILTER_ID = " + CStr(Math.Abs(FilterId)) + ";" 'Inserta en la copia de seguridad de los detalles de Filtro
                            ' Because the delete always runs, a Nothing or empty FilterCollection
                            ' leaves the filter with no detail rows.
                            Consulta &= "DELETE FROM CFG_TemplateFilters_Detail WHERE FILTER_ID = " & CStr(Math.Abs(FilterId)) & ";" & Chr(13) & Chr(10)
                            If (Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0) Then
                                Dim detalle As CLS_TemplateFilters_Detail
                                For Each d As CLS_TemplateFilters_Detail In Me.FilterCollection
                                    If (Not d Is Nothing) Then
                                        detalle = d
                                        ' Each detail is written with the absolute FilterId, not a
                                        ' new sequence value, so it stays attached to the updated
                                        ' header.
                                        Consulta &= "INSERT INTO CFG_TemplateFilters_Detail (FILTER_ID, LASTUSER, TEMPLATE_ID, VARIABLE_NAME, CONCATENA, FIELD_DESCRIPTION, FIELD_NAME, FIELD_BOOKTYPE, SECTION_TYPE, OPERATOR, DEFVALUE, ASK, ENVIRONMENT_VARIABLE, FIELD_HELP_ID, OBLIGATORIO) VALUES " &
                                            "(" & CStr(System.Math.Abs(FilterId)) & ", '" & usuario & "', " & CStr(Me.TemplateId) & ", '" &
                                            Funciones.sqlEscape(detalle.VariableName) & "', '" &
                                            Funciones.sqlEscape(detalle.Concatena) & "', '" &
                                            Funciones.sqlEscape(detalle.FieldDescription) & "', '" &
                                            Funciones.sqlEscape(detalle.FieldName) & "', '" &
                                            Funciones.sqlEscape(detalle.FieldBookType) & "', '" &
                                            Funciones.sqlEscape(detalle.SectionType) & "', '" &
                                            Funciones.sqlEscape(detalle.Operator) & "', '" &
                                            Funciones.sqlEscape(detalle.DefValue) & "', " &
                                            IIf(detalle.Ask, "TRUE", "FALSE") & ", " &
                                            detalle.EnvironmentVariable & ", " &
                                            detalle.FieldHelpId & "," &
                                            IIf(detalle.Obligatorio, "TRUE", "FALSE") & ");" & Chr(13)
                                        detalle = Nothing
                                    End If
                                Next
                            End If
                            'Ejecuta la consulta y obtiene el resultado (1=OK ; 0=KO)
                            Consulta += Chr(13) + Chr(10) + "SELECT @@ROWCOUNT;" + Chr(13) + Chr(10)
                            ' @@ROWCOUNT reports the statement just before it: the last detail
                            ' insert, or the detail delete when no details are written.
                            ID = SqlHelper.ExecuteScalar(Consulta, [GLOBAL].CONFIG.SystemConnectionString)
                        Else
                            Console.WriteLine("Credenciales no válidas")
                        End If
                    Else
                        Console.WriteLine("Credenciales no válidas")
                    End If
                Else
                    Console.WriteLine("Conections Incorrectas")
                End If
            Catch ex As Exception
                ' Logged and rethrown as a new Exception that carries only the original message.
                Dim errDescription = String.Format("Error: al actualizar la configuracion de filtros ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return ID
        End Function


        ''' <summary>
        ''' Fills this instance from the header row, then from the detail rows. GetFilterEnc and
        ''' GetFilterCollection already wrap their own errors, and this method logs them and
        ''' rethrows them unchanged.
        ''' </summary>
        Private Sub LoadFilterbyId(filter_id As Integer)
            Try
                Dim dtbFilters As DataTable = GetFilterEnc(filter_id)
                If (dtbFilters IsNot Nothing AndAlso dtbFilters.Rows.Count > 0) Then
                    ' Assigned only when not null, so a null id or template keeps the current
                    ' values; both are converted implicitly to Integer.
                    If (Not IsDBNull(dtbFilters.Rows(0)("FILTER_ID"))) Then Me.FilterId = dtbFilters.Rows(0)("FILTER_ID")
                    If (Not IsDBNull(dtbFilters.Rows(0)("TEMPLATE_ID"))) Then Me.TemplateId = dtbFilters.Rows(0)("TEMPLATE_ID")
                    Me.FilterSelection = dtbFilters.Rows(0)("FILTER_SELECTION").ToString().Trim()
                    Me.FilterDescription = dtbFilters.Rows(0)("FILTER_DESCRIPTION").ToString().Trim()
                    If (Not IsDBNull(dtbFilters.Rows(0)("MODIFIED_QUERY"))) Then
                        ' MODIFIED_QUERY may come back as a Boolean column or as a number. A
                        ' Boolean is converted directly; a number sets True only when above 0, so
                        ' 1 gives True and 0 leaves the current value, False on a new object.
                        If (GetType(Boolean).Equals(dtbFilters.Columns("MODIFIED_QUERY").DataType)) Then
                            Me.ModifiedQuery = CBool(dtbFilters.Rows(0)("MODIFIED_QUERY"))
                        Else
                            If (IsNumeric(dtbFilters.Rows(0)("MODIFIED_QUERY")) AndAlso CInt(dtbFilters.Rows(0)("MODIFIED_QUERY")) > 0) Then
                                Me.ModifiedQuery = True
                            End If
                        End If
                    End If
                    ' Uses the requested filter_id rather than the one read from the row.
                    ' GetFilterCollection returns Nothing when there are no details, so
                    ' FilterCollection can be Nothing after loading.
                    Me.FilterCollection = GetFilterCollection(filter_id)
                Else
                    ' A missing filter is not an error here: the object keeps its defaults and the
                    ' constructor returns normally.
                    Console.WriteLine("No hay ningún filtro con el identificador especificado")
                End If
            Catch ex As Exception
                Console.WriteLine("Error al cargar el filtro especificado('" + ex.TargetSite.Name + "'): " + ex.Message)
                ' Throw without an argument rethrows the original exception with its stack trace
                ' intact.
                Throw
            End Try
        End Sub

#End Region


#Region "Métodos estáticos"

        ''' <summary>
        ''' Header rows of one filter, with the table resolved by book name through the one-argument
        ''' GetHeaderTableName. Any failure is rethrown with the header message.
        ''' </summary>
        Public Shared Function GetFilterEnc(filter_id As Integer) As DataTable
            Dim dtbFilter As DataTable = Nothing
            Try

                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                ' filter_id is an Integer, so the text spliced into the WHERE clause is always a
                ' number.
                Dim strQuery = "SELECT * FROM " & encHeaderTablename & " WHERE FILTER_ID = " & CStr(filter_id) & " "
                ' EJECUTA LA CONSULTA Y TOMA EL RESULTADO EN UN DATATABLE
                dtbFilter = SqlHelper.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)

            Catch ex As Exception
                Dim errDescription = String.Format("Error: al obtener la cabecera de configuracion de filtros ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return dtbFilter
        End Function

        ''' <summary>
        ''' Detail rows of one filter ordered by ID. A blank detail table name raises an exception,
        ''' which the catch below wraps with the detail message.
        ''' </summary>
        Public Shared Function GetFilterDetail(filter_id As Integer) As DataTable
            Dim dtbFitlerDetail As DataTable = Nothing
            Try
                Dim encDetailTablename As String = Functions.GetDetailTableName(bookName)
                If (Not encDetailTablename.Trim() = String.Empty) Then
                    Dim strQuery = "SELECT * FROM " & encDetailTablename & " WHERE FILTER_ID = " & CStr(filter_id) & " ORDER BY ID"
                    ' EJECUTA LA CONSULTA Y TOMA EL RESULTADO EN UN DATATABLE
                    dtbFitlerDetail = SqlHelper.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
                Else
                    Throw New Exception("La tabla no está encriptada")
                End If

            Catch ex As Exception
                Dim errDescription = String.Format("Error: al obtener el detalle de configuracion de los filtros ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return dtbFitlerDetail
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the filter has no detail rows, so callers such
        ''' as LoadFilterbyId must allow for that.
        ''' </summary>
        Public Shared Function GetFilterCollection(filter_id As Integer) As List(Of CLS_TemplateFilters_Detail)
            Dim lstFiterDetail As List(Of CLS_TemplateFilters_Detail) = Nothing
            Try
                Dim dtbFitlerDetail As DataTable = GetFilterDetail(filter_id)
                If (dtbFitlerDetail IsNot Nothing AndAlso dtbFitlerDetail.Rows.Count > 0) Then
                    lstFiterDetail = New List(Of CLS_TemplateFilters_Detail)()
                    Dim fd As CLS_TemplateFilters_Detail
                    For Each drw As DataRow In dtbFitlerDetail.Rows
                        fd = New CLS_TemplateFilters_Detail()
                        ' A null ID, ASK, OBLIGATORIO, ENVIRONMENT_VARIABLE or FIELD_HELP_ID
                        ' leaves the detail's default. Text columns are trimmed, and a null text
                        ' becomes an empty string.
                        If (Not IsDBNull(drw("ID"))) Then
                            fd.Id = drw("ID")
                        End If
                        fd.VariableName = drw("VARIABLE_NAME").ToString().Trim()
                        fd.Concatena = drw("CONCATENA").ToString().Trim()
                        fd.FieldDescription = drw("FIELD_DESCRIPTION").ToString().Trim()
                        fd.FieldName = drw("FIELD_NAME").ToString().Trim()
                        fd.FieldBookType = drw("FIELD_BOOKTYPE").ToString().Trim()
                        fd.SectionType = drw("SECTION_TYPE").ToString().Trim()
                        fd.Operator = drw("OPERATOR").ToString().Trim()
                        fd.DefValue = drw("DEFVALUE").ToString().Trim()
                        If (Not IsDBNull(drw("ASK"))) Then
                            ' ASK and OBLIGATORIO are assigned without an explicit conversion, so
                            ' the column values must convert implicitly to the property types.
                            fd.Ask = drw("ASK")
                        End If
                        If (Not IsDBNull(drw("OBLIGATORIO"))) Then
                            fd.Obligatorio = drw("OBLIGATORIO")
                        End If
                        If (Not IsDBNull(drw("ENVIRONMENT_VARIABLE"))) Then

                            fd.EnvironmentVariable = CInt(drw("ENVIRONMENT_VARIABLE"))
                        End If

                        If (Not IsDBNull(drw("FIELD_HELP_ID"))) Then

                            fd.FieldHelpId = CInt(drw("FIELD_HELP_ID"))
                        End If

                        lstFiterDetail.Add(fd)
                    Next
                End If

            Catch ex As Exception
                Dim errDescription = String.Format("Error: al obtener la colección de detalles de filtros ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return lstFiterDetail
        End Function

        ''' <summary>
        ''' Builds one "field operator value" condition; if any of the four parts is blank, the
        ''' result is an empty string. The upper-cased VarName chooses the form: AÑADIR or EDITORIAL
        ''' quote and escape the value, SQL quotes it only when it is a date, and anything else
        ''' appends it raw.
        ''' </summary>
        Private Shared Function SimpleConcatenate(VarName As String, FieldDesc As String, Operator1 As String, DefVal As String) As String
            Dim FilterLine As String = String.Empty
            Dim Result As String = String.Empty
            Try
                If (VarName.Trim() <> String.Empty AndAlso FieldDesc.Trim() <> String.Empty AndAlso Operator1.Trim() <> String.Empty AndAlso DefVal.Trim() <> String.Empty) Then
                    Dim strDefVal As String

                    strDefVal = VarName.ToString().Trim.ToUpper()
                    Select Case strDefVal
                        Case "AÑADIR", "EDITORIAL"
                            ' No space is written between operator and quote. FieldDesc Title with
                            ' operator = and value abc gives Title ='abc', and with LIKE it gives
                            ' Title LIKE '%abc%'.
                            FilterLine = FilterLine & (FieldDesc.ToString().Trim & " " & IIf(Operator1.ToString().Trim = "LIKE", "LIKE '%", Operator1.ToString().Trim & "'") &
                                Funciones.sqlEscape(DefVal.ToString().Trim) & IIf(Operator1.ToString().Trim = "LIKE", "%'", "'"))
                        Case "SQL"
                            If (IsDate(DefVal.Trim())) Then
                                ' A value that does not parse as a date leaves FilterLine empty,
                                ' so the condition is dropped entirely.
                                FilterLine = FilterLine + FieldDesc.ToString().Trim + " " + Operator1.ToString().Trim + " '" + DefVal.ToString().Trim + "'"
                            End If
                        Case Else
                            ' The value is unquoted, for numbers or expressions; Amount, > and 10
                            ' give Amount > 10.
                            FilterLine = FilterLine + FieldDesc.ToString().Trim + " " + Operator1.ToString().Trim + " " + DefVal.ToString().Trim
                    End Select
                End If
                Result = FilterLine
            Catch ex As Exception
                Dim errDescription = String.Format("Error: al utilizar un filtro simple en el proceso de generación del libro de imputaciones ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Joins the conditions of several detail lines into one bracketed text with a leading
        ''' space, such as " (A = 'x' AND B &gt; 5)". FieldBookType chooses the form and FieldName
        ''' is the column. A Nothing or empty array gives an empty string.
        ''' </summary>
        Friend Shared Function SimpleConcatenate(Filter() As CLS_TemplateFilters_Detail) As String
            Dim fd As CLS_TemplateFilters_Detail = Nothing
            Dim FilterLine As String = String.Empty
            Dim FilterText As String = String.Empty
            Try
                If (Not Filter Is Nothing AndAlso Filter.Length > 0) Then
                    For Each fd In Filter
                        FilterLine = String.Empty
                        If Not fd Is Nothing Then
                            ' A line with a blank FieldName, FieldBookType, Operator or DefValue
                            ' contributes nothing, and it also has no effect on the joining.
                            If (fd.FieldName.Trim() <> String.Empty AndAlso fd.FieldBookType.Trim() <> String.Empty AndAlso fd.Operator.Trim() <> String.Empty AndAlso fd.DefValue.Trim() <> String.Empty) Then
                                ' Only this test upper-cases FieldBookType; the Operator = "LIKE"
                                ' and FieldBookType = "SQL" tests below compare the text exactly.
                                If (fd.FieldBookType.Trim().ToUpper() = "AÑADIR" OrElse fd.FieldBookType.Trim().ToUpper() = "EDITORIAL") Then
                                    If (fd.Operator = "LIKE") Then
                                        ' The escaped value is wrapped in %...%, so FieldName Name
                                        ' with DefValue ab gives Name LIKE '%ab%'.
                                        FilterLine = FilterLine + fd.FieldName + " LIKE '%" + Funciones.sqlEscape(fd.DefValue) + "%'"
                                    Else
                                        FilterLine = FilterLine + fd.FieldName + " " + fd.Operator + " '" + Funciones.sqlEscape(fd.DefValue) + "'"
                                    End If
                                ElseIf (fd.FieldBookType = "SQL") Then
                                    If (IsDate(fd.DefValue)) Then
                                        ' Date values are quoted but not escaped; a non-date
                                        ' leaves the line empty, so it is skipped.
                                        FilterLine = FilterLine + fd.FieldName + " " + fd.Operator + " '" + fd.DefValue + "'"
                                    End If
                                Else
                                    ' Unquoted form: Qty, >= and 3 give Qty >= 3.
                                    FilterLine = FilterLine + fd.FieldName + " " + fd.Operator + " " + fd.DefValue
                                End If
                            End If
                            'Añade lo anterior y el concatena
                            If (FilterLine.Trim <> String.Empty) Then
                                If (FilterText.Trim = String.Empty) Then
                                    FilterText += FilterLine
                                Else
                                    ' The joiner comes from the current line's Concatena, and the
                                    ' first line's is never used; anything other than OR, in any
                                    ' case, joins with AND. Lines A, B (OR), C (AND) give A OR B
                                    ' AND C, which SQL reads as A OR (B AND C), because AND binds
                                    ' tighter than OR.
                                    If (fd.Concatena.Trim.ToUpper = "OR") Then
                                        FilterText += " OR " + FilterLine
                                    Else
                                        FilterText += " AND " + FilterLine
                                    End If
                                End If
                            End If
                        End If
                    Next

                    If (FilterText.Trim() <> String.Empty) Then
                        ' The brackets keep the joined conditions together when a caller appends
                        ' the text after other criteria.
                        FilterText = " (" + FilterText + ")"
                    End If
                End If

            Catch ex As Exception
                Dim errDescription = String.Format("Error: al utilizar un filtro simple con concatenación el proceso de generación del libro de imputaciones ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return FilterText
        End Function

        ''' <summary>
        ''' True when the scalar returned for the query converts to a number above 0. The query
        ''' needs TEMPLATE_ID to match and either GLOBAL true or area_id equal to the same
        ''' TemplateId; a book with no table gives False without querying. This reader uses
        ''' CONFIG.CONN_STRING_BOOK, where the others use SystemConnectionString.
        ''' </summary>
        Public Shared Function FilterisValidforTemplate(FilterId As Integer, TemplateId As Integer) As Boolean
            Dim Resultado As Boolean = False
            Try
                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                If Not String.IsNullOrEmpty(encHeaderTablename) Then
                    Dim strQuery As String = "SELECT * FROM " + encHeaderTablename + " WHERE TEMPLATE_ID = " + CStr(TemplateId) + "  AND (GLOBAL=TRUE OR area_id = " + CStr(TemplateId) + ") AND FILTER_ID ='" & CStr(FilterId) & "'"
                    ' EJECUTA LA CONSULTA Y OBTIENE EL RESULTADO (1=OK ; 0=KO)
                    Dim int_results As Integer = SqlHelper.ExecuteScalar(strQuery, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If int_results > 0 Then
                        Resultado = True
                    End If
                End If
            Catch ex As Exception
                Dim errDescription = String.Format("Error: al comprobar la validez del filtro para la plantilla ({0})", ex.Message)
                Console.WriteLine(errDescription)
                Throw New Exception(errDescription)
            End Try
            Return Resultado
        End Function

        ''' <summary>
        ''' Busca los filtros que coinciden con los valores informados en la cabecera recibida.
        ''' </summary>
        ''' <param name="FilterCfg">Cabecera con los criterios de búsqueda.</param>
        ''' <returns>Lista de objetos template filters</returns>
        Public Shared Function FindBy(ByVal FilterCfg As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            ' Returns Nothing, not an empty list, when no header row matches.
            Dim lstFilters As List(Of CLS_TemplateFilters) = Nothing
            Dim CnfgFilter As CLS_TemplateFilters
            Dim slcFilter As CLS_TemplateFilters
            Dim strSelected As String = String.Empty
            Dim dtbFilters As DataTable
            Try

                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                ' A Nothing FilterCfg throws, and the catch below logs it and rethrows it.
                If (Not FilterCfg Is Nothing) Then

                    ' NOMBRE DE TABLA VALIDO
                    If (encHeaderTablename IsNot Nothing AndAlso encHeaderTablename.Trim() <> String.Empty) Then

                        'Crea una cabecera con datos nulos por defecto
                        slcFilter = New CLS_TemplateFilters()
                        CnfgFilter = FilterCfg

                        'SOLO SI SON DISTINTOS LAS DESCRIPCIONES DE LOS FILTROS RECIBIDOS como parámetro en la cabecera del método
                        If (CnfgFilter.FilterDescription.Trim.ToUpper() <> slcFilter.FilterDescription.Trim.ToUpper()) Then
                            ' A criterion counts only when it differs from a fresh object's
                            ' default (empty texts, 0 ids, False), and criteria are joined with
                            ' OR. Description X with TemplateId 4 gives WHERE 1=1 AND (
                            ' FILTER_DESCRIPTION = 'X' OR TEMPLATE_ID = 4).
                            If (strSelected.Trim = String.Empty) Then
                                strSelected = strSelected + "AND ( FILTER_DESCRIPTION = '" + Funciones.sqlEscape(CnfgFilter.FilterDescription) + "'"
                            Else
                                strSelected = strSelected + " OR FILTER_DESCRIPTION = '" + Funciones.sqlEscape(CnfgFilter.FilterDescription) + "'"
                            End If
                        End If
                        'La condición en el Where se mantiene si es un filtro diferente
                        If (CnfgFilter.FilterId <> slcFilter.FilterId) Then
                            ' FilterId 0 equals the default, so filter 0 can never be searched by
                            ' id.
                            If strSelected.Trim = String.Empty Then
                                'se rellena el criterio para la sentencia SQL
                                strSelected = strSelected + " AND (FILTER_ID = " & CStr(CnfgFilter.FilterId)
                            Else
                                'sI EL SELECT YA TIENE DATOS: concatena los filtros
                                strSelected = strSelected + " OR FILTER_ID = " & CStr(CnfgFilter.FilterId)
                            End If
                        End If

                        If (CnfgFilter.FilterSelection.Trim.ToUpper() <> slcFilter.FilterSelection.Trim.ToUpper()) Then
                            If (strSelected.Trim = String.Empty) Then
                                ' Descriptions and selections compare trimmed and upper-cased with
                                ' the defaults, so whitespace-only values count as not set.
                                strSelected = strSelected + "AND ( FILTER_SELECTION = '" + Funciones.sqlEscape(CnfgFilter.FilterSelection) + "'"
                            Else
                                strSelected = strSelected + " OR FILTER_SELECTION = '" + Funciones.sqlEscape(CnfgFilter.FilterSelection) + "'"
                            End If
                        End If

                        ' Only True can be searched, because False is the default; True adds
                        ' MODIFIED_QUERY = 1.
                        If (CnfgFilter.ModifiedQuery <> slcFilter.ModifiedQuery) Then
                            If (strSelected.Trim = String.Empty) Then
                                strSelected &= "AND ( MODIFIED_QUERY = " & IIf(CnfgFilter.ModifiedQuery, 1, 0)
                            Else
                                strSelected &= " OR MODIFIED_QUERY = " & IIf(CnfgFilter.ModifiedQuery, 1, 0)
                            End If
                        End If

                        If (CnfgFilter.TemplateId <> slcFilter.TemplateId) Then
                            If (strSelected.Trim = String.Empty) Then
                                strSelected = strSelected + "AND ( TEMPLATE_ID = " + CStr(CnfgFilter.TemplateId)
                            Else
                                strSelected = strSelected + " OR TEMPLATE_ID = " + CStr(CnfgFilter.TemplateId)
                            End If
                        End If

                        CnfgFilter = Nothing 'libera la variable

                        ' With no criterion set, 1=2 makes the query match nothing, so an
                        ' all-default FilterCfg returns Nothing.
                        If (strSelected.Trim() <> String.Empty) Then
                            strSelected = strSelected + ")"
                        Else
                            strSelected = " AND ( 1=2 )"
                        End If

                        'Contruye la instrucción para ejecutar y la ejecuta 
                        Dim strSQL = "SELECT * FROM " + encHeaderTablename + " WHERE 1=1 " + strSelected
                        dtbFilters = SqlHelper.ExecuteDatatable(strSQL, [GLOBAL].CONFIG.SystemConnectionString)
                        If (Not dtbFilters Is Nothing AndAlso dtbFilters.Rows.Count > 0) Then

                            lstFilters = New List(Of CLS_TemplateFilters)()
                            For Each drw As DataRow In dtbFilters.Rows
                                'Agrega a la colección el filtro correcto
                                If Not IsDBNull(drw("FILTER_ID")) Then
                                    ' Each match is reloaded through the id constructor, which
                                    ' costs a header query and a detail query per row and brings
                                    ' the detail lines with it.
                                    lstFilters.Add(New CLS_TemplateFilters(CInt(drw("FILTER_ID"))))
                                End If
                            Next
                        End If
                    Else
                        Throw New Exception("La tabla no está encriptada")
                    End If
                Else
                    Throw New Exception("La configuración no es válida o se encuentra vacía")
                End If

            Catch ex As Exception
                Console.WriteLine("Error al buscar los filtros (Método:FindBy) : " + ex.Message)
                ' Throw ex rethrows the same exception object, with its stack trace now starting
                ' here.
                Throw ex
            End Try
            Return lstFilters
        End Function

        ''' <summary>
        ''' Header rows of one template ordered by description; Nothing when the book has no table.
        ''' </summary>
        Public Shared Function GetSimpleHelpByTemplate(TemplateId As Integer) As DataTable
            Dim dtbResultados As DataTable = Nothing
            Try
                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                Dim StrWhere As Boolean = (encHeaderTablename IsNot Nothing AndAlso encHeaderTablename.Trim() <> String.Empty)
                If StrWhere Then
                    Dim strQuery As String = "SELECT * FROM " + encHeaderTablename + " WHERE TEMPLATE_ID = " + CStr(TemplateId) +
                        " OR TEMPLATE_ID = " & CStr(TemplateId) + " ORDER BY FILTER_DESCRIPTION"
                    dtbResultados = SqlHelper.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
                End If
            Catch ex As Exception
                Console.WriteLine("Error al buscar los filtros (Método:GetSimpleHelpByTemplate) : " + ex.Message)
                ' Throw ex rethrows the same exception object, with its stack trace starting here.
                Throw ex
            End Try
            Return dtbResultados
        End Function

        ''' <summary>
        ''' Every header row, read through SQLDisconectedSchema.ExecuteDatatable instead of
        ''' SqlHelper; Nothing when the book has no table.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim dtbResultados As DataTable = Nothing
            Try
                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                If Not String.IsNullOrEmpty(encHeaderTablename) Then
                    Dim strQuery As String = String.Format("SELECT * FROM {0}", encHeaderTablename)
                    dtbResultados = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al buscar los filtros (Método:GetSimpleHelpTable) : {0}", ex.Message))
                Throw ex
            End Try
            Return dtbResultados
        End Function

        ''' <summary>
        ''' Id of the first header whose description matches exactly, or 0 when none matches or the
        ''' book has no table. A Nothing description is searched as an empty string. With several
        ''' matches, no ORDER BY decides which row comes first.
        ''' </summary>
        Public Shared Function GetFilterId(FilterDescription As String) As Integer
            Dim filterId As Integer = 0
            Try
                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                If Not String.IsNullOrEmpty(encHeaderTablename) Then
                    Dim strQuery As String = String.Format("SELECT * FROM {0} WHERE FILTER_DESCRIPTION = '{1}'", encHeaderTablename, Funciones.sqlEscape(If(FilterDescription, String.Empty)))
                    Dim dtbResultados = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
                    If Not dtbResultados Is Nothing AndAlso dtbResultados.Rows.Count > 0 Then
                        ' FILTER_ID is converted implicitly to Integer.
                        filterId = dtbResultados.Rows(0)("FILTER_ID")
                    End If
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al buscar los filtros (Método:GetSimpleHelpTable) : {0}", ex.Message))
                Throw ex
            End Try
            Return filterId
        End Function

        ''' <summary>
        ''' At most one header row (LIMIT 1), or Nothing when the book has no table.
        ''' </summary>
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Dim dtbResultados As DataTable = Nothing
            Try
                Dim encHeaderTablename As String = Functions.GetHeaderTableName(bookName)
                If Not String.IsNullOrEmpty(encHeaderTablename) Then
                    Dim strQuery As String = String.Format("SELECT * FROM {0}  LIMIT 1", encHeaderTablename)
                    dtbResultados = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.SystemConnectionString)
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("Error al buscar los filtros (Método:GetSimpleHelpTable) : {0}", ex.Message))
                Throw ex
            End Try
            Return dtbResultados
        End Function

#End Region


    End Class


End Namespace
