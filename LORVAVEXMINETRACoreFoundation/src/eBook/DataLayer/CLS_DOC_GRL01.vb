Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModFunciones

Namespace eBOOK.DataLayer
''' <summary>
''' Holds one field-configuration record that is read and written through the
''' MINETRA_CORE_CFG_DOCS_GRL01 stored procedures. An instance is filled either by a primary-key
''' lookup or from a DataRow, written back as positional EXEC text, and searched through two shared
''' query-by-example methods. Cve_Doc, Tipo_Sec, Unico, Nombre, DefValue, DisplayFormat,
''' FunctionInParameters, FunctionOutParameters and m_EnvironmentVariable are reached through Me but
''' not declared here, so they come from CLS_BaseTemplateField. Every script builder, CRUD method,
''' loader and search logs its error to the console and rethrows it as a new Exception that carries
''' the message text.
''' </summary>
Public Class CLS_DOC_GRL01
    Inherits CLS_BaseTemplateField
    ''' <summary>
    ''' The parameterless constructor leaves every property at its declared initializer and touches
    ''' no database. FindBy and SimpleHelp_FindBy each build one as their baseline, so changing any
    ''' initializer below also changes which values a search can filter on.
    ''' </summary>
    Public Sub New()
        ' The same two base-class field resets open every constructor, so all three creation paths
        ' start from identical empty default-value and display-format text before anything is
        ' loaded.
        m_DefValue = String.Empty
        m_DisplayFormat = String.Empty
    End Sub
    ''' <summary>
    ''' The argument goes straight to LoadByPK as the Id_Dato01 key. When no row matches, no error
    ''' is raised and the instance keeps its initializers, so an Id_Dato01 still at 0 afterwards is
    ''' the sign that nothing was loaded.
    ''' </summary>
    Public Sub New(ByVal Id_Grl01 As Integer)
        m_DefValue = String.Empty
        m_DisplayFormat = String.Empty
        ' The load runs inside the constructor, so a failed query surfaces as an exception from
        ' New and no instance is returned.
        Call LoadByPK(Id_Grl01)
    End Sub
    ''' <summary>
    ''' FindBy uses this constructor for each result row. A Nothing row makes LoadFromDataRow throw,
    ''' so this path never yields an object built from a null row.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        m_DefValue = String.Empty
        m_DisplayFormat = String.Empty
        Call LoadFromDataRow(Row)
    End Sub
#Region "Propiedades TABLA"
    'Properties Support
    Public Property Id_Dato01 As Integer
    ''' <summary>
    ''' Dato_Gen is free text: it is escaped through sqlEscape inside an N'...' literal in every
    ''' script. On load it is always overwritten with the trimmed column text.
    ''' </summary>
    Public Property Dato_Gen As String = String.Empty
    ''' <summary>
    ''' Single-character flags such as F_Obs default to "0"c. LoadFromDataRow overwrites them only
    ''' when the column text is non-empty, and the scripts quote them as plain '...' literals
    ''' without escaping.
    ''' </summary>
    Public Property F_Obs As Char = "0"c
    ''' <summary>
    ''' C_Dato is an integer criterion, so its default of 0 can never be searched for through
    ''' FindBy.
    ''' </summary>
    Public Property C_Dato As Integer
    Public Property O_Dato As Char = "0"c
    ''' <summary>
    ''' Coord_X and Coord_Y are Int16; CShort on load throws for a stored value outside
    ''' -32768..32767, and that error reaches the caller wrapped.
    ''' </summary>
    Public Property Coord_X As Int16
    Public Property Coord_Y As Int16
    ''' <summary>
    ''' Longitud defaults to 50 and Width to 112. LoadFromDataRow keeps these values when the column
    ''' is DBNull, and FindBy treats exactly these values as "no criterion", so a search for
    ''' Longitud = 50 cannot be expressed.
    ''' </summary>
    Public Property Longitud As Int16 = 50
    Public Property Idx_Tab As Int16
    ''' <summary>
    ''' Width follows the same rule as Longitud: 112 is both the DBNull fallback and the value the
    ''' searches ignore.
    ''' </summary>
    Public Property Width As Int16 = 112
    ''' <summary>
    ''' Nom_Col, Cmp_Padre, Cmp_Filtro and Cmp_Binding are free text. They pass through sqlEscape
    ''' inside N'...' in the scripts and through SqlText in search clauses.
    ''' </summary>
    Public Property Nom_Col As String = String.Empty
    Public Property Cmp_Padre As String = String.Empty
    Public Property Cmp_Filtro As String = String.Empty
    ''' <summary>
    ''' Plantilla is written unquoted as an integer, and its default of 0 is never a search
    ''' criterion.
    ''' </summary>
    Public Property Plantilla As Integer
    Public Property Cmp_Binding As String = String.Empty
    ''' <summary>
    ''' Llave, Oculto and SoloLectura are strings, but they are handled like the flag characters:
    ''' single-quoted without sqlEscape, and loaded only when the column text is non-empty.
    ''' </summary>
    Public Property Llave As String = ""
    ''' <summary>
    ''' Tab_Bng is a bare integer in every script, with the same 0-means-unset rule in the searches.
    ''' </summary>
    Public Property Tab_Bng As Integer
    Public Property Oculto As String = ""
    ''' <summary>
    ''' ActualizaChecka starts as "0". LoadFromDataRow only ever changes it to "True" (the text of
    ''' CStr(True)), and only when the column reads TRUE in any letter case. GetInsertScript sends
    ''' it as a single-quoted argument.
    ''' </summary>
    Public Property ActualizaChecka As String = "0"
    ''' <summary>
    ''' Multiple is another one-character flag. SimpleHelp_FindBy copies it from the result row even
    ''' when the row's text is empty.
    ''' </summary>
    Public Property Multiple As Char = "0"c
    Public Property SoloLectura As String = ""
    ''' <summary>
    ''' CmpBase is a string that defaults to "0". The searches compare it exactly, with no Trim or
    ''' case folding, unlike most other string criteria.
    ''' </summary>
    Public Property CmpBase As String = "0"
    ''' <summary>
    ''' Rel_Def keeps "0"c unless the loaded column has non-empty text. Only its first character
    ''' survives CChar.
    ''' </summary>
    Public Property Rel_Def As Char = "0"c
    ''' <summary>
    ''' Documentacion, ValidacionEsp and FuncionEsp are free text: they are escaped in N'...'
    ''' literals and always overwritten on load.
    ''' </summary>
    Public Property Documentacion As String = String.Empty
    Public Property ValidacionEsp As String = String.Empty
    Public Property FuncionEsp As String = String.Empty
    ''' <summary>
    ''' FuncionAutomatica is single-quoted without sqlEscape in the scripts. On load it is replaced
    ''' only when the column text is non-empty.
    ''' </summary>
    Public Property FuncionAutomatica As String = ""
    ''' <summary>
    ''' HourType and Multilinea are Booleans. Every script and search clause turns them into 1 or 0
    ''' through IIf.
    ''' </summary>
    Public Property HourType As Boolean = False
    Public Property Multilinea As Boolean
    ''' <summary>
    ''' Page_Index is written unquoted. On load it keeps 0 when the column is DBNull.
    ''' </summary>
    Public Property Page_Index As Integer
    ''' <summary>
    ''' Field_is_Email is a Short and is written unquoted into the scripts and the search
    ''' conditions.
    ''' </summary>
    Public Property Field_is_Email As Short
#End Region

#Region "CRUD"
    ''' <summary>
    ''' Genera el script de inserción del registro.
    ''' </summary>
    Protected Friend Overridable Function GetInsertScript() As String
        ' Builds a single EXEC call with positional arguments, so their order must match the
        ' insert procedure's parameter list exactly; adding or moving a property means editing
        ' this list and each GetUpdateScript overload together. Free text goes through sqlEscape
        ' in N'...' literals, flags are single-quoted raw, numbers are bare, and Booleans become 1
        ' or 0. Id_Dato01 is not sent. Insert reaches this method through virtual dispatch, so an
        ' override in a subclass changes what Insert executes.
        Try

            ' Example: with Cve_Doc 7, F_Obs "0"c and C_Dato 3, the text starts EXEC
            ' [MINETRA_CORE_CFG_DOCS_GRL01_INSERT] 7, then N' with the escaped Dato_Gen, then ',
            ' '0', 3, and so on. In this list ActualizaChecka sits between DisplayFormat and
            ' FunctionInParameters.
            Dim sSQL As String = "EXEC [MINETRA_CORE_CFG_DOCS_GRL01_INSERT] " &
            Cve_Doc & ", " &
            "N'" & sqlEscape(Dato_Gen) & "', " &
            "'" & F_Obs & "', " &
            C_Dato & ", " &
            "'" & O_Dato & "', " &
            Coord_X & ", " &
            Coord_Y & ", " &
            "'" & Tipo_Sec & "', " &
            Longitud & ", " &
            Idx_Tab & ", " &
            Width & ", " &
            "N'" & sqlEscape(Nom_Col) & "', " &
            "N'" & sqlEscape(Cmp_Padre) & "', " &
            "N'" & sqlEscape(Cmp_Filtro) & "', " &
            Plantilla & ", " &
            "N'" & sqlEscape(Cmp_Binding) & "', " &
            "'" & Llave & "', " &
            Tab_Bng & ", " &
            "'" & Oculto & "', " &
            "'" & Unico & "', " &
            "'" & Multiple & "', " &
            "'" & SoloLectura & "', " &
            "'" & CmpBase & "', " &
            "'" & Rel_Def & "', " &
            "N'" & sqlEscape(Nombre) & "', " &
            "N'" & sqlEscape(Documentacion) & "', " &
            "N'" & sqlEscape(ValidacionEsp) & "', " &
            "N'" & sqlEscape(FuncionEsp) & "', " &
            "'" & FuncionAutomatica & "', " &
            "N'" & sqlEscape(DefValue) & "', " &
            IIf(HourType, 1, 0) & ", " &
            IIf(Multilinea, 1, 0) & ", " &
            Field_is_Email & ", " &
            Page_Index & ", " &
            m_EnvironmentVariable & ", " &
            "N'" & sqlEscape(DisplayFormat) & "', " &
            "'" & ActualizaChecka & "', " &
            "N'" & sqlEscape(FunctionInParameters) & "', " &
            "N'" & sqlEscape(FunctionOutParameters) & "'"
            ' This method only returns text. Insert(ConnString) is the path that executes it.
            Return sSQL

        Catch ex As Exception
            ' Any exception raised while composing is rethrown as a new Exception that carries
            ' only the message text. The original type and stack trace are not attached as an
            ' inner exception.
            Dim message As String = String.Format("Error al generar el Script de inserción. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' A convenience overload that inserts through CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function Insert() As Integer

        ' Delegates so that building and executing the script happen in one place.
        Return Insert(CONFIG.SystemConnectionString)

    End Function
    ''' <summary>
    ''' Inserta un registro en la base de datos.
    ''' </summary>
    Public Function Insert(ByVal ConnString As String) As Integer

        ' Runs the insert script as a scalar query and converts the first value returned with
        ' CInt. If that value is DBNull, CInt throws, and the error is wrapped like any database
        ' failure.
        Try
            ' Formatting with "{0}" returns the script unchanged. A build error from
            ' GetInsertScript is caught below and wrapped again, so its message appears nested
            ' inside "Error al insertar".
            Dim sSQL As String = String.Format("{0}", GetInsertScript())
            Return CInt(SqlHelper.ExecuteScalar(sSQL, ConnString))

        Catch ex As Exception
            Dim message As String = String.Format("Error al insertar. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the update that is keyed by row. The argument list matches the insert script except
    ''' that ActualizaChecka is not sent and Id_Dato01 comes last to select the row. This is the
    ''' overload that Update(ConnString) executes.
    ''' </summary>
    Public Function GetUpdateScript() As String

        Try
            ' If the instance was never loaded, the trailing Id_Dato01 is 0. In that case which
            ' row the procedure touches is decided solely by that key value.
            Dim sSQL As String = "EXEC [MINETRA_CORE_CFG_DOCS_GRL01_UPDATE] " &
            Cve_Doc & ", " &
            "N'" & sqlEscape(Dato_Gen) & "', " &
            "'" & F_Obs & "', " &
            C_Dato & ", " &
            "'" & O_Dato & "', " &
            Coord_X & ", " &
            Coord_Y & ", " &
            "'" & Tipo_Sec & "', " &
            Longitud & ", " &
            Idx_Tab & ", " &
            Width & ", " &
            "N'" & sqlEscape(Nom_Col) & "', " &
            "N'" & sqlEscape(Cmp_Padre) & "', " &
            "N'" & sqlEscape(Cmp_Filtro) & "', " &
            Plantilla & ", " &
            "N'" & sqlEscape(Cmp_Binding) & "', " &
            "'" & Llave & "', " &
            Tab_Bng & ", " &
            "'" & Oculto & "', " &
            "'" & Unico & "', " &
            "'" & Multiple & "', " &
            "'" & SoloLectura & "', " &
            "'" & CmpBase & "', " &
            "'" & Rel_Def & "', " &
            "N'" & sqlEscape(Nombre) & "', " &
            "N'" & sqlEscape(Documentacion) & "', " &
            "N'" & sqlEscape(ValidacionEsp) & "', " &
            "N'" & sqlEscape(FuncionEsp) & "', " &
            "'" & FuncionAutomatica & "', " &
            "N'" & sqlEscape(DefValue) & "', " &
            IIf(HourType, 1, 0) & ", " &
            IIf(Multilinea, 1, 0) & ", " &
            Field_is_Email & ", " &
            Page_Index & ", " &
            m_EnvironmentVariable & ", " &
            "N'" & sqlEscape(DisplayFormat) & "', " &
            "N'" & sqlEscape(FunctionInParameters) & "', " &
            "N'" & sqlEscape(FunctionOutParameters) & "', " &
            Id_Dato01
            Return sSQL

        Catch ex As Exception
            ' Wrapped the same way as the insert builder: only the message text survives.
            Dim message As String = String.Format("Error al generar el Script de actualización. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Function

    ''' <summary>
    ''' This overload identifies the target by template, section type and field name instead of
    ''' Id_Dato01. The three values replace the trailing key, so the same procedure is called with
    ''' two more arguments than in the parameterless overload.
    ''' </summary>
    Public Function GetUpdateScript(ByVal TemplateId As Integer, ByVal SectionType As String, ByVal FieldName As String) As String

        Try
            ' SectionType and FieldName go through sqlEscape inside N'...' literals, while
            ' TemplateId is concatenated as a bare integer.
            Dim sSQL As String = "EXEC [MINETRA_CORE_CFG_DOCS_GRL01_UPDATE] " &
            Cve_Doc & ", " &
            "N'" & sqlEscape(Dato_Gen) & "', " &
            "'" & F_Obs & "', " &
            C_Dato & ", " &
            "'" & O_Dato & "', " &
            Coord_X & ", " &
            Coord_Y & ", " &
            "'" & Tipo_Sec & "', " &
            Longitud & ", " &
            Idx_Tab & ", " &
            Width & ", " &
            "N'" & sqlEscape(Nom_Col) & "', " &
            "N'" & sqlEscape(Cmp_Padre) & "', " &
            "N'" & sqlEscape(Cmp_Filtro) & "', " &
            Plantilla & ", " &
            "N'" & sqlEscape(Cmp_Binding) & "', " &
            "'" & Llave & "', " &
            Tab_Bng & ", " &
            "'" & Oculto & "', " &
            "'" & Unico & "', " &
            "'" & Multiple & "', " &
            "'" & SoloLectura & "', " &
            "'" & CmpBase & "', " &
            "'" & Rel_Def & "', " &
            "N'" & sqlEscape(Nombre) & "', " &
            "N'" & sqlEscape(Documentacion) & "', " &
            "N'" & sqlEscape(ValidacionEsp) & "', " &
            "N'" & sqlEscape(FuncionEsp) & "', " &
            "'" & FuncionAutomatica & "', " &
            "N'" & sqlEscape(DefValue) & "', " &
            IIf(HourType, 1, 0) & ", " &
            IIf(Multilinea, 1, 0) & ", " &
            Field_is_Email & ", " &
            Page_Index & ", " &
            m_EnvironmentVariable & ", " &
            "N'" & sqlEscape(DisplayFormat) & "', " &
            "N'" & sqlEscape(FunctionInParameters) & "', " &
            "N'" & sqlEscape(FunctionOutParameters) & "', " &
            TemplateId & ", " &
            "N'" & sqlEscape(SectionType) & "', " &
            "N'" & sqlEscape(FieldName) & "'"

            Return sSQL

        Catch ex As Exception
            ' Same wrapping: the caller receives a plain Exception whose message embeds the
            ' original one.
            Dim message As String = String.Format("Error al generar el Script de actualización. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Function

    ''' <summary>
    ''' Produces the same leading fields and the same trailing template, section and field arguments
    ''' as the three-parameter overload.
    ''' </summary>
    Public Function GetUpdateScript(ByVal TemplateId As Integer, ByVal SectionType As String, ByVal FieldName As String, ByVal byCheckaModule As Boolean) As String

        Try
            ' Any field added to the procedure must also be added here in the same position. The
            ' four builders keep separate copies of the list.
            Dim sSQL As String = "EXEC [MINETRA_CORE_CFG_DOCS_GRL01_UPDATE] " &
            Cve_Doc & ", " &
            "N'" & sqlEscape(Dato_Gen) & "', " &
            "'" & F_Obs & "', " &
            C_Dato & ", " &
            "'" & O_Dato & "', " &
            Coord_X & ", " &
            Coord_Y & ", " &
            "'" & Tipo_Sec & "', " &
            Longitud & ", " &
            Idx_Tab & ", " &
            Width & ", " &
            "N'" & sqlEscape(Nom_Col) & "', " &
            "N'" & sqlEscape(Cmp_Padre) & "', " &
            "N'" & sqlEscape(Cmp_Filtro) & "', " &
            Plantilla & ", " &
            "N'" & sqlEscape(Cmp_Binding) & "', " &
            "'" & Llave & "', " &
            Tab_Bng & ", " &
            "'" & Oculto & "', " &
            "'" & Unico & "', " &
            "'" & Multiple & "', " &
            "'" & SoloLectura & "', " &
            "'" & CmpBase & "', " &
            "'" & Rel_Def & "', " &
            "N'" & sqlEscape(Nombre) & "', " &
            "N'" & sqlEscape(Documentacion) & "', " &
            "N'" & sqlEscape(ValidacionEsp) & "', " &
            "N'" & sqlEscape(FuncionEsp) & "', " &
            "'" & FuncionAutomatica & "', " &
            "N'" & sqlEscape(DefValue) & "', " &
            IIf(HourType, 1, 0) & ", " &
            IIf(Multilinea, 1, 0) & ", " &
            Field_is_Email & ", " &
            Page_Index & ", " &
            m_EnvironmentVariable & ", " &
            "N'" & sqlEscape(DisplayFormat) & "', " &
            "N'" & sqlEscape(FunctionInParameters) & "', " &
            "N'" & sqlEscape(FunctionOutParameters) & "', " &
            TemplateId & ", " &
            "N'" & sqlEscape(SectionType) & "', " &
            "N'" & sqlEscape(FieldName) & "'"

            Return sSQL

        Catch ex As Exception
            ' The error is logged, then rethrown as a new Exception carrying the text.
            Dim message As String = String.Format("Error al generar el Script de actualización. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Function


    ''' <summary>
    ''' Actualiza un registro en la base de datos.
    ''' </summary>
    Public Function Update() As Integer

        ' A convenience overload that updates through CONFIG.SystemConnectionString.
        Return Update(CONFIG.SystemConnectionString)

    End Function
    ''' <summary>
    ''' Actualiza un registro en la base de datos.
    ''' </summary>
    Public Function Update(ByVal ConnString As String) As Integer

        Try
            ' Appending "; select @@rowcount" adds a final one-value result holding the count SQL
            ' Server reports after the EXEC. When that is the first result the batch yields,
            ' Update returns it: for example 1 when a row matched Id_Dato01, and 0 when none did.
            Dim sSQL As String = GetUpdateScript() & " ; select @@rowcount "
            ' CInt converts the scalar. The caller can compare the result with 0 to detect that no
            ' row was updated.
            Return CInt(SqlHelper.ExecuteScalar(sSQL, ConnString))

        Catch ex As Exception
            ' Errors from building the script arrive already wrapped once and are wrapped again
            ' here.
            Dim message As String = String.Format("Error al actualizar. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try

    End Function

    ''' <summary>
    ''' Deletes by Id_Dato01 only and always uses the system connection; unlike Insert and Update,
    ''' there is no overload that takes a connection string. The procedure name is sent without
    ''' EXEC, which SQL Server accepts because the call is the first statement of the batch.
    ''' </summary>
    Public Function Delete() As Integer

        Try


            ' The key is an integer, so no quoting is needed: key 42 yields
            ' [MINETRA_CORE_CFG_DOCS_GRL01_DELETE] 42.
            Dim sSQL As String = String.Format("[MINETRA_CORE_CFG_DOCS_GRL01_DELETE] {0}", Id_Dato01)
            ' Returns CInt of the first value the delete procedure yields. The meaning of that
            ' number is set by the procedure.
            Return CInt(SqlHelper.ExecuteScalar(sSQL, CONFIG.SystemConnectionString))


        Catch ex As Exception
            Dim message As String = String.Format("Error al eliminar. Err:{0}", ex.Message)
            System.Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    Private Sub LoadByPK(ByVal _Id_Dato01 As Integer)

        Try
            ' The key is concatenated as a bare integer, so key 42 gives "
            ' MINETRA_CORE_CFG_DOCS_GRL01_BY_PK 42". This works because a procedure name is
            ' accepted without EXEC as the first statement of a batch.
            Dim sql As String = "  MINETRA_CORE_CFG_DOCS_GRL01_BY_PK " & _Id_Dato01
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
            ' Only the first row is used. A table that is Nothing or empty leaves every property
            ' at its initializer and raises no error.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                LoadFromDataRow(dt.Rows(0))
            End If

        Catch ex As Exception
            ' A failure inside LoadFromDataRow arrives here already wrapped, so its message ends
            ' up nested twice.
            Dim msg As String = (String.Format("Error al generar la propiedad LoadFromDataRow. Err: {0}", ex.Message))
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Copies one DataRow into the properties. Every column named here must exist in the row, or
    ''' the indexer throws and the whole load fails. Numeric and Boolean columns are skipped on
    ''' DBNull so the initializers survive. Free-text columns are always overwritten with the
    ''' trimmed ToString, which turns DBNull into an empty string. Flag columns are overwritten only
    ''' when their trimmed text is non-empty.
    ''' </summary>
    Private Sub LoadFromDataRow(ByVal Row As DataRow)

        Try

            If (Row IsNot Nothing) Then
                ' The key and Cve_Doc keep 0 when their columns are NULL. A row lacking either
                ' column name makes the indexer throw before anything else is set.
                If (Not IsDBNull(Row("Id_Dato01"))) Then Me.Id_Dato01 = CInt(Row("Id_Dato01"))
                If (Not IsDBNull(Row("Cve_Doc"))) Then Me.Cve_Doc = CInt(Row("Cve_Doc"))
                ' Trim removes padding such as the trailing spaces of fixed-width char columns, so
                ' values compare cleanly later.
                Me.Dato_Gen = Row("Dato_Gen").ToString.Trim
                ' CChar keeps only the first character of the trimmed text, so "AB" becomes "A"c.
                ' Empty text skips the assignment and keeps "0"c.
                If (Row("F_Obs").ToString.Trim() <> String.Empty) Then Me.F_Obs = CChar(Row("F_Obs").ToString.Trim())
                If (Not IsDBNull(Row("C_Dato"))) Then Me.C_Dato = CInt(Row("C_Dato"))
                If (Row("O_Dato").ToString.Trim() <> String.Empty) Then Me.O_Dato = CChar(Row("O_Dato").ToString.Trim())
                ' CShort narrows the database value. A NULL keeps the Int16 default of 0.
                If (Not IsDBNull(Row("Coord_X"))) Then Me.Coord_X = CShort(Row("Coord_X"))
                If (Not IsDBNull(Row("Coord_Y"))) Then Me.Coord_Y = CShort(Row("Coord_Y"))
                ' Tipo_Sec is assigned without the empty-text check that guards the other
                ' character columns.
                Me.Tipo_Sec = CChar(Row("Tipo_Sec").ToString.Trim)
                ' A NULL Longitud keeps 50, and a NULL Width two lines below keeps 112.
                If (Not IsDBNull(Row("Longitud"))) Then Me.Longitud = CShort(Row("Longitud"))
                If (Not IsDBNull(Row("Idx_Tab"))) Then Me.Idx_Tab = CShort(Row("Idx_Tab"))
                If (Not IsDBNull(Row("Width"))) Then Me.Width = CShort(Row("Width"))
                Me.Nom_Col = Row("Nom_Col").ToString.Trim
                Me.Cmp_Padre = Row("Cmp_Padre").ToString.Trim
                Me.Cmp_Filtro = Row("Cmp_Filtro").ToString.Trim
                If (Not IsDBNull(Row("Plantilla"))) Then Me.Plantilla = CInt(Row("Plantilla"))
                Me.Cmp_Binding = Row("Cmp_Binding").ToString.Trim
                ' Llave keeps its previous value when the column is blank. This differs from
                ' Nom_Col and the other free-text fields, which are always overwritten.
                If (Row("Llave").ToString.Trim() <> String.Empty) Then Me.Llave = Row("Llave").ToString.Trim
                If (Not IsDBNull(Row("Tab_Bng"))) Then Me.Tab_Bng = CInt(Row("Tab_Bng"))
                If (Row("Oculto").ToString.Trim() <> String.Empty) Then Me.Oculto = Row("Oculto").ToString.Trim
                ' "true", " TRUE " and "True" all set ActualizaChecka to "True". Values such as
                ' "1" or "False" leave whatever it already held.
                If (Row("ActualizaChecka").ToString.Trim().ToUpper() = "TRUE") Then Me.ActualizaChecka = CStr(True)
                ' Unico is a base-class character and follows the same non-empty rule as the local
                ' flags.
                If (Row("Unico").ToString.Trim() <> String.Empty) Then Me.Unico = CChar(Row("Unico").ToString.Trim())
                If (Row("Multiple").ToString.Trim() <> String.Empty) Then Me.Multiple = CChar(Row("Multiple").ToString.Trim())
                If (Row("SoloLectura").ToString.Trim() <> String.Empty) Then Me.SoloLectura = Row("SoloLectura").ToString.Trim
                ' CmpBase keeps "0" when the column is blank.
                If (Row("CmpBase").ToString.Trim() <> String.Empty) Then Me.CmpBase = Row("CmpBase").ToString.Trim()
                If (Row("Rel_Def").ToString.Trim() <> String.Empty) Then Me.Rel_Def = CChar(Row("Rel_Def").ToString.Trim())
                Me.Nombre = Row("Nombre").ToString.Trim
                Me.Documentacion = Row("Documentacion").ToString.Trim
                Me.ValidacionEsp = Row("ValidacionEsp").ToString.Trim
                Me.FuncionEsp = Row("FuncionEsp").ToString.Trim
                If (Row("FuncionAutomatica").ToString.Trim() <> String.Empty) Then Me.FuncionAutomatica = Row("FuncionAutomatica").ToString.Trim
                ' DefValue is assigned on every load, so a NULL column becomes an empty string
                ' here.
                Me.DefValue = Row("DefValue").ToString.Trim

                ' CBool reads the bit column. Field_is_Email goes through CShort and Page_Index
                ' through CInt, and each is skipped on DBNull.
                If (Not IsDBNull(Row("HourType"))) Then Me.HourType = CBool(Row("HourType"))
                If (Not IsDBNull(Row("Multilinea"))) Then Me.Multilinea = CBool(Row("Multilinea"))
                If (Not IsDBNull(Row("Field_is_Email"))) Then Me.Field_is_Email = CShort(Row("Field_is_Email"))
                If (Not IsDBNull(Row("Page_Index"))) Then Me.Page_Index = CInt(Row("Page_Index"))
                ' The environment-variable column is written straight into the base class's
                ' m_EnvironmentVariable field rather than through a property. That integer is
                ' later placed unquoted in every script.
                If (Not IsDBNull(Row("EnvironmentVariable"))) Then Me.m_EnvironmentVariable = CInt(Row("EnvironmentVariable"))
                ' The display format and the two function-parameter texts are always overwritten
                ' and trimmed, like the other free-text fields.
                Me.DisplayFormat = Row("DisplayFormat").ToString.Trim
                Me.FunctionInParameters = Row("FunctionInParameters").ToString.Trim
                Me.FunctionOutParameters = Row("FunctionOutParameters").ToString.Trim

            Else
                ' A Nothing row is treated as an error, not as an empty object. The Catch below
                ' wraps this message as well.
                Throw New Exception("El row aún no ha sido crado.")
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Error al generar la propiedad LoadFromDataRow. Err: {0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a '...' literal: it's becomes it''s, and
    ''' Nothing becomes an empty string. The searches apply it twice: once to each criterion value
    ''' and once to the whole WHERE text, which is itself passed as an N'...' argument.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Query by example: every property of Dato that differs from a fresh instance adds an equality
    ''' clause, in a fixed order, joined with AND. String properties are compared trimmed and
    ''' case-insensitively to decide whether they count, but the untrimmed value is written into the
    ''' clause. With no differing property, the procedure receives N''. Returns Nothing when Dato is
    ''' Nothing or no rows come back, never an empty array.
    ''' </summary>
    Public Shared Function FindBy(ByVal Dato As CLS_DOC_GRL01) As CLS_DOC_GRL01()

        ' CondSQL builds up only the bare clauses. The WHERE keyword is prefixed at the end, once
        ' at least one clause exists.
        Dim CondSQL As String = String.Empty
        Try
            If (Dato IsNot Nothing) Then
                ' The fresh instance defines what "unset" means, so defaults cannot be searched
                ' for: C_Dato = 0, Longitud = 50, Width = 112 or F_Obs = "0"c never become
                ' criteria.
                Dim _default As New CLS_DOC_GRL01
                If (Dato.C_Dato <> _default.C_Dato) Then
                    ' Each criterion checks whether CondSQL is still empty to decide between
                    ' starting the text and prefixing AND.
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "C_Dato = " & Dato.C_Dato
                    Else
                        CondSQL &= " AND C_Dato = " & Dato.C_Dato
                    End If
                End If
                ' Example: a Dato with C_Dato = 5 and Cmp_Binding = "Z1" produces C_Dato = 5 AND
                ' Cmp_Binding = 'Z1' followed by a space.
                If (Dato.Cmp_Binding.Trim.ToUpper() <> _default.Cmp_Binding.Trim.ToUpper()) Then
                    If (CondSQL.Trim() = String.Empty) Then CondSQL &= "Cmp_Binding = '" & SqlText(Dato.Cmp_Binding) & "' " Else CondSQL &= " AND Cmp_Binding = '" & SqlText(Dato.Cmp_Binding) & "' "
                End If
                If (Dato.Cmp_Filtro.Trim.ToUpper() <> _default.Cmp_Filtro.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Cmp_Filtro = '" & SqlText(Dato.Cmp_Filtro) & "' "
                    Else
                        CondSQL &= "AND Cmp_Filtro = '" & SqlText(Dato.Cmp_Filtro) & "' "
                    End If
                End If
                If (Dato.Cmp_Padre.Trim.ToUpper() <> _default.Cmp_Padre.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Cmp_Padre = '" & SqlText(Dato.Cmp_Padre) & "' "
                    Else
                        CondSQL &= "AND Cmp_Padre = '" & SqlText(Dato.Cmp_Padre) & "' "
                    End If
                End If
                ' CmpBase is compared exactly, so "0 " or a lowercase variant counts as different
                ' from the default "0".
                If (Dato.CmpBase <> _default.CmpBase) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "CmpBase = '" & SqlText(Dato.CmpBase) & "' "
                    Else
                        CondSQL &= " AND CmpBase = '" & SqlText(Dato.CmpBase) & "' "
                    End If
                End If
                ' Integer criteria are concatenated bare. Negative coordinates therefore appear
                ' with their minus sign, for example Coord_X = -3.
                If (Dato.Coord_X <> _default.Coord_X) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Coord_X = " & Dato.Coord_X
                    Else
                        CondSQL &= " AND Coord_X = " & Dato.Coord_X
                    End If
                End If
                If (Dato.Coord_Y <> _default.Coord_Y) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Coord_Y = " & Dato.Coord_Y
                    Else
                        CondSQL &= " AND Coord_Y = " & Dato.Coord_Y
                    End If
                End If
                If (Dato.Cve_Doc <> _default.Cve_Doc) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Cve_Doc = " & Dato.Cve_Doc
                    Else
                        CondSQL &= " AND Cve_Doc = " & Dato.Cve_Doc
                    End If
                End If
                If (Dato.Dato_Gen.Trim.ToUpper() <> _default.Dato_Gen.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Dato_Gen = '" & SqlText(Dato.Dato_Gen) & "' "
                    Else
                        CondSQL &= "AND Dato_Gen = '" & SqlText(Dato.Dato_Gen) & "' "
                    End If
                End If
                ' DefValue is the only criterion checked for Nothing before Trim. The other string
                ' properties are read directly.
                If (Dato.DefValue IsNot Nothing AndAlso Dato.DefValue.ToString.Trim.ToUpper() <> _default.DefValue.ToString.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "DefValue = '" & SqlText(Dato.DefValue) & "' "
                    Else
                        CondSQL &= "AND DefValue = '" & SqlText(Dato.DefValue) & "' "
                    End If
                End If
                If (Dato.Documentacion.Trim.ToUpper() <> _default.Documentacion.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Documentacion = '" & SqlText(Dato.Documentacion) & "' "
                    Else
                        CondSQL &= "AND Documentacion = '" & SqlText(Dato.Documentacion) & "' "
                    End If
                End If
                ' Character criteria pass through SqlText after implicit conversion to String, so
                ' a quote character would be doubled like any other text.
                If (Dato.F_Obs <> _default.F_Obs) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "F_Obs = '" & SqlText(Dato.F_Obs) & "' "
                    Else
                        CondSQL &= "AND F_Obs = '" & SqlText(Dato.F_Obs) & "' "
                    End If
                End If
                If (Dato.Field_is_Email <> _default.Field_is_Email) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Field_is_Email = " & Dato.Field_is_Email
                    Else
                        CondSQL &= "AND Field_is_Email = " & Dato.Field_is_Email
                    End If
                End If
                If (Dato.FuncionAutomatica.Trim.ToUpper() <> _default.FuncionAutomatica.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "FuncionAutomatica = '" & SqlText(Dato.FuncionAutomatica) & "' "
                    Else
                        CondSQL &= "AND FuncionAutomatica = '" & SqlText(Dato.FuncionAutomatica) & "' "
                    End If
                End If
                If (Dato.FuncionEsp.Trim.ToUpper() <> _default.FuncionEsp.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "FuncionEsp = '" & SqlText(Dato.FuncionEsp) & "' "
                    Else
                        CondSQL &= "AND FuncionEsp = '" & SqlText(Dato.FuncionEsp) & "' "
                    End If
                End If
                ' Booleans are written as 1 or 0 through IIf, so HourType True gives HourType = 1.
                If (Dato.HourType <> _default.HourType) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "HourType = " & IIf(Dato.HourType, 1, 0)
                    Else
                        CondSQL &= " AND HourType = " & IIf(Dato.HourType, 1, 0)
                    End If
                End If
                ' Setting only Id_Dato01 on Dato gives the single clause Id_Dato01 = n.
                If (Dato.Id_Dato01 <> _default.Id_Dato01) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Id_Dato01 = " & Dato.Id_Dato01
                    Else
                        CondSQL &= " AND Id_Dato01 = " & Dato.Id_Dato01
                    End If
                End If
                If (Dato.Idx_Tab <> _default.Idx_Tab) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Idx_Tab = " & Dato.Idx_Tab
                    Else
                        CondSQL &= " AND Idx_Tab = " & Dato.Idx_Tab
                    End If
                End If
                If (Dato.Llave.Trim.ToUpper() <> _default.Llave.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Llave = '" & SqlText(Dato.Llave) & "' "
                    Else
                        CondSQL &= "AND Llave = '" & SqlText(Dato.Llave) & "' "
                    End If
                End If
                If (Dato.Longitud <> _default.Longitud) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Longitud = " & Dato.Longitud
                    Else
                        CondSQL &= " AND Longitud = " & Dato.Longitud
                    End If
                End If
                ' Multiple, Rel_Def, Tipo_Sec and Unico are compared as single characters against
                ' the initializer of a new instance.
                If (Dato.Multiple <> _default.Multiple) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Multiple = '" & SqlText(Dato.Multiple) & "' "
                    Else
                        CondSQL &= "AND Multiple = '" & SqlText(Dato.Multiple) & "' "
                    End If
                End If
                If (Dato.Nom_Col.Trim.ToUpper() <> _default.Nom_Col.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Nom_Col = '" & SqlText(Dato.Nom_Col) & "' "
                    Else
                        CondSQL &= "AND Nom_Col = '" & SqlText(Dato.Nom_Col) & "' "
                    End If
                End If
                If (Dato.Nombre.Trim.ToUpper() <> _default.Nombre.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Nombre = '" & SqlText(Dato.Nombre) & "' "
                    Else
                        CondSQL &= "AND Nombre = '" & SqlText(Dato.Nombre) & "' "
                    End If
                End If
                If (Dato.O_Dato <> _default.O_Dato) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "O_Dato = '" & SqlText(Dato.O_Dato) & "' "
                    Else
                        CondSQL &= "AND O_Dato = '" & SqlText(Dato.O_Dato) & "' "
                    End If
                End If
                If (Dato.Oculto.Trim.ToUpper() <> _default.Oculto.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Oculto = '" & SqlText(Dato.Oculto) & "' "
                    Else
                        CondSQL &= "AND Oculto = '" & SqlText(Dato.Oculto) & "' "
                    End If
                End If

                ' Page_Index, Plantilla and Tab_Bng become criteria only when non-zero.
                If (Dato.Page_Index <> _default.Page_Index) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Page_Index = " & Dato.Page_Index
                    Else
                        CondSQL &= " AND Page_Index = " & Dato.Page_Index
                    End If
                End If
                If (Dato.Plantilla <> _default.Plantilla) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Plantilla = " & Dato.Plantilla
                    Else
                        CondSQL &= " AND Plantilla = " & Dato.Plantilla
                    End If
                End If

                If (Dato.Rel_Def <> _default.Rel_Def) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Rel_Def = '" & SqlText(Dato.Rel_Def) & "' "
                    Else
                        CondSQL &= "AND Rel_Def = '" & SqlText(Dato.Rel_Def) & "' "
                    End If
                End If
                If (Dato.SoloLectura.Trim.ToUpper() <> _default.SoloLectura.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "SoloLectura = '" & SqlText(Dato.SoloLectura) & "' "
                    Else
                        CondSQL &= "AND SoloLectura = '" & SqlText(Dato.SoloLectura) & "' "
                    End If
                End If
                If (Dato.Tab_Bng <> _default.Tab_Bng) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Tab_Bng = " & Dato.Tab_Bng
                    Else
                        CondSQL &= " AND Tab_Bng = " & Dato.Tab_Bng
                    End If
                End If

                If (Dato.Tipo_Sec <> _default.Tipo_Sec) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Tipo_Sec = '" & SqlText(Dato.Tipo_Sec) & "' "
                    Else
                        CondSQL &= "AND Tipo_Sec = '" & SqlText(Dato.Tipo_Sec) & "' "
                    End If
                End If
                If (Dato.Unico <> _default.Unico) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Unico = '" & SqlText(Dato.Unico) & "' "
                    Else
                        CondSQL &= "AND Unico = '" & SqlText(Dato.Unico) & "' "
                    End If
                End If
                If (Dato.ValidacionEsp.Trim.ToUpper() <> _default.ValidacionEsp.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "ValidacionEsp = '" & SqlText(Dato.ValidacionEsp) & "' "
                    Else
                        CondSQL &= "AND ValidacionEsp = '" & SqlText(Dato.ValidacionEsp) & "' "
                    End If
                End If
                If (Dato.Width <> _default.Width) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Width = " & Dato.Width
                    Else
                        CondSQL &= " AND Width = '" & Dato.Width & "' "
                    End If
                End If
                ' Multilinea is the last clause, so for a Dato with only Multilinea set, the
                ' condition is Multilinea = 1.
                If (Dato.Multilinea <> _default.Multilinea) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Multilinea = " & IIf(Dato.Multilinea, 1, 0)
                    Else
                        CondSQL &= " AND Multilinea = " & IIf(Dato.Multilinea, 1, 0)
                    End If
                End If

                ' WHERE is added only when at least one clause exists. The procedure decides how
                ' to apply the condition string it receives.
                If (CondSQL.Trim() <> String.Empty) Then CondSQL = " WHERE " & CondSQL
                ' SqlText runs again over the finished condition because the condition is nested
                ' inside an N'...' literal. Cmp_Binding = 'Z1' travels as Cmp_Binding = ''Z1''. A
                ' value it's, already it''s in the clause, travels as it''''s and reaches the
                ' procedure as it''s.
                Dim Sql As String = "MINETRA_CORE_CFG_DOCS_GRL01_FINDBY N'" & SqlText(CondSQL) & "'"
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ' Salida(-1) declares an empty array of Length 0. Each row grows it by one
                    ' with ReDim Preserve, which copies the existing elements each time, so three
                    ' rows pass through lengths 1, 2 and 3.
                    Dim Salida(-1) As CLS_DOC_GRL01
                    For Each Row As DataRow In dt.Rows
                        ReDim Preserve Salida(Salida.Length)
                        ' Each element is built by the DataRow constructor, so a column missing
                        ' from any row aborts the whole search with a wrapped exception.
                        Salida(Salida.Length - 1) = New CLS_DOC_GRL01(Row)
                    Next
                    Return Salida
                End If
            Else
                ' A Nothing filter is only logged. The function then returns Nothing instead of
                ' throwing.
                Console.WriteLine("No se puede realizar una búsqueda con un Dato nulo.")
            End If


        Catch ex As Exception
            ' Wrapped like every other method: only the message text reaches the caller.
            Dim msg As String = String.Format("Error al buscar Consignatario. Err:{0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Builds the same condition as FindBy but calls the HELP_FINDBY procedure. It fills only
    ''' Id_Dato01, Dato_Gen, Nombre, Tipo_Sec, Idx_Tab, F_Obs and Multiple, and every other property
    ''' keeps its initializer. Calling Update on one of these results would therefore send
    ''' initializer values for all the unfilled fields.
    ''' </summary>
    Public Shared Function SimpleHelp_FindBy(ByVal Dato As CLS_DOC_GRL01) As CLS_DOC_GRL01()

        Dim CondSQL As String = String.Empty
        Try
            If (Dato IsNot Nothing) Then
                ' The criterion list below is a separate copy of FindBy's. A change to one does
                ' not reach the other, so both must be edited to keep them selecting alike.
                Dim _default As New CLS_DOC_GRL01

                If (Dato.C_Dato <> _default.C_Dato) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "C_Dato = " & Dato.C_Dato
                    Else
                        CondSQL &= " AND C_Dato = " & Dato.C_Dato
                    End If
                End If
                ' As in FindBy, Cmp_Binding counts as a criterion when its trimmed, upper-cased
                ' text differs from the empty default.
                If (Dato.Cmp_Binding.Trim.ToUpper() <> _default.Cmp_Binding.Trim.ToUpper()) Then
                    If (CondSQL.Trim() = String.Empty) Then CondSQL &= "Cmp_Binding = '" & SqlText(Dato.Cmp_Binding) & "' " Else CondSQL &= " AND Cmp_Binding = '" & SqlText(Dato.Cmp_Binding) & "' "
                End If
                If (Dato.Cmp_Filtro.Trim.ToUpper() <> _default.Cmp_Filtro.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Cmp_Filtro = '" & SqlText(Dato.Cmp_Filtro) & "' "
                    Else
                        CondSQL &= "AND Cmp_Filtro = '" & SqlText(Dato.Cmp_Filtro) & "' "
                    End If
                End If
                If (Dato.Cmp_Padre.Trim.ToUpper() <> _default.Cmp_Padre.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Cmp_Padre = '" & SqlText(Dato.Cmp_Padre) & "' "
                    Else
                        CondSQL &= "AND Cmp_Padre = '" & SqlText(Dato.Cmp_Padre) & "' "
                    End If
                End If
                If (Dato.CmpBase <> _default.CmpBase) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "CmpBase = '" & SqlText(Dato.CmpBase) & "' "
                    Else
                        CondSQL &= " AND CmpBase = '" & SqlText(Dato.CmpBase) & "' "
                    End If
                End If
                If (Dato.Coord_X <> _default.Coord_X) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Coord_X = " & Dato.Coord_X
                    Else
                        CondSQL &= " AND Coord_X = " & Dato.Coord_X
                    End If
                End If
                If (Dato.Coord_Y <> _default.Coord_Y) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Coord_Y = " & Dato.Coord_Y
                    Else
                        CondSQL &= " AND Coord_Y = " & Dato.Coord_Y
                    End If
                End If
                If (Dato.Cve_Doc <> _default.Cve_Doc) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Cve_Doc = " & Dato.Cve_Doc
                    Else
                        CondSQL &= " AND Cve_Doc = " & Dato.Cve_Doc
                    End If
                End If
                If (Dato.Dato_Gen.Trim.ToUpper() <> _default.Dato_Gen.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Dato_Gen = '" & SqlText(Dato.Dato_Gen) & "' "
                    Else
                        CondSQL &= "AND Dato_Gen = '" & SqlText(Dato.Dato_Gen) & "' "
                    End If
                End If
                ' The Nothing check on DefValue comes before Trim, exactly as in FindBy.
                If (Dato.DefValue IsNot Nothing AndAlso Dato.DefValue.Trim().ToUpper() <> _default.DefValue.Trim().ToUpper()) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "DefValue = '" & SqlText(Dato.DefValue) & "' "
                    Else
                        CondSQL &= "AND DefValue = '" & SqlText(Dato.DefValue) & "' "
                    End If
                End If
                If (Dato.Documentacion.Trim.ToUpper() <> _default.Documentacion.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Documentacion = '" & SqlText(Dato.Documentacion) & "' "
                    Else
                        CondSQL &= "AND Documentacion = '" & SqlText(Dato.Documentacion) & "' "
                    End If
                End If
                If (Dato.F_Obs <> _default.F_Obs) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "F_Obs = '" & SqlText(Dato.F_Obs) & "' "
                    Else
                        CondSQL &= "AND F_Obs = '" & SqlText(Dato.F_Obs) & "' "
                    End If
                End If
                If (Dato.Field_is_Email <> _default.Field_is_Email) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Field_is_Email = " & Dato.Field_is_Email
                    Else
                        CondSQL &= "AND Field_is_Email = " & Dato.Field_is_Email
                    End If
                End If
                If (Dato.FuncionAutomatica.Trim.ToUpper() <> _default.FuncionAutomatica.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "FuncionAutomatica = '" & SqlText(Dato.FuncionAutomatica) & "' "
                    Else
                        CondSQL &= "AND FuncionAutomatica = '" & SqlText(Dato.FuncionAutomatica) & "' "
                    End If
                End If
                If (Dato.FuncionEsp.Trim.ToUpper() <> _default.FuncionEsp.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "FuncionEsp = '" & SqlText(Dato.FuncionEsp) & "' "
                    Else
                        CondSQL &= "AND FuncionEsp = '" & SqlText(Dato.FuncionEsp) & "' "
                    End If
                End If
                ' Booleans again become 1 or 0 through IIf.
                If (Dato.HourType <> _default.HourType) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "HourType = " & IIf(Dato.HourType, 1, 0)
                    Else
                        CondSQL &= " AND HourType = " & IIf(Dato.HourType, 1, 0)
                    End If
                End If
                If (Dato.Id_Dato01 <> _default.Id_Dato01) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Id_Dato01 = " & Dato.Id_Dato01
                    Else
                        CondSQL &= " AND Id_Dato01 = " & Dato.Id_Dato01
                    End If
                End If
                If (Dato.Idx_Tab <> _default.Idx_Tab) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Idx_Tab = " & Dato.Idx_Tab
                    Else
                        CondSQL &= " AND Idx_Tab = " & Dato.Idx_Tab
                    End If
                End If
                If (Dato.Llave.Trim.ToUpper() <> _default.Llave.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Llave = '" & SqlText(Dato.Llave) & "' "
                    Else
                        CondSQL &= "AND Llave = '" & SqlText(Dato.Llave) & "' "
                    End If
                End If
                If (Dato.Longitud <> _default.Longitud) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Longitud = " & Dato.Longitud
                    Else
                        CondSQL &= " AND Longitud = " & Dato.Longitud
                    End If
                End If
                If (Dato.Multiple <> _default.Multiple) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Multiple = '" & SqlText(Dato.Multiple) & "' "
                    Else
                        CondSQL &= "AND Multiple = '" & SqlText(Dato.Multiple) & "' "
                    End If
                End If
                If (Dato.Nom_Col.Trim.ToUpper() <> _default.Nom_Col.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Nom_Col = '" & SqlText(Dato.Nom_Col) & "' "
                    Else
                        CondSQL &= "AND Nom_Col = '" & SqlText(Dato.Nom_Col) & "' "
                    End If
                End If
                If (Dato.Nombre.Trim.ToUpper() <> _default.Nombre.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Nombre = '" & SqlText(Dato.Nombre) & "' "
                    Else
                        CondSQL &= "AND Nombre = '" & SqlText(Dato.Nombre) & "' "
                    End If
                End If
                If (Dato.O_Dato <> _default.O_Dato) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "O_Dato = '" & SqlText(Dato.O_Dato) & "' "
                    Else
                        CondSQL &= "AND O_Dato = '" & SqlText(Dato.O_Dato) & "' "
                    End If
                End If
                If (Dato.Oculto.Trim.ToUpper() <> _default.Oculto.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Oculto = '" & SqlText(Dato.Oculto) & "' "
                    Else
                        CondSQL &= "AND Oculto = '" & SqlText(Dato.Oculto) & "' "
                    End If
                End If

                If (Dato.Page_Index <> _default.Page_Index) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Page_Index = " & Dato.Page_Index
                    Else
                        CondSQL &= " AND Page_Index = " & Dato.Page_Index
                    End If
                End If
                If (Dato.Plantilla <> _default.Plantilla) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Plantilla = " & Dato.Plantilla
                    Else
                        CondSQL &= " AND Plantilla = " & Dato.Plantilla
                    End If
                End If

                If (Dato.Rel_Def <> _default.Rel_Def) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Rel_Def = '" & SqlText(Dato.Rel_Def) & "' "
                    Else
                        CondSQL &= "AND Rel_Def = '" & SqlText(Dato.Rel_Def) & "' "
                    End If
                End If
                If (Dato.SoloLectura.Trim.ToUpper() <> _default.SoloLectura.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "SoloLectura = '" & SqlText(Dato.SoloLectura) & "' "
                    Else
                        CondSQL &= "AND SoloLectura = '" & SqlText(Dato.SoloLectura) & "' "
                    End If
                End If
                If (Dato.Tab_Bng <> _default.Tab_Bng) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Tab_Bng = " & Dato.Tab_Bng
                    Else
                        CondSQL &= " AND Tab_Bng = " & Dato.Tab_Bng
                    End If
                End If

                If (Dato.Tipo_Sec <> _default.Tipo_Sec) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Tipo_Sec = '" & SqlText(Dato.Tipo_Sec) & "' "
                    Else
                        CondSQL &= "AND Tipo_Sec = '" & SqlText(Dato.Tipo_Sec) & "' "
                    End If
                End If
                If (Dato.Unico <> _default.Unico) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Unico = '" & SqlText(Dato.Unico) & "' "
                    Else
                        CondSQL &= "AND Unico = '" & SqlText(Dato.Unico) & "' "
                    End If
                End If
                If (Dato.ValidacionEsp.Trim.ToUpper() <> _default.ValidacionEsp.Trim.ToUpper) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "ValidacionEsp = '" & SqlText(Dato.ValidacionEsp) & "' "
                    Else
                        CondSQL &= "AND ValidacionEsp = '" & SqlText(Dato.ValidacionEsp) & "' "
                    End If
                End If
                If (Dato.Width <> _default.Width) Then
                    If (CondSQL.Trim() = String.Empty) Then
                        CondSQL &= "Width = " & Dato.Width
                    Else
                        CondSQL &= " AND Width = '" & Dato.Width & "' "
                    End If
                End If
                ' The final clause. Together with the clauses above, it yields the same condition
                ' text that FindBy would produce for the same Dato.
                If (Dato.Multilinea <> _default.Multilinea) Then
                    If (CondSQL.Trim = String.Empty) Then
                        CondSQL &= "Multilinea = " & IIf(Dato.Multilinea, 1, 0)
                    Else
                        CondSQL &= " AND Multilinea = " & IIf(Dato.Multilinea, 1, 0)
                    End If
                End If

                ' WHERE is added only for a non-empty condition. The HELP procedure receives N''
                ' when no criterion was set.
                If (CondSQL.Trim() <> String.Empty) Then CondSQL = " WHERE " & CondSQL
                ' The same double SqlText nesting as FindBy; only the procedure name differs.
                Dim Sql As String = "MINETRA_CORE_CFG_DOCS_GRL01_HELP_FINDBY N'" & SqlText(CondSQL) & "'"
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(Sql, CONFIG.SystemConnectionString)
                If (dt IsNot Nothing AndAlso dt.Rows.Count > 0) Then
                    ' Grows the result by one element per row as in FindBy, but builds each
                    ' element with the parameterless constructor and copies columns by hand
                    ' instead of using LoadFromDataRow. Only these seven columns are read from
                    ' each row.
                    Dim Salida(-1) As CLS_DOC_GRL01
                    Dim oTemp As CLS_DOC_GRL01

                    For Each Row As DataRow In dt.Rows
                        ReDim Preserve Salida(Salida.Length)
                        Salida(Salida.Length - 1) = New CLS_DOC_GRL01
                        ' oTemp is only a second reference to the new array element, so
                        ' assignments through it fill Salida.
                        oTemp = Salida(Salida.Length - 1)

                        ' Unlike LoadFromDataRow, Id_Dato01 has no DBNull check here, and F_Obs
                        ' and Multiple are assigned even when their text is empty. Only Idx_Tab is
                        ' guarded.
                        oTemp.Id_Dato01 = CInt(Row("Id_Dato01"))
                        oTemp.Dato_Gen = Row("Dato_Gen").ToString.Trim
                        oTemp.Nombre = Row("Nombre").ToString.Trim
                        oTemp.Tipo_Sec = CChar(Row("Tipo_Sec").ToString.Trim)
                        If (Not IsDBNull(Row("Idx_Tab"))) Then oTemp.Idx_Tab = CShort(Row("Idx_Tab"))
                        oTemp.F_Obs = CChar(Row("F_Obs").ToString.Trim())
                        oTemp.Multiple = CChar(Row("Multiple").ToString.Trim())


                        ' Clearing the local reference leaves the element in the array untouched.
                        oTemp = Nothing

                    Next
                    ' At least one element is returned here. When no rows come back, the function
                    ' falls through and returns Nothing.
                    Return Salida
                End If
            Else
                ' As in FindBy, a Nothing filter is logged and Nothing is returned.
                Console.WriteLine("No se puede realizar una búsqueda con un Dato nulo.")
            End If


        Catch ex As Exception
            ' Wrapped again so that only the message text reaches the caller.
            Dim msg As String = String.Format("Error al buscar Consignatario. Err:{0}", ex.Message)
            System.Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function


End Class
End Namespace
