Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA.GLOBAL

Namespace eBOOK.DataLayer
Partial Public Class CLS_Doc_Num03
    Inherits CLS_BaseTemplateField


    ''' <summary>
    ''' Database key of the row, the Id_Num column. A new instance holds 0 and only InitFromRow or
    ''' SimpleHelp_FindBy fill it. Insert returns the generated key but does not store it here, so a
    ''' caller must assign the returned value before calling Update or Delete, because both select
    ''' the row by Id_Num. If it is still 0, those statements can only match a row whose key is 0.
    ''' </summary>
    Public Property Id_Num() As Integer

    ''' <summary>
    ''' Sent to the database as a Unicode N'...' literal after sqlEscape. InitFromRow trims it and
    ''' turns a NULL column into an empty string, because DBNull.ToString gives an empty string.
    ''' </summary>
    Public Property Dato_Num As String = String.Empty

    ''' <summary>
    ''' Read only when the column is not NULL. FindBy treats 0 as "no filter", so a search can never
    ''' ask for C_Num = 0 explicitly.
    ''' </summary>
    Public Property C_Num As Integer

    ''' <summary>
    ''' Single-character flag that defaults to '0'. InitFromRow keeps the '0' when the column is
    ''' blank and otherwise takes the first character of the trimmed text through CChar. The scripts
    ''' write it between plain quotes, without sqlEscape.
    ''' </summary>
    Public Property O_Num As Char = "0"c

    ''' <summary>
    ''' Loaded with CShort, so a stored value outside -32768..32767 raises an overflow.
    ''' InitFromRow's handler then rethrows it as a plain Exception.
    ''' </summary>
    Public Property Coord_X() As Short

    Public Property Coord_Y() As Short

    ''' <summary>
    ''' Loaded the same way as the coordinates. SimpleHelp_FindBy also fills it when it is not NULL,
    ''' because it is one of the six columns that query reads.
    ''' </summary>
    Public Property Idx_Tab() As Short

    ''' <summary>
    ''' Default 112 is kept when the Width column is NULL. The same value is the FindBy baseline, so
    ''' a search object with Width 112 adds no Width filter at all.
    ''' </summary>
    Public Property Width() As Short = 112

    ''' <summary>
    ''' Trimmed on load and written as a Unicode literal. It is also a FindBy criterion whenever it
    ''' is not blank.
    ''' </summary>
    Public Property Nom_Col() As String = String.Empty

    Public Property Valida() As String = String.Empty

    Public Property Cmp_Padre() As String = String.Empty

    Public Property Cmp_Filtro() As String = String.Empty

    Public Property Plantilla() As Integer

    Public Property Cmp_Binding() As String = String.Empty

    ''' <summary>
    ''' Default "0" is kept when the column is blank, so a row with an empty Llave reads back as
    ''' "0". Saving that object then writes "0" instead of the empty value.
    ''' </summary>
    Public Property Llave() As String = "0"

    ''' <summary>
    ''' Integer column. NULL on load leaves the current value in place.
    ''' </summary>
    Public Property Tab_Bng() As Integer

    ''' <summary>
    ''' Like Llave, a blank column leaves the default "0". FindBy ignores the value "0", and it
    ''' ignores case and surrounding spaces when it compares.
    ''' </summary>
    Public Property Oculto() As String = "0"

    ''' <summary>
    ''' Maps to the Actualiza column and is written as "1" or "0". Only the insert script includes
    ''' Actualiza; the update scripts leave that column as it is in the database.
    ''' </summary>
    Public Property ActualizaChecka() As Boolean = True

    ''' <summary>
    ''' Free text that goes through sqlEscape in every script. FindBy compares it trimmed and
    ''' without regard to case, but puts the raw value into the SQL.
    ''' </summary>
    Public Property Formula As String = String.Empty

    Public Property Letra As String = String.Empty

    ''' <summary>
    ''' Integer read only when not NULL. FindBy converts it with CStr before sqlEscape, and a value
    ''' of 0 adds no filter.
    ''' </summary>
    Public Property OrdenCalculo As Integer

    ''' <summary>
    ''' Persisted in the Nom_SoloL column, not in a column of its own name. Both the insert and
    ''' update scripts and the FindBy filters use Nom_SoloL for it.
    ''' </summary>
    Public Property SoloLectura As String = "0"

    ''' <summary>
    ''' Default "0", kept when the column is blank. Unlike most string fields, the insert and update
    ''' scripts write it between plain quotes, without the N prefix or sqlEscape.
    ''' </summary>
    Public Property CmpBase As String = "0"

    ''' <summary>
    ''' Single-character flag with default '0'. It is loaded through CChar from the trimmed text and
    ''' written in plain quotes, like O_Num.
    ''' </summary>
    Public Property Rel_Def As Char = "0"c

    Public Property Documentacion As String = String.Empty

    Public Property ValidacionEsp As String = String.Empty

    Public Property FuncionEsp As String = String.Empty

    ''' <summary>
    ''' Default "0", kept on load when the column is blank, and treated as "no filter" by FindBy.
    ''' </summary>
    Public Property FuncionAutomatica As String = "0"

    ''' <summary>
    ''' Integer link columns that are copied straight into the SQL. 0 means no filter in FindBy.
    ''' </summary>
    Public Property LinkBook As Integer

    Public Property LinkVista As Integer
    ''' <summary>
    ''' Read only when not NULL, and written as a bare number in the insert and update scripts.
    ''' </summary>
    Public Property Page_Index As Integer

    ''' <summary>
    ''' Written as the number 1 or 0 through IIf. On load it goes through CBool, so any non-zero
    ''' numeric value becomes True.
    ''' </summary>
    Public Property Totalizable As Boolean = False

    ''' <summary>
    ''' Builds an INSERT for one row from the current property values plus the m_ fields such as
    ''' m_Cve_Doc, m_Tipo_Sec and m_Nombre. It does not run the statement. Id_Num is not in the
    ''' column list; the script ends by selecting SCOPE_IDENTITY cast to int, so the new key comes
    ''' back to whoever runs it.
    ''' </summary>
    Protected Friend Overridable Function GetInsertScript() As String
        Try
            ' The column list and the VALUES list are matched only by position: 39 columns in
            ' each, ending with FunctionOutParameters. A column added or moved in one list has to
            ' be added at the same place in the other, or values land in the wrong columns. Text
            ' values use N'...' after sqlEscape, numbers are concatenated bare, and Totalizable
            ' and ActualizaChecka become 1 or 0.
            Return "INSERT INTO [Doc_Num03]([Cve_Doc],[Dato_Num],[C_Num],[O_Num],
                        [Coord_X],[Coord_Y],[Tipo_Sec],[Idx_Tab],[Width],[Nom_Col],[Valida],[Cmp_Padre],[Cmp_Filtro],
                        [Plantilla],[Cmp_Binding],[Llave],[Tab_Bng],[Oculto],[Formula],[Letra],[OrdenCalculo],[Nom_SoloL],[CmpBase],[Rel_Def]
                        ,[Nombre],[Documentacion],[ValidacionEsp],[FuncionEsp],[FuncionAutomatica]
                        ,LinkBook,LinkVista,DefValue,Page_Index,Totalizable,EnvironmentVariable,DisplayFormat,Actualiza,FunctionInParameters,FunctionOutParameters)
                        VALUES(" & m_Cve_Doc & ",N'" & sqlEscape(Dato_Num) & "'," & C_Num & ",'" & O_Num & "'," & Coord_X & "," & Coord_Y & ",'" & m_Tipo_Sec & "'," &
                    Idx_Tab & "," & Width & ",N'" & sqlEscape(Nom_Col) & "',N'" & sqlEscape(Valida) & "',N'" & sqlEscape(Cmp_Padre) & "',N'" & sqlEscape(Cmp_Filtro) & "'," &
                    Plantilla & ",N'" & sqlEscape(Cmp_Binding) & "',N'" & sqlEscape(Llave) & "'," & Tab_Bng & ",N'" & sqlEscape(Oculto) & "',N'" & sqlEscape(Formula) & "',N'" & sqlEscape(Letra) & "'," & OrdenCalculo & ",N'" & sqlEscape(SoloLectura) & "','" & CmpBase & "','" & Rel_Def & "'," &
                    "N'" & sqlEscape(m_Nombre) & "',N'" & sqlEscape(Documentacion) & "',N'" & sqlEscape(ValidacionEsp) & "',N'" & sqlEscape(FuncionEsp) & "',N'" & sqlEscape(FuncionAutomatica) & "'," &
                    LinkBook & "," & LinkVista & ",N'" & sqlEscape(CStr(m_DefValue)) & "'," & Page_Index & "," & IIf(Totalizable, 1, 0) & "," & EnvironmentVariable & ",N'" & sqlEscape(m_DisplayFormat) & "'," & IIf(Me.ActualizaChecka, "1", "0") & ",N'" & sqlEscape(FunctionInParameters) & "',N'" & sqlEscape(FunctionOutParameters) & "'" & ");select cast(SCOPE_IDENTITY() as int);"
        Catch ex As Exception
            ' The rethrown Exception keeps only the original message text. The original exception
            ' object and its type are not attached, so callers cannot tell which kind of failure
            ' happened.
            Dim msg As String = String.Format("An error ocurred while creating the insert script. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Runs the insert against CONFIG.SystemConnectionString. Use the overload to target another
    ''' database.
    ''' </summary>
    Public Function Insert() As Integer
        Return Insert(CONFIG.SystemConnectionString)
    End Function
    ''' <summary>
    ''' Runs the generated INSERT and returns the new key converted to Integer. It does not set
    ''' Id_Num on this instance.
    ''' </summary>
    Public Function Insert(ConnString As String) As Integer
        Try
            ' The format has one placeholder, so the extra "" argument is ignored. The appended
            ' select of @@IDENTITY follows the script's own SCOPE_IDENTITY select, so the batch
            ' produces two one-value results.
            Dim Query As String = String.Format("{0}; select @@IDENTITY;", GetInsertScript(), "")
            ' CInt converts whatever scalar SqlHelper.ExecuteScalar returns for the batch. A
            ' failure in the statement or in the conversion lands in the Catch below and comes out
            ' as the "insert a new Numero record" message.
            Dim id As Integer = CInt(SqlHelper.ExecuteScalar(Query, ConnString))
            Return id
        Catch ex As Exception
            Dim message As String = String.Format("An error ocurred while trying to insert a new Numero record. {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every persisted column of the row whose Id_Num equals this
    ''' instance's Id_Num. Every column is overwritten, including Cve_Doc, Tipo_Sec and Nombre, so
    ''' the object must be fully loaded first; any property left at its default replaces the stored
    ''' value.
    ''' </summary>
    Public Function GetUpdateScript() As String
        Try
        ' The SET list mirrors the insert's columns except Actualiza, which is not updated.
        ' SoloLectura again goes to Nom_SoloL, and CmpBase, O_Num and Rel_Def go in plain quotes.
        ' Keep this list in step with the two keyed overloads below, which repeat it word for
        ' word.
        Return "UPDATE [Doc_Num03] SET[Cve_Doc] = " & m_Cve_Doc & ",[Dato_Num] = N'" & sqlEscape(Me.Dato_Num) & "',[C_Num] = " &
                          Me.C_Num & ",[O_Num] = '" & Me.O_Num & "',[Coord_X] = " & Me.Coord_X & ",[Coord_Y] = " & Me.Coord_Y & ",[Tipo_Sec] = '" & m_Tipo_Sec & "',[Idx_Tab] = " & Me.Idx_Tab & ",[Width] = " & Me.Width & "," &
                          "[Nom_Col] = N'" & sqlEscape(Me.Nom_Col) & "',[Valida] = N'" & sqlEscape(Me.Valida) & "',[Cmp_Padre] = N'" & sqlEscape(Me.Cmp_Padre) & "',[Cmp_Filtro] = " &
                          "N'" & sqlEscape(Me.Cmp_Filtro) & "',[Plantilla] = " & Me.Plantilla & ",[Cmp_Binding] = N'" & sqlEscape(Me.Cmp_Binding) & "',[Llave] = N'" & sqlEscape(Me.Llave) & "'," &
                          "[Tab_Bng] = " & Me.Tab_Bng & ",[Oculto] = N'" & sqlEscape(Me.Oculto) & "',[Formula] = N'" & sqlEscape(Me.Formula) & "',[Letra] = N'" & sqlEscape(Me.Letra) & "',[OrdenCalculo] = " & Me.OrdenCalculo & "," &
                          "[Nom_SoloL] = N'" & sqlEscape(Me.SoloLectura) & "',[CmpBase] = '" & Me.CmpBase & "',[Rel_Def] = '" & Me.Rel_Def & "',[Nombre] = N'" & sqlEscape(m_Nombre) & "',[Documentacion] = " &
                          "N'" & sqlEscape(Me.Documentacion) & "',[ValidacionEsp] = N'" & sqlEscape(Me.ValidacionEsp) & "',[FuncionEsp] = N'" & sqlEscape(Me.FuncionEsp) & "',[FuncionAutomatica] = N'" & sqlEscape(Me.FuncionAutomatica) & "'," &
                          "[LinkBook] = " & LinkBook & ",[LinkVista] = " & LinkVista & ",[DefValue] = N'" & sqlEscape(CStr(m_DefValue)) & "',[Page_Index] = " & Page_Index & "," &
                          "[Totalizable] = " & IIf(Totalizable, 1, 0) & ",[EnvironmentVariable]=" & m_EnvironmentVariable & ",[DisplayFormat]=N'" & sqlEscape(m_DisplayFormat) & "',FunctionInParameters = N'" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters = N'" & sqlEscape(FunctionOutParameters) & "' WHERE [Id_Num] = " & Me.Id_Num

        Catch ex As Exception
            Dim msg As String = String.Format("An error ocurred while creating the update script. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Same SET list as the parameterless version, but the row is chosen by the Cve_Doc, Tipo_Sec
    ''' and Nombre values passed in, not by Id_Num. Every row matching all three is rewritten, and
    ''' the SET part can also change those three columns to this instance's values, moving the row
    ''' to another template, section or name.
    ''' </summary>
    Public Function GetUpdateScript(TemplateId As Integer, SectionType As String, FieldName As String) As String
        Try
            ' Both text keys must be non-empty; TemplateId is not checked, so 0 is accepted.
            ' SectionType and FieldName get their single quotes doubled by Replace. For example, a
            ' FieldName of O'Neil becomes Nombre='O''Neil' in the WHERE clause.
            If Not String.IsNullOrEmpty(SectionType) AndAlso Not String.IsNullOrEmpty(FieldName) Then
                Return "UPDATE [Doc_Num03] SET[Cve_Doc] = " & m_Cve_Doc & ",[Dato_Num] = N'" & sqlEscape(Me.Dato_Num) & "',[C_Num] = " &
                          Me.C_Num & ",[O_Num] = '" & Me.O_Num & "',[Coord_X] = " & Me.Coord_X & ",[Coord_Y] = " & Me.Coord_Y & ",[Tipo_Sec] = '" & m_Tipo_Sec & "',[Idx_Tab] = " & Me.Idx_Tab & ",[Width] = " & Me.Width & "," &
                          "[Nom_Col] = N'" & sqlEscape(Me.Nom_Col) & "',[Valida] = N'" & sqlEscape(Me.Valida) & "',[Cmp_Padre] = N'" & sqlEscape(Me.Cmp_Padre) & "',[Cmp_Filtro] = " &
                          "N'" & sqlEscape(Me.Cmp_Filtro) & "',[Plantilla] = " & Me.Plantilla & ",[Cmp_Binding] = N'" & sqlEscape(Me.Cmp_Binding) & "',[Llave] = N'" & sqlEscape(Me.Llave) & "'," &
                          "[Tab_Bng] = " & Me.Tab_Bng & ",[Oculto] = N'" & sqlEscape(Me.Oculto) & "',[Formula] = N'" & sqlEscape(Me.Formula) & "',[Letra] = N'" & sqlEscape(Me.Letra) & "',[OrdenCalculo] = " & Me.OrdenCalculo & "," &
                          "[Nom_SoloL] = N'" & sqlEscape(Me.SoloLectura) & "',[CmpBase] = '" & Me.CmpBase & "',[Rel_Def] = '" & Me.Rel_Def & "',[Nombre] = N'" & sqlEscape(m_Nombre) & "',[Documentacion] = " &
                          "N'" & sqlEscape(Me.Documentacion) & "',[ValidacionEsp] = N'" & sqlEscape(Me.ValidacionEsp) & "',[FuncionEsp] = N'" & sqlEscape(Me.FuncionEsp) & "',[FuncionAutomatica] = N'" & sqlEscape(Me.FuncionAutomatica) & "'," &
                          "[LinkBook] = " & LinkBook & ",[LinkVista] = " & LinkVista & ",[DefValue] = N'" & sqlEscape(CStr(m_DefValue)) & "',[Page_Index] = " & Page_Index & "," &
                          "[Totalizable] = " & IIf(Totalizable, 1, 0) & ",[EnvironmentVariable]=" & m_EnvironmentVariable & ",[DisplayFormat]=N'" & sqlEscape(m_DisplayFormat) & "',FunctionInParameters = N'" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters = N'" & sqlEscape(FunctionOutParameters) & "'" &
                          " WHERE [Cve_Doc]=" & TemplateId & " and Tipo_Sec = '" & Replace(SectionType, "'", "''") & "' and Nombre='" & Replace(FieldName, "'", "''") & "'"
            End If
            ' Reached only when a key is empty. The Throw is inside the Try, so the Catch below
            ' wraps it, and the caller sees "An error ocurred while creating the update script.
            ' Not valid data to perform the update."
            Throw New Exception("Not valid data to perform the update.")

        Catch ex As Exception
            Dim msg As String = String.Format("An error ocurred while creating the update script. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Builds the same keyed UPDATE as the three-argument overload: identical SET list, identical
    ''' WHERE on Cve_Doc, Tipo_Sec and Nombre, and the same empty-key rule. Any column change must
    ''' be made here as well to keep the overloads in agreement.
    ''' </summary>
    Public Function GetUpdateScript(TemplateId As Integer, SectionType As String, FieldName As String, byCheckaModule As Boolean) As String
        Try
            If Not String.IsNullOrEmpty(SectionType) AndAlso Not String.IsNullOrEmpty(FieldName) Then
                Return "UPDATE [Doc_Num03] SET[Cve_Doc] = " & m_Cve_Doc & ",[Dato_Num] = N'" & sqlEscape(Me.Dato_Num) & "',[C_Num] = " &
                          Me.C_Num & ",[O_Num] = '" & Me.O_Num & "',[Coord_X] = " & Me.Coord_X & ",[Coord_Y] = " & Me.Coord_Y & ",[Tipo_Sec] = '" & m_Tipo_Sec & "',[Idx_Tab] = " & Me.Idx_Tab & ",[Width] = " & Me.Width & "," &
                          "[Nom_Col] = N'" & sqlEscape(Me.Nom_Col) & "',[Valida] = N'" & sqlEscape(Me.Valida) & "',[Cmp_Padre] = N'" & sqlEscape(Me.Cmp_Padre) & "',[Cmp_Filtro] = " &
                          "N'" & sqlEscape(Me.Cmp_Filtro) & "',[Plantilla] = " & Me.Plantilla & ",[Cmp_Binding] = N'" & sqlEscape(Me.Cmp_Binding) & "',[Llave] = N'" & sqlEscape(Me.Llave) & "'," &
                          "[Tab_Bng] = " & Me.Tab_Bng & ",[Oculto] = N'" & sqlEscape(Me.Oculto) & "',[Formula] = N'" & sqlEscape(Me.Formula) & "',[Letra] = N'" & sqlEscape(Me.Letra) & "',[OrdenCalculo] = " & Me.OrdenCalculo & "," &
                          "[Nom_SoloL] = N'" & sqlEscape(Me.SoloLectura) & "',[CmpBase] = '" & Me.CmpBase & "',[Rel_Def] = '" & Me.Rel_Def & "',[Nombre] = N'" & sqlEscape(m_Nombre) & "',[Documentacion] = " &
                          "N'" & sqlEscape(Me.Documentacion) & "',[ValidacionEsp] = N'" & sqlEscape(Me.ValidacionEsp) & "',[FuncionEsp] = N'" & sqlEscape(Me.FuncionEsp) & "',[FuncionAutomatica] = N'" & sqlEscape(Me.FuncionAutomatica) & "'," &
                          "[LinkBook] = " & LinkBook & ",[LinkVista] = " & LinkVista & ",[DefValue] = N'" & sqlEscape(CStr(m_DefValue)) & "',[Page_Index] = " & Page_Index & "," &
                          "[Totalizable] = " & IIf(Totalizable, 1, 0) & ",[EnvironmentVariable]=" & m_EnvironmentVariable & ",[DisplayFormat]=N'" & sqlEscape(m_DisplayFormat) & "',FunctionInParameters = N'" & sqlEscape(FunctionInParameters) & "',FunctionOutParameters = N'" & sqlEscape(FunctionOutParameters) & "'" &
                          " WHERE [Cve_Doc]=" & TemplateId & " and Tipo_Sec = '" & Replace(SectionType, "'", "''") & "' and Nombre='" & Replace(FieldName, "'", "''") & "'"
            End If
            Throw New Exception("Not valid data to perform the update.")

        Catch ex As Exception
            Dim msg As String = String.Format("An error ocurred while creating the update script. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Runs the Id_Num-based update against CONFIG.SystemConnectionString.
    ''' </summary>
    Public Function Update() As Integer
        Return Update(CONFIG.SystemConnectionString)
    End Function
    ''' <summary>
    ''' Runs the update from the parameterless GetUpdateScript, so this instance's Id_Num decides
    ''' which row changes. The keyed overloads are only reachable by running their script yourself.
    ''' </summary>
    Public Function Update(ConnString As String) As Integer
        Try
            ' The integer returned comes from @@IDENTITY, not from the UPDATE. It is therefore
            ' neither the number of rows changed nor this row's Id_Num.
            Dim Query As String = GetUpdateScript() & " select @@IDENTITY;"
            Dim id As Integer = CInt(SqlHelper.ExecuteScalar(Query, ConnString))
            Return id
        Catch ex As Exception
            Dim message As String = String.Format("An error ocurred while trying to update a Numero record. {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the row whose Id_Num equals this instance's value, always on
    ''' CONFIG.SystemConnectionString, and returns whatever SqlHelper.ExecuteNonQuery reports. With
    ''' Id_Num still 0, only a row keyed 0 could match.
    ''' </summary>
    Public Function Delete() As Integer
        Try
            Dim Query As String = String.Format("DELETE FROM [Doc_num03] WHERE Id_Num = {0}", Me.Id_Num)
            Return SqlHelper.ExecuteNonQuery(Query, CONFIG.SystemConnectionString)
        Catch ex As Exception
            Dim message As String = String.Format("An error ocurred while trying to delete a Numero record. {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function

    ''' <summary>
    ''' Leaves every property at its declared default. FindBy and SimpleHelp_FindBy rely on this:
    ''' they build one as the "nothing set" baseline, so changing a property's default also changes
    ''' which values those searches ignore.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads one row by key. If no row has that key, the object keeps its defaults instead of
    ''' failing.
    ''' </summary>
    Public Sub New(Id_Num03 As Integer)
        LoadFromId(Id_Num03)
    End Sub

    ''' <summary>
    ''' Fills the object from a row that must contain every column InitFromRow reads. A Nothing row
    ''' raises the "El campo no existe." error.
    ''' </summary>
    Public Sub New(Row As DataRow)
        InitFromRow(Row)
    End Sub

    ''' <summary>
    ''' Reads the full row with SELECT * so that InitFromRow finds every column it expects. A
    ''' narrower column list would make InitFromRow throw on the first missing column.
    ''' </summary>
    Private Sub LoadFromId(NumId As Integer)
        Try
            ' The key is an Integer concatenated into the text, so only digits, and possibly a
            ' minus sign, can reach the SQL.
            Dim Query As String = "SELECT * FROM [Doc_num03] WHERE Id_Num = " & NumId
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)
            ' A missing row, whether the result is Nothing or empty, is not an error. The instance
            ' keeps its defaults and Id_Num stays 0, which callers can test to see that nothing
            ' was found.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                InitFromRow(dt.Rows(0))
            End If
        Catch ex As Exception
            Dim message As String = String.Format("An error has ocurred while trying to get information from Doc_Num03. {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one DataRow into the properties and into the m_ fields shared with the script
    ''' builders: m_Cve_Doc, m_Tipo_Sec, m_Unico, m_Nombre, m_DefValue, m_EnvironmentVariable and
    ''' m_DisplayFormat. Indexing a column the row lacks throws, and the error is rethrown with the
    ''' Doc_Num03 message.
    ''' </summary>
    Private Sub InitFromRow(Row As DataRow)
        Try
            ' A Nothing row goes to the Else branch, where it raises an exception instead of
            ' leaving an empty object.
            If Row IsNot Nothing Then
                ' Numeric columns are guarded by IsDBNull. A NULL leaves the property at its
                ' current value, which on a new instance is the declared default: 0, or 112 for
                ' Width.
                If Not IsDBNull(Row("Id_Num")) Then
                    Id_Num = CInt(Row("Id_Num"))
                End If
                If Not IsDBNull(Row("Cve_Doc")) Then
                    m_Cve_Doc = CInt(Row("Cve_Doc"))
                End If
                ' Text columns go through ToString and Trim. A NULL becomes an empty string, and
                ' leading or trailing spaces are removed, so the next Update stores the trimmed
                ' text.
                Dato_Num = Row("Dato_Num").ToString.Trim()
                If Not IsDBNull(Row("C_Num")) Then
                    C_Num = CInt(Row("C_Num"))
                End If
                ' The blank check keeps the '0' default when the column is NULL or only spaces.
                ' Otherwise CChar keeps just the first character of the trimmed text.
                If Row("O_Num").ToString.Trim() <> String.Empty Then
                    O_Num = CChar(Row("O_Num").ToString.Trim())
                End If
                If Not IsDBNull(Row("Coord_X")) Then
                    Coord_X = CShort(Row("Coord_X"))
                End If
                If Not IsDBNull(Row("Coord_Y")) Then
                    Coord_Y = CShort(Row("Coord_Y"))
                End If
                ' Read with no blank check, so the section code always comes from the row. CChar
                ' keeps only the first character of the trimmed text.
                m_Tipo_Sec = CChar(Row("Tipo_Sec").ToString.Trim())
                If Not IsDBNull(Row("Idx_Tab")) Then
                    Idx_Tab = CShort(Row("Idx_Tab"))
                End If
                If Not IsDBNull(Row("Width")) Then
                    Width = CShort(Row("Width"))
                End If
                Nom_Col = Row("Nom_Col").ToString.Trim()
                Valida = Row("Valida").ToString.Trim()
                Cmp_Padre = Row("Cmp_Padre").ToString.Trim()
                Cmp_Filtro = Row("Cmp_Filtro").ToString.Trim()
                If Not IsDBNull(Row("Plantilla")) Then
                    Plantilla = CInt(Row("Plantilla"))
                End If
                Cmp_Binding = Row("Cmp_Binding").ToString.Trim()
                ' Same rule as O_Num, but for a string: a blank column keeps "0" and any other
                ' text is stored trimmed. Oculto, Nom_SoloL, CmpBase and FuncionAutomatica below
                ' follow the same rule.
                If Row("Llave").ToString.Trim() <> String.Empty Then
                    Llave = Row("Llave").ToString.Trim()
                End If
                If Not IsDBNull(Row("Tab_Bng")) Then
                    Tab_Bng = CInt(Row("Tab_Bng"))
                End If
                If Row("Oculto").ToString.Trim() <> String.Empty Then
                    Oculto = Row("Oculto").ToString.Trim()
                End If
                If Row("Actualiza").ToString.Trim().ToUpper() = "TRUE" Then
                    ActualizaChecka = True
                End If
                ' Unico is loaded into m_Unico, but neither the insert script nor the update
                ' scripts in this class write that column.
                If Row("Unico").ToString.Trim() <> String.Empty Then
                    m_Unico = CChar(Row("Unico").ToString.Trim())
                End If
                Formula = Row("Formula").ToString.Trim()
                Letra = Row("Letra").ToString.Trim()
                If Not IsDBNull(Row("OrdenCalculo")) Then
                    OrdenCalculo = CInt(Row("OrdenCalculo"))
                End If
                If Row("Nom_SoloL").ToString.Trim() <> String.Empty Then
                    SoloLectura = Row("Nom_SoloL").ToString.Trim()
                End If
                If Row("CmpBase").ToString.Trim() <> String.Empty Then
                    CmpBase = Row("CmpBase").ToString.Trim()
                End If
                If Row("Rel_Def").ToString.Trim() <> String.Empty Then
                    ' Rel_Def keeps its '0' default for a blank column and otherwise takes the
                    ' first character, like O_Num.
                    Rel_Def = CChar(Row("Rel_Def").ToString.Trim())
                End If
                m_Nombre = Row("Nombre").ToString.Trim()
                Documentacion = Row("Documentacion").ToString.Trim()
                ValidacionEsp = Row("ValidacionEsp").ToString.Trim()
                FuncionEsp = Row("FuncionEsp").ToString.Trim()
                If Row("FuncionAutomatica").ToString.Trim() <> String.Empty Then
                    FuncionAutomatica = Row("FuncionAutomatica").ToString.Trim()
                End If
                If Not IsDBNull(Row("LinkBook")) Then
                    LinkBook = CInt(Row("LinkBook"))
                End If
                If Not IsDBNull(Row("LinkVista")) Then
                    LinkVista = CInt(Row("LinkVista"))
                End If
                ' DefValue is stored as trimmed text, whatever its column type. The scripts later
                ' write it back with CStr inside a Unicode literal.
                m_DefValue = Row("DefValue").ToString.Trim()
                If Not IsDBNull(Row("Page_Index")) Then
                    Page_Index = CInt(Row("Page_Index"))
                End If
                If Not IsDBNull(Row("Totalizable")) Then
                    ' CBool accepts bit and numeric values, with 0 as False and anything else as
                    ' True. A NULL keeps the False default.
                    Totalizable = CBool(Row("Totalizable"))
                End If
                If Not IsDBNull(Row("EnvironmentVariable")) Then
                    m_EnvironmentVariable = CInt(Row("EnvironmentVariable"))
                End If
                m_DisplayFormat = Row("DisplayFormat").ToString.Trim()
                FunctionInParameters = Row("FunctionInParameters").ToString.Trim()
                FunctionOutParameters = Row("FunctionOutParameters").ToString.Trim()
            Else
                ' The message thrown here is caught by the handler just below. Callers therefore
                ' see "An error has ocurred while trying to get information from Doc_Num03. El
                ' campo no existe."
                Throw New Exception("El campo no existe.")
            End If
        Catch ex As Exception
            ' Every failure in the copy is reported the same way, so a missing column, a failed
            ' cast and a Nothing row look alike except for the text after the prefix.
            Dim message As String = String.Format("An error has ocurred while trying to get information from Doc_Num03. {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Sub

    ''' <summary>
    ''' Query-by-example: every property of Numero that differs from a new instance's default
    ''' becomes one AND-joined equality filter, and each matching row is loaded in full through the
    ''' DataRow constructor. It returns Nothing for a Nothing argument and when no row matches, so
    ''' callers must check for Nothing before using the array.
    ''' </summary>
    Shared Function FindBy(Numero As CLS_Doc_Num03) As CLS_Doc_Num03()
        Dim query As String = String.Empty
        Try
        If Numero IsNot Nothing Then
        ' A new instance is the baseline. A property still equal to its default is read as "not
        ' set", so the search cannot ask for a default value such as C_Num 0, Width 112 or Llave
        ' "0".
        Dim defaultValue As New CLS_Doc_Num03()

            ' Each block follows the same pattern: if the value differs from the baseline, add
            ' "[Column] = value", with " AND " in front of every clause except the first. The
            ' order of the blocks is the order of the clauses in the final WHERE.
            If Not Numero.C_Num = defaultValue.C_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[C_Num] = " & Numero.C_Num
                Else
                    query = query & " AND [C_Num] = " & Numero.C_Num
                End If
            End If
            ' String properties are compared after Trim and ToUpper. Case or padding alone
            ' therefore never creates a filter, but a filter that is added uses the untrimmed
            ' value. For example, Letra " " adds nothing, while Letra "a " adds [Letra] = 'a '.
            If Not Numero.Cmp_Binding.Trim.ToUpper = defaultValue.Cmp_Binding.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Binding] = " & sqlEscape(Numero.Cmp_Binding)
                Else
                    query = query & " AND [Cmp_Binding] = " & sqlEscape(Numero.Cmp_Binding)
                End If
            End If
            If Not Numero.Cmp_Filtro.Trim.ToUpper = defaultValue.Cmp_Filtro.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Filtro] = " & sqlEscape(Numero.Cmp_Filtro)
                Else
                    query = query & " AND [Cmp_Filtro] = " & sqlEscape(Numero.Cmp_Filtro)
                End If
            End If
            If Not Numero.Cmp_Padre.Trim.ToUpper = defaultValue.Cmp_Padre.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Padre] = " & sqlEscape(Numero.Cmp_Padre)
                Else
                    query = query & " AND [Cmp_Padre] = " & sqlEscape(Numero.Cmp_Padre)
                End If
            End If
            If Not Numero.CmpBase = defaultValue.CmpBase Then
                If query.Trim = String.Empty Then
                    query = query & "[CmpBase] = " & sqlEscape(Numero.CmpBase)
                Else
                    query = query & " AND [CmpBase] = " & sqlEscape(Numero.CmpBase)
                End If
            End If
            If Not Numero.Coord_X = defaultValue.Coord_X Then
                If query.Trim = String.Empty Then
                    query = query & "[Coord_X] = " & Numero.Coord_X
                Else
                    query = query & " AND [Coord_X] = " & Numero.Coord_X
                End If
            End If
            If Not Numero.Coord_Y = defaultValue.Coord_Y Then
                If query.Trim = String.Empty Then
                    query = query & "[Coord_Y] = " & Numero.Coord_Y
                Else
                    query = query & " AND [Coord_Y] = " & Numero.Coord_Y
                End If
            End If
            ' Cve_Doc, the template key, is the usual criterion. With Cve_Doc 5 as the only
            ' non-default value, the WHERE tail becomes " AND [Cve_Doc] = 5".
            If Not Numero.Cve_Doc = defaultValue.Cve_Doc Then
                If query.Trim = String.Empty Then
                    query = query & "[Cve_Doc] = " & Numero.Cve_Doc
                Else
                    query = query & " AND [Cve_Doc] = " & Numero.Cve_Doc
                End If
            End If
            If Not Numero.Dato_Num.Trim.ToUpper = defaultValue.Dato_Num.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Dato_Num] = '" & sqlEscape(Numero.Dato_Num) & "'"
                Else
                    query = query & " AND [Dato_Num] = '" & sqlEscape(Numero.Dato_Num) & "'"
                End If
            End If
            ' The Nothing check on Numero.DefValue comes first, because AndAlso then skips the
            ' ToString call that would fail on Nothing. A Nothing DefValue adds no filter.
            If Not Numero.DefValue Is Nothing AndAlso Not Numero.DefValue.ToString.Trim.ToUpper = defaultValue.DefValue.ToString.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[DefValue] = '" & sqlEscape(Numero.DefValue) & "'"
                Else
                    query = query & " AND [DefValue] = '" & sqlEscape(Numero.DefValue) & "'"
                End If
            End If
            If Not Numero.Documentacion.Trim.ToUpper = defaultValue.Documentacion.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Documentacion] = '" & sqlEscape(Numero.Documentacion) & "'"
                Else
                    query = query & " AND [Documentacion] = '" & sqlEscape(Numero.Documentacion) & "'"
                End If
            End If
            If Not Numero.Formula.Trim.ToUpper = defaultValue.Formula.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Formula] = '" & sqlEscape(Numero.Formula) & "'"
                Else
                    query = query & " AND [Formula] = '" & sqlEscape(Numero.Formula) & "'"
                End If
            End If
            If Not Numero.FuncionAutomatica.Trim.ToUpper = defaultValue.FuncionAutomatica.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[FuncionAutomatica] = '" & sqlEscape(Numero.FuncionAutomatica) & "'"
                Else
                    query = query & " AND [FuncionAutomatica] = '" & sqlEscape(Numero.FuncionAutomatica) & "'"
                End If
            End If
            If Not Numero.FuncionEsp.Trim.ToUpper = defaultValue.FuncionEsp.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[FuncionEsp] = '" & sqlEscape(Numero.FuncionEsp) & "'"
                Else
                    query = query & " AND [FuncionEsp] = '" & sqlEscape(Numero.FuncionEsp) & "'"
                End If
            End If
            ' An Id_Num filter narrows the search to one key. Together with the fixed Id_Num<>0 in
            ' the base query, a key of 0 can never be returned.
            If Not Numero.Id_Num = defaultValue.Id_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[Id_Num] = " & Numero.Id_Num
                Else
                    query = query & " AND [Id_Num] = " & Numero.Id_Num
                End If
            End If
            If Not Numero.Idx_Tab = defaultValue.Idx_Tab Then
                If query.Trim = String.Empty Then
                    query = query & "[Idx_Tab] = " & Numero.Idx_Tab
                Else
                    query = query & " AND [Idx_Tab] = " & Numero.Idx_Tab
                End If
            End If
            If Not Numero.Letra.Trim.ToUpper = defaultValue.Letra.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Letra] = '" & sqlEscape(Numero.Letra) & "'"
                Else
                    query = query & " AND [Letra] = '" & sqlEscape(Numero.Letra) & "'"
                End If
            End If
            If Not Numero.LinkBook = defaultValue.LinkBook Then
                If query.Trim = String.Empty Then
                    query = query & "[LinkBook] = " & Numero.LinkBook
                Else
                    query = query & " AND [LinkBook] = " & Numero.LinkBook
                End If
            End If
            If Not Numero.LinkVista = defaultValue.LinkVista Then
                If query.Trim = String.Empty Then
                    query = query & "[LinkVista] = " & Numero.LinkVista
                Else
                    query = query & " AND [LinkVista] = " & Numero.LinkVista
                End If
            End If
            If Not Numero.Llave.Trim.ToUpper = defaultValue.Llave.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Llave] = '" & sqlEscape(Numero.Llave) & "'"
                Else
                    query = query & " AND [Llave] = '" & sqlEscape(Numero.Llave) & "'"
                End If
            End If
            If Not Numero.Nom_Col.Trim.ToUpper = defaultValue.Nom_Col.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nom_Col] = '" & sqlEscape(Numero.Nom_Col) & "'"
                Else
                    query = query & " AND [Nom_Col] = '" & sqlEscape(Numero.Nom_Col) & "'"
                End If
            End If
            ' Nombre is compared trimmed and case-insensitively like the other strings. Its clause
            ' uses sqlEscape inside plain quotes.
            If Not Numero.Nombre.Trim.ToUpper() = defaultValue.Nombre.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nombre] = '" & sqlEscape(Numero.Nombre) & "'"
                Else
                    query = query & " AND [Nombre] = '" & sqlEscape(Numero.Nombre) & "'"
                End If
            End If
            ' Char flags are compared exactly against the '0' default. A search for '0' is
            ' therefore impossible, and any other character adds a quoted clause.
            If Not Numero.O_Num = defaultValue.O_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[O_Num] = '" & sqlEscape(Numero.O_Num) & "'"
                Else
                    query = query & " AND [O_Num] = '" & sqlEscape(Numero.O_Num) & "'"
                End If
            End If
            If Not Numero.Oculto.Trim.ToUpper = defaultValue.Oculto.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Oculto] = '" & sqlEscape(Numero.Oculto) & "'"
                Else
                    query = query & " AND [Oculto] = '" & sqlEscape(Numero.Oculto) & "'"
                End If
            End If
            ' The number is converted with CStr before sqlEscape and then concatenated without
            ' quotes, so it stays numeric in the SQL.
            If Not Numero.OrdenCalculo = defaultValue.OrdenCalculo Then
                If query.Trim = String.Empty Then
                    query = query & "[OrdenCalculo] = " & sqlEscape(CStr(Numero.OrdenCalculo))
                Else
                    query = query & " AND [OrdenCalculo] = " & sqlEscape(CStr(Numero.OrdenCalculo))
                End If
            End If
            If Not Numero.Page_Index = defaultValue.Page_Index Then
                If query.Trim = String.Empty Then
                    query = query & "[Page_Index] = " & Numero.Page_Index
                Else
                    query = query & " AND [Page_Index] = " & Numero.Page_Index
                End If
            End If
            If Not Numero.Plantilla = defaultValue.Plantilla Then
                If query.Trim = String.Empty Then
                    query = query & "[Plantilla] = " & Numero.Plantilla
                Else
                    query = query & " AND [Plantilla] = " & Numero.Plantilla
                End If
            End If
            If Not Numero.Rel_Def = defaultValue.Rel_Def Then
                If query.Trim = String.Empty Then
                    query = query & "[Rel_Def] = '" & sqlEscape(Numero.Rel_Def) & "'"
                Else
                    query = query & " AND [Rel_Def] = '" & sqlEscape(Numero.Rel_Def) & "'"
                End If
            End If
            If Not Numero.SoloLectura.Trim.ToUpper = defaultValue.SoloLectura.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nom_SoloL] = '" & sqlEscape(Numero.SoloLectura) & "'"
                Else
                    query = query & " AND [Nom_SoloL] = '" & sqlEscape(Numero.SoloLectura) & "'"
                End If
            End If
            If Not Numero.Tab_Bng = defaultValue.Tab_Bng Then
                If query.Trim = String.Empty Then
                    query = query & "[Tab_Bng] = " & Numero.Tab_Bng
                Else
                    query = query & " AND [Tab_Bng] = " & Numero.Tab_Bng
                End If
            End If
            ' Tipo_Sec is compared as a Char against the baseline's value and quoted in the clause
            ' when it differs.
            If Not Numero.Tipo_Sec = defaultValue.Tipo_Sec Then
                If query.Trim = String.Empty Then
                    query = query & "[Tipo_Sec] = '" & sqlEscape(Numero.Tipo_Sec) & "'"
                Else
                    query = query & " AND [Tipo_Sec] = '" & sqlEscape(Numero.Tipo_Sec) & "'"
                End If
            End If
            If Not Numero.Valida.Trim.ToUpper = defaultValue.Valida.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Valida] = '" & sqlEscape(Numero.Valida) & "'"
                Else
                    query = query & " AND [Valida] = '" & sqlEscape(Numero.Valida) & "'"
                End If
            End If
            If Not Numero.ValidacionEsp.Trim.ToUpper = defaultValue.ValidacionEsp.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[ValidacionEsp] = '" & sqlEscape(Numero.ValidacionEsp) & "'"
                Else
                    query = query & " AND [ValidacionEsp] = '" & sqlEscape(Numero.ValidacionEsp) & "'"
                End If
            End If
            ' Width is added only when it is not 112. That default is the only width this search
            ' cannot filter on.
            If Not Numero.Width = defaultValue.Width Then
                If query.Trim = String.Empty Then
                    query = query & "[Width] = " & Numero.Width
                Else
                    query = query & " AND [Width] = " & sqlEscape(CStr(Numero.Width))
                End If
            End If
            ' The base statement already has a WHERE, so the collected criteria are attached with
            ' a leading AND. With no criteria the query returns every row with a non-zero Id_Num.
            If Not query.Trim = String.Empty Then
                query = " AND " & query
            End If
            ' For example, Cve_Doc 5 and Nombre "Total" give: SELECT * FROM Doc_Num03 WHERE
            ' Id_Num<>0 AND [Cve_Doc] = 5 AND [Nombre] = 'Total'. SELECT * is needed because the
            ' DataRow constructor reads every column.
            Dim Consulta As String = "SELECT * FROM Doc_Num03 WHERE Id_Num<>0" & query
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Consulta, CONFIG.SystemConnectionString)
                ' An empty or Nothing result skips the Return. The function then falls through and
                ' returns Nothing, not an empty array.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The array starts with zero elements and grows by one for each row. Its order
                    ' is the order in which the DataTable returns the rows.
                    Dim arreglo(-1) As CLS_Doc_Num03
                    For Each row As DataRow In dt.Rows
                        ' ReDim Preserve to the current Length adds exactly one slot, and the next
                        ' line fills it. Each growth copies the existing elements.
                        ReDim Preserve arreglo(arreglo.Length)
                        arreglo(arreglo.Length - 1) = New CLS_Doc_Num03(row)
                    Next
                    Return arreglo
                End If
            Else
            ' A Nothing argument only writes a console message. The function then returns Nothing,
            ' the same result as finding no match.
            Console.WriteLine("No Valid data provided to make the search.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("An error ocurred while trying to find record for Numero. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Applies the same query-by-example filters as FindBy but reads only six columns, for
    ''' lightweight lists. Each result carries Id_Num, Dato_Num, Nombre, Tipo_Sec and Idx_Tab, and
    ''' every other property keeps its default. Calling Update on one of these objects would write
    ''' those defaults over the stored row, so load it by Id_Num before changing it.
    ''' </summary>
    Shared Function SimpleHelp_FindBy(Numero As CLS_Doc_Num03) As CLS_Doc_Num03()
        Dim query As String = String.Empty
        Try
        If Numero IsNot Nothing Then
        ' The same default-instance baseline as FindBy. Values equal to the defaults cannot be
        ' searched for.
        Dim defaultValue As New CLS_Doc_Num03()

            If Not Numero.C_Num = defaultValue.C_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[C_Num] = " & Numero.C_Num
                Else
                    query = query & " AND [C_Num] = " & Numero.C_Num
                End If
            End If
            ' Unlike FindBy, this version puts the Cmp_Binding, Cmp_Filtro, Cmp_Padre and CmpBase
            ' values inside single quotes. The same object can therefore produce different SQL in
            ' the two searches.
            If Not Numero.Cmp_Binding.Trim.ToUpper = defaultValue.Cmp_Binding.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Binding] = '" & sqlEscape(Numero.Cmp_Binding) & "'"
                Else
                    query = query & " AND [Cmp_Binding] = '" & sqlEscape(Numero.Cmp_Binding) & "'"
                End If
            End If
            If Not Numero.Cmp_Filtro.Trim.ToUpper = defaultValue.Cmp_Filtro.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Filtro] = '" & sqlEscape(Numero.Cmp_Filtro) & "'"
                Else
                    query = query & " AND [Cmp_Filtro] = '" & sqlEscape(Numero.Cmp_Filtro) & "'"
                End If
            End If
            If Not Numero.Cmp_Padre.Trim.ToUpper = defaultValue.Cmp_Padre.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Cmp_Padre] = '" & sqlEscape(Numero.Cmp_Padre) & "'"
                Else
                    query = query & " AND [Cmp_Padre] = '" & sqlEscape(Numero.Cmp_Padre) & "'"
                End If
            End If
            If Not Numero.CmpBase = defaultValue.CmpBase Then
                If query.Trim = String.Empty Then
                    query = query & "[CmpBase] = '" & sqlEscape(Numero.CmpBase) & "'"
                Else
                    query = query & " AND [CmpBase] = '" & sqlEscape(Numero.CmpBase) & "'"
                End If
            End If
            If Not Numero.Coord_X = defaultValue.Coord_X Then
                If query.Trim = String.Empty Then
                    query = query & "[Coord_X] = " & Numero.Coord_X
                Else
                    query = query & " AND [Coord_X] = " & Numero.Coord_X
                End If
            End If
            If Not Numero.Coord_Y = defaultValue.Coord_Y Then
                If query.Trim = String.Empty Then
                    query = query & "[Coord_Y] = " & Numero.Coord_Y
                Else
                    query = query & " AND [Coord_Y] = " & Numero.Coord_Y
                End If
            End If
            If Not Numero.Cve_Doc = defaultValue.Cve_Doc Then
                If query.Trim = String.Empty Then
                    query = query & "[Cve_Doc] = " & Numero.Cve_Doc
                Else
                    query = query & " AND [Cve_Doc] = " & Numero.Cve_Doc
                End If
            End If
            If Not Numero.Dato_Num.Trim.ToUpper = defaultValue.Dato_Num.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Dato_Num] = '" & sqlEscape(Numero.Dato_Num) & "'"
                Else
                    query = query & " AND [Dato_Num] = '" & sqlEscape(Numero.Dato_Num) & "'"
                End If
            End If
            If Not Numero.DefValue Is Nothing AndAlso Numero.DefValue.ToString().Trim.ToUpper() <> defaultValue.DefValue.ToString.Trim.ToUpper() Then
                If query.Trim = String.Empty Then
                    query = query & "[DefValue] = '" & sqlEscape(Numero.DefValue) & "'"
                Else
                    query = query & " AND [DefValue] = '" & sqlEscape(Numero.DefValue) & "'"
                End If
            End If
            If Not Numero.Documentacion.Trim.ToUpper = defaultValue.Documentacion.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Documentacion] = '" & sqlEscape(Numero.Documentacion) & "'"
                Else
                    query = query & " AND [Documentacion] = '" & sqlEscape(Numero.Documentacion) & "'"
                End If
            End If
            If Not Numero.Formula.Trim.ToUpper = defaultValue.Formula.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Formula] = '" & sqlEscape(Numero.Formula) & "'"
                Else
                    query = query & " AND [Formula] = '" & sqlEscape(Numero.Formula) & "'"
                End If
            End If
            If Not Numero.FuncionAutomatica.Trim.ToUpper = defaultValue.FuncionAutomatica.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[FuncionAutomatica] = '" & sqlEscape(Numero.FuncionAutomatica) & "'"
                Else
                    query = query & " AND [FuncionAutomatica] = '" & sqlEscape(Numero.FuncionAutomatica) & "'"
                End If
            End If
            If Not Numero.FuncionEsp.Trim.ToUpper = defaultValue.FuncionEsp.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[FuncionEsp] = '" & sqlEscape(Numero.FuncionEsp) & "'"
                Else
                    query = query & " AND [FuncionEsp] = '" & sqlEscape(Numero.FuncionEsp) & "'"
                End If
            End If
            If Not Numero.Id_Num = defaultValue.Id_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[Id_Num] = " & Numero.Id_Num
                Else
                    query = query & " AND [Id_Num] = " & Numero.Id_Num
                End If
            End If
            If Not Numero.Idx_Tab = defaultValue.Idx_Tab Then
                If query.Trim = String.Empty Then
                    query = query & "[Idx_Tab] = " & Numero.Idx_Tab
                Else
                    query = query & " AND [Idx_Tab] = " & Numero.Idx_Tab
                End If
            End If
            If Not Numero.Letra.Trim.ToUpper = defaultValue.Letra.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Letra] = '" & sqlEscape(Numero.Letra) & "'"
                Else
                    query = query & " AND [Letra] = '" & sqlEscape(Numero.Letra) & "'"
                End If
            End If
            If Not Numero.LinkBook = defaultValue.LinkBook Then
                If query.Trim = String.Empty Then
                    query = query & "[LinkBook] = " & Numero.LinkBook
                Else
                    query = query & " AND [LinkBook] = " & Numero.LinkBook
                End If
            End If
            If Not Numero.LinkVista = defaultValue.LinkVista Then
                If query.Trim = String.Empty Then
                    query = query & "[LinkVista] = " & Numero.LinkVista
                Else
                    query = query & " AND [LinkVista] = " & Numero.LinkVista
                End If
            End If
            If Not Numero.Llave.Trim.ToUpper = defaultValue.Llave.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Llave] = '" & sqlEscape(Numero.Llave) & "'"
                Else
                    query = query & " AND [Llave] = '" & sqlEscape(Numero.Llave) & "'"
                End If
            End If
            If Not Numero.Nom_Col.Trim.ToUpper = defaultValue.Nom_Col.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nom_Col] = '" & sqlEscape(Numero.Nom_Col) & "'"
                Else
                    query = query & " AND [Nom_Col] = '" & sqlEscape(Numero.Nom_Col) & "'"
                End If
            End If
            If Not Numero.Nombre.Trim.ToUpper() = defaultValue.Nombre.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nombre] = '" & sqlEscape(Numero.Nombre) & "'"
                Else
                    query = query & " AND [Nombre] = '" & sqlEscape(Numero.Nombre) & "'"
                End If
            End If
            If Not Numero.O_Num = defaultValue.O_Num Then
                If query.Trim = String.Empty Then
                    query = query & "[O_Num] = '" & sqlEscape(Numero.O_Num) & "'"
                Else
                    query = query & " AND [O_Num] = '" & sqlEscape(Numero.O_Num) & "'"
                End If
            End If
            If Not Numero.Oculto.Trim.ToUpper = defaultValue.Oculto.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Oculto] = '" & sqlEscape(Numero.Oculto) & "'"
                Else
                    query = query & " AND [Oculto] = '" & sqlEscape(Numero.Oculto) & "'"
                End If
            End If
            If Not Numero.OrdenCalculo = defaultValue.OrdenCalculo Then
                If query.Trim = String.Empty Then
                    query = query & "[OrdenCalculo] = " & sqlEscape(CStr(Numero.OrdenCalculo))
                Else
                    query = query & " AND [OrdenCalculo] = " & sqlEscape(CStr(Numero.OrdenCalculo))
                End If
            End If
            If Not Numero.Page_Index = defaultValue.Page_Index Then
                If query.Trim = String.Empty Then
                    query = query & "[Page_Index] = " & Numero.Page_Index
                Else
                    query = query & " AND [Page_Index] = " & Numero.Page_Index
                End If
            End If
            If Not Numero.Plantilla = defaultValue.Plantilla Then
                If query.Trim = String.Empty Then
                    query = query & "[Plantilla] = " & Numero.Plantilla
                Else
                    query = query & " AND [Plantilla] = " & Numero.Plantilla
                End If
            End If
            If Not Numero.Rel_Def = defaultValue.Rel_Def Then
                If query.Trim = String.Empty Then
                    query = query & "[Rel_Def] = '" & sqlEscape(Numero.Rel_Def) & "'"
                Else
                    query = query & " AND [Rel_Def] = '" & sqlEscape(Numero.Rel_Def) & "'"
                End If
            End If
            If Not Numero.SoloLectura.Trim.ToUpper = defaultValue.SoloLectura.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Nom_SoloL] = '" & sqlEscape(Numero.SoloLectura) & "'"
                Else
                    query = query & " AND [Nom_SoloL] = '" & sqlEscape(Numero.SoloLectura) & "'"
                End If
            End If
            If Not Numero.Tab_Bng = defaultValue.Tab_Bng Then
                If query.Trim = String.Empty Then
                    query = query & "[Tab_Bng] = " & Numero.Tab_Bng
                Else
                    query = query & " AND [Tab_Bng] = " & Numero.Tab_Bng
                End If
            End If
            If Not Numero.Tipo_Sec = defaultValue.Tipo_Sec Then
                If query.Trim = String.Empty Then
                    query = query & "[Tipo_Sec] = '" & sqlEscape(Numero.Tipo_Sec) & "'"
                Else
                    query = query & " AND [Tipo_Sec] = '" & sqlEscape(Numero.Tipo_Sec) & "'"
                End If
            End If
            If Not Numero.Valida.Trim.ToUpper = defaultValue.Valida.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[Valida] = '" & sqlEscape(Numero.Valida) & "'"
                Else
                    query = query & " AND [Valida] = '" & sqlEscape(Numero.Valida) & "'"
                End If
            End If
            If Not Numero.ValidacionEsp.Trim.ToUpper = defaultValue.ValidacionEsp.Trim.ToUpper Then
                If query.Trim = String.Empty Then
                    query = query & "[ValidacionEsp] = '" & sqlEscape(Numero.ValidacionEsp) & "'"
                Else
                    query = query & " AND [ValidacionEsp] = '" & sqlEscape(Numero.ValidacionEsp) & "'"
                End If
            End If
            If Not Numero.Width = defaultValue.Width Then
                If query.Trim = String.Empty Then
                    query = query & "[Width] = " & Numero.Width
                Else
                    query = query & " AND [Width] = " & sqlEscape(CStr(Numero.Width))
                End If
            End If
            If Not query.Trim = String.Empty Then
                query = " AND " & query
            End If
            ' Only the listed columns are fetched. C_Num is selected but not copied into the
            ' results.
            Dim Consulta As String = "SELECT Id_Num,Dato_Num,C_Num,Nombre,Tipo_Sec,Idx_Tab FROM Doc_Num03 WHERE Id_Num<>0" & query
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(Consulta, CONFIG.SystemConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The array is grown one row at a time, and Nothing is returned when the table
                    ' is empty, exactly as in FindBy.
                    Dim arreglo(-1) As CLS_Doc_Num03
                    For Each row As DataRow In dt.Rows
                        ReDim Preserve arreglo(arreglo.Length)
                        ' The object is filled field by field instead of through InitFromRow.
                        ' InitFromRow would index columns such as Cve_Doc or Actualiza that this
                        ' narrower SELECT does not return, and it would throw.
                        arreglo(arreglo.Length - 1) = New CLS_Doc_Num03()
                        With arreglo(arreglo.Length - 1)
                            ' Id_Num is converted without a NULL check, which relies on the key
                            ' column always having a value. Idx_Tab, below, is guarded.
                            .Id_Num = CInt(row("Id_Num"))
                            .Dato_Num = row("Dato_Num").ToString.Trim()
                            .Nombre = row("Nombre").ToString.Trim()
                            ' The section code is set through the Tipo_Sec property, and CChar
                            ' keeps only the first character of the trimmed text.
                            .Tipo_Sec = CChar(row("Tipo_Sec").ToString.Trim())
                            If Not IsDBNull(row("Idx_Tab")) Then
                                .Idx_Tab = CShort(row("Idx_Tab"))
                            End If
                        End With
                    Next
                    ' Every element has only the five copied fields set; the rest are the
                    ' constructor defaults.
                    Return arreglo
                End If
            Else
                ' A Nothing search object only writes a console message and yields Nothing.
                Console.WriteLine("No Valid data provided to make the search.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("An error ocurred while trying to find record for Numero. {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Turns a zero-based counter into a spreadsheet-style column letter. The values 0 to 25 give A
    ''' to Z, and larger values give two letters, the first from Counter \ 26 and the second from
    ''' Counter Mod 26.
    ''' </summary>
    Public Shared Function GetLetter(Counter As Short) As String
        Try
            ' The single-letter range: Chr(65) is "A", so for example 2 gives "C" and 25 gives
            ' "Z".
            If Counter >= 0 AndAlso Counter < 26 Then
                Return Chr(65 + Counter)
            Else
                ' For 27, M = 1 and Y = 1, giving Chr(65) & Chr(66) = "AB". For 26 the result is
                ' "AA", for 52 it is "BA", and for 701, where M = 26 and Y = 25, it is "ZZ".
                Dim M As UInt16 = CUShort(Counter \ 26)
                Dim Y As UInt16 = CUShort(Counter Mod 26)
                ' Chr(64 + M) makes M = 1 into "A", so the first letter counts whole groups of 26
                ' starting from A. The second letter uses the same offset of 65 as the
                ' single-letter case.
                Return Chr(64 + M) & Chr(65 + Y)
            End If
        Catch ex As Exception
            ' A negative counter reaches the Else branch. Its Mod result is negative, CUShort
            ' fails, and the failure comes back wrapped in this "Formato no valido." message.
            Dim msg As String = String.Format("Formato no valido.{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function
End Class
End Namespace
