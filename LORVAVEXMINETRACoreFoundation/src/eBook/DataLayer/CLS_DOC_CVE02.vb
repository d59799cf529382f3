Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.OleDb

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Reads and writes rows of the DOC_CVE02 table, each describing one template field, by turning
    ''' a CLS_TemplateFieldInfo into SQL text and back. Insert and Update build their statements
    ''' with GetInsertScript and GetUpdateScript and run them through SqlHelper on the
    ''' ConnectionString property. GetEntityObject and FindBy run SELECT statements and hand each
    ''' row to getCompoundSpreadsheet for mapping. The writers and the reader must agree on column
    ''' encodings: some flags are stored as 1/0, others as Si/No, and many text values are written
    ''' with a space on each side that the reader trims off. Each public function writes a failure
    ''' to the console and rethrows it as a new Exception whose message starts with the class and
    ''' method name.
    ''' </summary>
    Public Class CLS_DOC_CVE02

#Region "Constructor"

        ''' <summary>
        ''' Takes the connection string from the global configuration when one exists and is not
        ''' empty. Otherwise ConnectionString stays Nothing, and the caller must assign it before
        ''' any query or command in this class runs.
        ''' </summary>
        Sub New()

            'Get Default Connection String in Base DataLayer
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If


        End Sub

#End Region

#Region "Persistence"

        ''' <summary>
        ''' Passed to every SqlHelper call in this class, so each instance can work against its own
        ''' database.
        ''' </summary>
        Public Property ConnectionString As String

#Region "Executor"

        ''' <summary>
        ''' Builds one INSERT statement for a field by concatenating the entity's values in the same
        ''' order as the column list. Adding or removing a column therefore means editing both lists
        ''' together. The result is assigned through the function name. A Nothing argument raises an
        ''' exception instead of returning text. Because the method is Protected Friend and
        ''' Overridable, a derived class can supply a different statement, which Insert will then
        ''' run.
        ''' </summary>
        Protected Friend Overridable Function GetInsertScript(ByVal FieldInfo As CLS_TemplateFieldInfo) As String

            ' The null check comes before the With block because every member access inside it
            ' would fail on a Nothing entity.
            If Not FieldInfo Is Nothing Then
                With FieldInfo

                    ' TemplateId fills both TemplateID and BASE01_id, and FieldName fills both
                    ' FieldName and ReportLabel, because getCompoundSpreadsheet reads TemplateId
                    ' from BASE01_id and FieldName from ReportLabel. IsMandatory, Unique and
                    ' Definitive are written as 1 or 0, and the other flags as Si or No. Numeric
                    ' properties go in unquoted. Most text goes between "' " and " '", so a
                    ' Description of abc is stored as " abc ", which the reader trims back to abc.
                    ' BaseField is quoted like text, and the reader turns it back into a number
                    ' with Val.
                    GetInsertScript = "INSERT INTO [DOC_CVE02]([TemplateID],[Description],[HelpId],[IsMandatory],[Coord_X],[Coord_Y],[SectionType],[TabIndex],[Width],[FieldName],[ParentField],[FilterField],[BASE01_id],[BindingField],[IsKeyField],[BindingTable],[IsPassword],[Hide],[PasswordTable],[WebService],[Unique],[ReadOnly],[BaseField],[Definitive],[ReportLabel],[Documentation],[SpecialValidation],[SpecialFunction],[AutomaticSpecialFunction],[DefaultValue],[PageIndex],[EnvironmentVariable],[DisplayFormat],[ActualizaChecka],[FunctionInParameters],[FunctionOutParameters])  values(" & .TemplateId & ", ' " & sqlEscape(.Description) & " ', " & .HelpId & ", ' " & IIf(.IsMandatory, "1", "0") & " ', " & .Coord_X & ", " _
                                    & .Coord_Y & ", '" & _
                                     sqlEscape(.SectionType) & "', " & .TabIndex & ", " & .Width & ", ' " & _
                                     sqlEscape(.FieldName) & " ', ' " & _
                                     sqlEscape(.ParentField) & " ', ' " & _
                                     sqlEscape(.FilterField) & " ', " & _
                                     .TemplateId & ", ' " & _
                                     sqlEscape(.BindingField) & " ', ' " & IIf(.IsKeyField, "Si", "No") & " ', " & _
                                     .BindingTable & ", ' " & _
                                     IIf(.IsPassword, "Si", "No") & " ', ' " & IIf(.Hide, "Si", "No") & " ', " & _
                                     .PasswordTable & ", ' " & _
                                     sqlEscape(.WebService) & " ', ' " & IIf(.Unique, "1", "0") & " ', ' " & _
                                     IIf(.ReadOnly, "Si", "No") & " ', ' " & _
                                     .BaseField & " ', ' " & IIf(.Definitive, "1", "0") & " ', '" & _
                                     sqlEscape(.FieldName) & "', ' " & _
                                     sqlEscape(.Documentation) & " ', ' " & _
                                     sqlEscape(.SpecialValidation) & " ', ' " & _
                                     sqlEscape(.SpecialFunction) & " ', ' " & IIf(.AutomaticSpecialFunction, "Si", "No") & " ', ' " & _
                                     sqlEscape(.DefaultValue) & " ', " & _
                                     .PageIndex & ", " & _
                                     .EnvironmentVariable & ", ' " & _
                                     sqlEscape(.DisplayFormat) & " ', ' " & IIf(.ActualizaChecka, "Si", "No") & " ', ' " & _
                                     sqlEscape(.FunctionInParameters) & " ', ' " & _
                                     sqlEscape(.FunctionOutParameters) & " ' );"


                End With
            Else
                ' Raised outside any Try in this method, so Insert catches it and rethrows it as
                ' "Doc_CVE02.Insert Error: Doc_CVE02: You cannot insert a Empty or Null element."
                Throw New Exception("Doc_CVE02: You cannot insert a Empty or Null element.")
            End If

        End Function

        ''' <summary>
        ''' Runs the generated INSERT on ConnectionString and returns whatever the scalar call
        ''' yields, converted implicitly to Integer. The script sent holds only the INSERT statement
        ''' itself.
        ''' </summary>
        Public Function Insert(ByVal FieldInfo As CLS_TemplateFieldInfo) As Integer

            Try

                ' Formatting with "{0}" leaves the script unchanged, so the text sent is exactly
                ' what GetInsertScript built, including its closing semicolon.
                Dim sqlQuery As String = String.Format("{0}", GetInsertScript(FieldInfo))

                ' Any error from building the script or from the database is caught below. That
                ' covers a Nothing entity as well as a failed statement.
                Return SqlHelper.ExecuteScalar(sqlQuery, ConnectionString)


            Catch ex As Exception

                ' The inner message is kept in the new text, so the cause survives the wrapping,
                ' only now prefixed with this method's name.
                Dim message As String = String.Format("Doc_CVE02.Insert Error: {0}", ex.Message)

                ' Writing to the console happens before the rethrow, so the message is recorded
                ' even if the caller swallows the exception.
                Console.WriteLine(message)

                ' The new Exception carries only the message text. The original exception's type
                ' and stack trace are not attached as an inner exception, so callers cannot tell a
                ' database error from a Nothing argument except by reading the text.
                Throw New Exception(message)

            End Try

        End Function

        ''' <summary>
        ''' Returns two UPDATE statements in one string. The first rewrites every column of the rows
        ''' matched by TemplateID, SectionType and ReportLabel. The second copies the descriptive
        ''' and binding columns to the rows whose BaseField holds the ID of one of those rows. It
        ''' leaves their coordinates, tab order, width, page, visibility, read-only flag, default
        ''' value, environment variable and display format as they were.
        ''' </summary>
        Public Function GetUpdateScript(ByVal FieldInfo As CLS_TemplateFieldInfo) As String

            ' Both the Nothing check and string building sit inside the Try, so every failure here
            ' reaches the caller wrapped with this method's name.
            Try

                ' Because this is thrown inside the Try, a caller going through Update sees
                ' "Doc_CVE02.Update Error: Doc_CVE02.GetUpdateScript Error: Doc_CVE02.Update -->
                ' null FieldInfo."
                If FieldInfo Is Nothing Then Throw New Exception("Doc_CVE02.Update --> null FieldInfo.")

                With FieldInfo
                    ' The WHERE clauses use the entity's current values, so a field whose
                    ' TemplateId, SectionType or FieldName was changed in memory no longer matches
                    ' its stored row. The first statement sets those three columns to the same
                    ' values it filters on, so the second statement's subquery still finds the
                    ' same rows after the first has run. The reader accepts SI/NO for
                    ' AutomaticSpecialFunction, and the trailing space written in the second
                    ' statement, because it upper-cases and trims before comparing.
                    Dim script As String = "UPDATE " & _
                                                "[DOC_CVE02] " & _
                                           "SET " & _
                                                "[TemplateID] =" & .TemplateId & ", " & _
                                                "[Description]=' " & sqlEscape(.Description) & " ', " & _
                                                "[HelpId] = " & .HelpId & ", " & _
                                                "[IsMandatory] = " & IIf(.IsMandatory, 1, 0) & ", " & vbCrLf & _
                                                "[Coord_X] = " & .Coord_X & ", " & _
                                                "[Coord_Y] = " & .Coord_Y & ", " & _
                                                "[SectionType] ='" & sqlEscape(.SectionType) & "', " & _
                                                "[TabIndex] = " & .TabIndex & "," & _
                                                "[Width] = " & .Width & "," & _
                                                "[FieldName] =  ' " & sqlEscape(.FieldName) & " ', " & _
                                                "[ParentField] =' " & sqlEscape(.ParentField) & " ', " & _
                                                "[FilterField] = ' " & sqlEscape(.FilterField) & " ', " & _
                                                "[BASE01_id] = ' " & .TemplateId & " ', " & _
                                                "[BindingField] =' " & sqlEscape(.BindingField) & " ', " & _
                                                "[IsKeyField] = '" & IIf(.IsKeyField, "Si", "No") & "', " & _
                                                "[BindingTable] = " & .BindingTable & ", " & _
                                                "[IsPassword] = '" & IIf(.IsPassword, "Si", "No") & "'," & _
                                                "[Hide] = '" & IIf(.Hide, "Si", "No") & "'," & _
                                                "[PasswordTable] = " & .PasswordTable & "," & _
                                                "[WebService] = ' " & sqlEscape(.WebService) & " ', " & _
                                                "[Unique] = " & IIf(.Unique, "1", "0") & "," & _
                                                 "[ReadOnly] ='" & IIf(.ReadOnly, "Si", "No") & "', " & _
                                                "[BaseField] =  ' " & .BaseField & " ', " & _
                                                "[Definitive] = " & IIf(.Definitive, "1", "0") & "," & _
                                                "[ReportLabel] = '" & sqlEscape(.FieldName) & "', " & _
                                                "[Documentation] =  ' " & sqlEscape(.Documentation) & "'," & _
                                                "[SpecialValidation] = ' " & _
                                                sqlEscape(.SpecialValidation) & " ', " & _
                                                "[SpecialFunction] = ' " & _
                                                sqlEscape(.SpecialFunction) & " '," & _
                                                "[AutomaticSpecialFunction] = '" & IIf(.AutomaticSpecialFunction, "SI", "NO") & "', " & _
                                                "[DefaultValue] = '" & _
                                                sqlEscape(.DefaultValue) & " ', " & _
                                                "[PageIndex] = " & _
                                                .PageIndex & ", " & _
                                                "[EnvironmentVariable] = " & _
                                                .EnvironmentVariable & ", " & _
                                                "[DisplayFormat] = '" & _
                                                sqlEscape(.DisplayFormat) & " ', " & _
                                                "[FunctionInParameters] = '" & _
                                                sqlEscape(.FunctionInParameters) & " ', " & _
                                                "[FunctionOutParameters] = '" & _
                                                sqlEscape(.FunctionOutParameters) & " ' " & vbCrLf & _
                                           "WHERE " & _
                                                "[TemplateID]=" & .TemplateId & _
                                                " AND " & _
                                                "[SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND ReportLabel ='" & sqlEscape(.FieldName) & "';" & vbCrLf & _
                                           "UPDATE [DOC_CVE02] SET " & _
                                                "[Description]=' " & sqlEscape(.Description) & " ', " & _
                                                "[IsMandatory] = " & IIf(.IsMandatory, 1, 0) & ", " & _
                                                "[HelpId] = " & .HelpId & ", " & _
                                                "[ParentField] =' " & sqlEscape(.ParentField) & " ', " & _
                                                "[FilterField] = ' " & sqlEscape(.FilterField) & " ', " & _
                                                "[BindingField] =' " & sqlEscape(.BindingField) & " ', " & _
                                                "[IsKeyField] = '" & IIf(.IsKeyField, "Si", "No") & "', " & _
                                                "[BindingTable] = " & .BindingTable & ", " & _
                                                "[IsPassword] = '" & IIf(.IsPassword, "Si", "No") & "'," & _
                                                "[PasswordTable] = " & .PasswordTable & "," & _
                                                "[WebService] = ' " & sqlEscape(.WebService) & " ', " & _
                                                "[Unique] = " & IIf(.Unique, 1, 0) & "," & _
                                                "[Definitive] = " & IIf(.Definitive, 1, 0) & "," & _
                                                "[Documentation] =  ' " & sqlEscape(.Documentation) & "'," & _
                                                "[SpecialValidation] = ' " & sqlEscape(.SpecialValidation) & " ', " & _
                                                "[SpecialFunction] = ' " & sqlEscape(.SpecialFunction) & " '," & _
                                                "[AutomaticSpecialFunction] = '" & IIf(.AutomaticSpecialFunction, "Si", "No") & " ', " & _
                                                "[FunctionInParameters] = '" & _
                                                sqlEscape(.FunctionInParameters) & " ', " & _
                                                "[FunctionOutParameters] = '" & _
                                                sqlEscape(.FunctionOutParameters) & " ' " & vbCrLf & _
                                           "WHERE ReportLabel ='" & sqlEscape(.FieldName) & _
                                                "' AND [SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND [BaseField] IN (SELECT [ID] FROM [DOC_CVE02] WHERE [TemplateID]=" & .TemplateId & _
                                                " AND " & _
                                                "[SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND ReportLabel ='" & sqlEscape(.FieldName) & "')" & vbCrLf


                    ' The script ends with a line break and no semicolon after the second
                    ' statement. Update appends one before running it.
                    Return script

                End With

            Catch ex As Exception

                Dim message As String = String.Format("Doc_CVE02.GetUpdateScript Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function


        ''' <summary>
        ''' Produces the same two statements as the one-argument overload, but each is also limited
        ''' to base rows whose trimmed ActualizaChecka equals Si. In the first statement that is the
        ''' row itself. In the second it is the rows found by the subquery, so derived rows are
        ''' refreshed only from bases marked that way. Update never calls this overload, and neither
        ''' overload writes ActualizaChecka.
        ''' </summary>
        Public Function GetUpdateScript(ByVal FieldInfo As CLS_TemplateFieldInfo, ByVal byCheckaModule As Boolean) As String

            Try

                If FieldInfo Is Nothing Then Throw New Exception("Doc_CVE02.Update --> null FieldInfo.")

                With FieldInfo
                    ' LTRIM and RTRIM are needed because Insert stores the flag as " Si " with
                    ' surrounding spaces. Without the trim, rows written by Insert would not equal
                    ' 'Si' and would never be updated.
                    Dim script As String = "UPDATE " & _
                                                "[DOC_CVE02] " & _
                                           "SET " & _
                                                "[TemplateID] =" & .TemplateId & ", " & _
                                                "[Description]=' " & sqlEscape(.Description) & " ', " & _
                                                "[HelpId] = " & .HelpId & ", " & _
                                                "[IsMandatory] = " & IIf(.IsMandatory, 1, 0) & ", " & vbCrLf & _
                                                "[Coord_X] = " & .Coord_X & ", " & _
                                                "[Coord_Y] = " & .Coord_Y & ", " & _
                                                "[SectionType] ='" & sqlEscape(.SectionType) & "', " & _
                                                "[TabIndex] = " & .TabIndex & "," & _
                                                "[Width] = " & .Width & "," & _
                                                "[FieldName] =  ' " & sqlEscape(.FieldName) & " ', " & _
                                                "[ParentField] =' " & sqlEscape(.ParentField) & " ', " & _
                                                "[FilterField] = ' " & sqlEscape(.FilterField) & " ', " & _
                                                "[BASE01_id] = ' " & .TemplateId & " ', " & _
                                                "[BindingField] =' " & sqlEscape(.BindingField) & " ', " & _
                                                "[IsKeyField] = '" & IIf(.IsKeyField, "Si", "No") & "', " & _
                                                "[BindingTable] = " & .BindingTable & ", " & _
                                                "[IsPassword] = '" & IIf(.IsPassword, "Si", "No") & "'," & _
                                                "[Hide] = '" & IIf(.Hide, "Si", "No") & "'," & _
                                                "[PasswordTable] = " & .PasswordTable & "," & _
                                                "[WebService] = ' " & sqlEscape(.WebService) & " ', " & _
                                                "[Unique] = " & IIf(.Unique, "1", "0") & "," & _
                                                 "[ReadOnly] ='" & IIf(.ReadOnly, "Si", "No") & "', " & _
                                                "[BaseField] =  ' " & .BaseField & " ', " & _
                                                "[Definitive] = " & IIf(.Definitive, "1", "0") & "," & _
                                                "[ReportLabel] = '" & sqlEscape(.FieldName) & "', " & _
                                                "[Documentation] =  ' " & sqlEscape(.Documentation) & "'," & _
                                                "[SpecialValidation] = ' " & _
                                                sqlEscape(.SpecialValidation) & " ', " & _
                                                "[SpecialFunction] = ' " & _
                                                sqlEscape(.SpecialFunction) & " '," & _
                                                "[AutomaticSpecialFunction] = '" & IIf(.AutomaticSpecialFunction, "SI", "NO") & "', " & _
                                                "[DefaultValue] = '" & _
                                                sqlEscape(.DefaultValue) & " ', " & _
                                                "[PageIndex] = " & _
                                                .PageIndex & ", " & _
                                                "[EnvironmentVariable] = " & _
                                                .EnvironmentVariable & ", " & _
                                                "[DisplayFormat] = '" & _
                                                sqlEscape(.DisplayFormat) & " ', " & _
                                                "[FunctionInParameters] = '" & _
                                                sqlEscape(.FunctionInParameters) & " ', " & _
                                                "[FunctionOutParameters] = '" & _
                                                sqlEscape(.FunctionOutParameters) & " ' " & vbCrLf & _
                                           "WHERE " & _
                                                "[TemplateID]=" & .TemplateId & _
                                                " AND " & _
                                                "[SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND ReportLabel ='" & sqlEscape(.FieldName) & "'" & " AND LTRIM(RTRIM([ActualizaChecka])) = " & "'Si';" & vbCrLf & _
                                           "UPDATE [DOC_CVE02] SET " & _
                                                "[Description]=' " & sqlEscape(.Description) & " ', " & _
                                                "[IsMandatory] = " & IIf(.IsMandatory, 1, 0) & ", " & _
                                                "[HelpId] = " & .HelpId & ", " & _
                                                "[ParentField] =' " & sqlEscape(.ParentField) & " ', " & _
                                                "[FilterField] = ' " & sqlEscape(.FilterField) & " ', " & _
                                                "[BindingField] =' " & sqlEscape(.BindingField) & " ', " & _
                                                "[IsKeyField] = '" & IIf(.IsKeyField, "Si", "No") & "', " & _
                                                "[BindingTable] = " & .BindingTable & ", " & _
                                                "[IsPassword] = '" & IIf(.IsPassword, "Si", "No") & "'," & _
                                                "[PasswordTable] = " & .PasswordTable & "," & _
                                                "[WebService] = ' " & sqlEscape(.WebService) & " ', " & _
                                                "[Unique] = " & IIf(.Unique, 1, 0) & "," & _
                                                "[Definitive] = " & IIf(.Definitive, 1, 0) & "," & _
                                                "[Documentation] =  ' " & sqlEscape(.Documentation) & "'," & _
                                                "[SpecialValidation] = ' " & sqlEscape(.SpecialValidation) & " ', " & _
                                                "[SpecialFunction] = ' " & sqlEscape(.SpecialFunction) & " '," & _
                                                "[AutomaticSpecialFunction] = '" & IIf(.AutomaticSpecialFunction, "Si", "No") & " ', " & _
                                                "[FunctionInParameters] = '" & _
                                                sqlEscape(.FunctionInParameters) & " ', " & _
                                                "[FunctionOutParameters] = '" & _
                                                sqlEscape(.FunctionOutParameters) & " ' " & vbCrLf & _
                                           "WHERE ReportLabel ='" & sqlEscape(.FieldName) & _
                                                "' AND [SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND [BaseField] IN (SELECT [ID] FROM [DOC_CVE02] WHERE [TemplateID]=" & .TemplateId & _
                                                " AND " & _
                                                "[SectionType]='" & sqlEscape(.SectionType) & _
                                                "' AND ReportLabel ='" & sqlEscape(.FieldName) & "'" & " AND LTRIM(RTRIM([ActualizaChecka])) = " & "'Si')" & vbCrLf

                    Return script

                End With

            Catch ex As Exception

                Dim message As String = String.Format("Doc_CVE02.GetUpdateScript Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

        ''' <summary>
        ''' Builds the script with the one-argument GetUpdateScript, so the ActualizaChecka filter
        ''' is never applied on this path. It then runs both statements in a single ExecuteNonQuery
        ''' call. The integer returned is whatever SqlHelper reports for that batch.
        ''' </summary>
        Public Function Update(ByVal FieldInfo As CLS_TemplateFieldInfo) As Integer

            Try

                ' The appended semicolon closes the second statement, which GetUpdateScript leaves
                ' unterminated. The first statement already ends with one.
                Dim sqlQuery As String = GetUpdateScript(FieldInfo) & ";"

                ' Both UPDATE statements go to the database in one call. If the first fails, the
                ' error surfaces here wrapped as "Doc_CVE02.Update Error: ...".
                Return SqlHelper.ExecuteNonQuery(sqlQuery, ConnectionString)

            Catch ex As Exception

                ' Errors from GetUpdateScript arrive here already wrapped once, so their message
                ' carries both prefixes.
                Dim message As String = String.Format("Doc_CVE02.Update Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

        ''' <summary>
        ''' Removes only the row whose Id equals the argument. The statement itself does nothing to
        ''' rows whose BaseField refers to that Id, so those derived rows stay in the table.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer

            Try

                ' The Integer parameter is formatted directly into the text. Because it can only
                ' hold digits and a sign, the statement keeps the form DELETE FROM Doc_Cve02 WHERE
                ' Id=42.
                Dim sqlQuery As String = String.Format("DELETE FROM Doc_Cve02 WHERE Id={0}", Id)

                ' Returns the count SqlHelper reports. When no row has that Id, the statement
                ' still succeeds, and no exception is raised for a missing row.
                Return SqlHelper.ExecuteNonQuery(sqlQuery, ConnectionString)


            Catch ex As Exception

                Dim message As String = String.Format("Doc_CVE02.Delete Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

#End Region

#Region "GetObject"

        ''' <summary>
        ''' Loads one field by ID and maps the first returned row through getCompoundSpreadsheet.
        ''' When no row matches, control leaves the Try without reaching a Return, so the function
        ''' yields Nothing, and callers must check for it before using the result.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id_Cve02 As Integer) As CLS_TemplateFieldInfo

            Try

                ' SELECT * is required because getCompoundSpreadsheet reads every column by name
                ' and fails on any that is missing from the row.
                Dim sqlQuery As String = "Select * from [DOC_CVE02] where Id = " & Id_Cve02

                ' Any database error raised here is caught below and rethrown with the
                ' GetEntityObject prefix.
                Dim DataTable As DataTable = SqlHelper.ExecuteDatatable(sqlQuery, ConnectionString)

                ' Guards against a Nothing table from SqlHelper as well as an empty one, so
                ' neither case throws.
                Dim hasElements As Boolean = DataTable IsNot Nothing AndAlso DataTable.Rows.Count > 0

                If hasElements = True Then

                    ' Only the first row is used. ID is expected to identify a single row, so any
                    ' further rows would be ignored.
                    Return getCompoundSpreadsheet(DataTable.Rows(0))

                End If

            Catch ex As Exception

                ' Mapping errors from getCompoundSpreadsheet arrive already wrapped, giving a
                ' message such as "Doc_CVE02.GetEntityObject Error: Doc_CVE02.getSpreadsheet
                ' Error: ...".
                Dim message As String = String.Format("Doc_CVE02.GetEntityObject Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

        ''' <summary>
        ''' Maps one DataRow into a new CLS_TemplateFieldInfo. Numeric columns are copied only when
        ''' not DBNull, so a null column leaves the property at the new object's starting value.
        ''' Flags are only ever set to True, never assigned False. Text columns go through ToString
        ''' and Trim, which turns DBNull into an empty string and strips the spaces Insert adds
        ''' around values. The row must contain every column named here, which is why
        ''' SimpleHelp_FindBy maps its reduced rows itself.
        ''' </summary>
        Private Function getCompoundSpreadsheet(ByVal datarw As DataRow) As CLS_TemplateFieldInfo

            Try

                Dim hasElements As Boolean = datarw IsNot Nothing

                If hasElements = True Then

                    ' A fresh object per row, so nothing carries over between rows when FindBy
                    ' maps a whole result set.
                    Dim cs As CLS_TemplateFieldInfo = New CLS_TemplateFieldInfo

                    With cs

                        ' Each numeric column follows the same pattern: test for DBNull first,
                        ' then assign. Assigning DBNull directly to a numeric property would
                        ' throw.
                        Dim hasId As Boolean = Not IsDBNull(datarw.Item("ID"))

                        If hasId = True Then

                            .Id = datarw.Item("ID")

                        End If

                        ' A fixed tag set on every object loaded from this table. No column is
                        ' read for it.
                        .FieldType = "CLS_ATTRIB"

                        ' TemplateId is read from BASE01_id, not TemplateID. Insert and Update
                        ' write the same value to both columns, so for rows written by this class
                        ' either one holds it.
                        Dim hasTemplateId As Boolean = Not IsDBNull(datarw.Item("BASE01_id"))

                        If hasTemplateId = True Then

                            .TemplateId = datarw.Item("BASE01_id")

                        End If

                        ' Trim removes the spaces Insert and Update wrap around Description, so a
                        ' stored " abc " comes back as abc.
                        .Description = (datarw.Item("Description")).ToString.Trim

                        Dim hasHelp As Boolean = Not IsDBNull(datarw.Item("HelpId"))

                        If hasHelp = True Then

                            .HelpId = datarw.Item("HelpId")

                        End If

                        ' IsMandatory uses the 1/0 encoding. Insert's " 1 " and Update's unquoted
                        ' 1 both trim to "1". Anything else, including DBNull, leaves the flag
                        ' unset.
                        If (datarw.Item("IsMandatory")).ToString.Trim = "1" Then

                            .IsMandatory = True

                        End If

                        Dim hasX As Boolean = Not IsDBNull(datarw.Item("Coord_X"))

                        If hasX = True Then

                            .Coord_X = datarw.Item("Coord_X")

                        End If

                        Dim hasY As Boolean = Not IsDBNull(datarw.Item("Coord_Y"))

                        If hasY = True Then

                            .Coord_Y = datarw.Item("Coord_Y")

                        End If

                        ' SectionType is written without surrounding spaces, but it is trimmed
                        ' here like the other text columns.
                        .SectionType = (datarw.Item("SectionType")).ToString.Trim

                        Dim hasTabIndex As Boolean = Not IsDBNull(datarw.Item("TabIndex"))

                        If hasTabIndex = True Then

                            .TabIndex = datarw.Item("TabIndex")

                        End If

                        Dim hasWidth As Boolean = Not IsDBNull(datarw.Item("Width"))

                        If hasWidth = True Then

                            .Width = datarw.Item("Width")

                        End If

                        ' ParentField, FilterField and BindingField are stored wrapped in spaces
                        ' and trimmed here, which restores the value the caller passed in.
                        .ParentField = (datarw.Item("ParentField")).ToString().Trim()
                        .FilterField = (datarw.Item("FilterField")).ToString.Trim
                        .BindingField = (datarw.Item("BindingField")).ToString.Trim

                        ' Si/No flags are compared after ToUpper, so Si, SI and si all count. That
                        ' matches the SI written for AutomaticSpecialFunction by the first update
                        ' statement.
                        If (datarw.Item("IsKeyField")).ToString.Trim().ToUpper() = "SI" Then

                            .IsKeyField = True

                        End If

                        ' BindingTable and PasswordTable are written unquoted as numbers and read
                        ' back only when the column is not null.
                        Dim hasBindingTable As Boolean = Not IsDBNull(datarw.Item("BindingTable"))

                        If hasBindingTable = True Then

                            .BindingTable = datarw.Item("BindingTable")

                        End If

                        ' Both IsPassword and Hide use the Si/No encoding. A null or empty column
                        ' leaves the flag at the object's starting value.
                        If (datarw.Item("IsPassword")).ToString.Trim().ToUpper() = "SI" Then

                            .IsPassword = True

                        End If


                        If (datarw.Item("Hide")).ToString.Trim().ToUpper() = "SI" Then

                            .Hide = True

                        End If

                        ' ActualizaChecka is read here, but neither GetUpdateScript overload
                        ' writes it, so its stored value is the one the row received when it was
                        ' inserted.
                        If (datarw.Item("ActualizaChecka")).ToString.Trim().ToUpper() = "SI" Then

                            .ActualizaChecka = True

                        End If

                        ' Same DBNull guard as the other numeric columns.
                        Dim hasPasswordTable As Boolean = Not IsDBNull(datarw.Item("PasswordTable"))

                        If hasPasswordTable = True Then

                            .PasswordTable = datarw.Item("PasswordTable")

                        End If

                        ' WebService is stored between spaces and trimmed back here.
                        .WebService = (datarw.Item("WebService")).ToString.Trim

                        ' Unique and Definitive use the 1/0 encoding, unlike most other flags. The
                        ' check is on the trimmed text, so " 1 " from Insert matches.
                        If (datarw.Item("Unique")).ToString.Trim() = "1" Then

                            .Unique = True

                        End If

                        ' ReadOnly uses Si/No. Insert and the first update statement write it, but
                        ' the second update statement does not, so derived rows keep their own
                        ' value.
                        If (datarw.Item("ReadOnly")).ToString.Trim().ToUpper() = "SI" Then

                            .ReadOnly = True

                        End If

                        ' Val converts the trimmed text to a number. " 12 " gives 12, while an
                        ' empty string (including DBNull after ToString) gives 0, and text that
                        ' does not start with digits also gives 0.
                        .BaseField = Val((datarw.Item("BaseField")).ToString.Trim)

                        ' Definitive follows the same 1/0 rule as Unique.
                        If (datarw.Item("Definitive")).ToString.Trim() = "1" Then

                            .Definitive = True

                        End If

                        ' FieldName comes from ReportLabel, the column that Insert and Update fill
                        ' from FieldName and that GetUpdateScript matches on. The FieldName column
                        ' itself is not read.
                        .FieldName = (datarw.Item("ReportLabel")).ToString.Trim
                        ' Documentation, SpecialValidation and SpecialFunction are stored between
                        ' spaces and trimmed back to the caller's text.
                        .Documentation = (datarw.Item("Documentation")).ToString.Trim
                        .SpecialValidation = (datarw.Item("SpecialValidation")).ToString.Trim
                        .SpecialFunction = (datarw.Item("SpecialFunction")).ToString.Trim

                        ' Case-insensitive, so both the Si from Insert and the SI from the first
                        ' update statement set the flag.
                        If (datarw.Item("AutomaticSpecialFunction")).ToString.Trim.ToUpper = "SI" Then

                            .AutomaticSpecialFunction = True

                        End If

                        ' DefaultValue is trimmed like the other text columns, so any leading or
                        ' trailing spaces a caller intended are lost on reload.
                        .DefaultValue = (datarw.Item("DefaultValue")).ToString.Trim


                        ' PageIndex and EnvironmentVariable are numeric columns guarded against
                        ' DBNull like the others.
                        Dim hasPageIndex As Boolean = Not IsDBNull(datarw.Item("PageIndex"))

                        If hasPageIndex = True Then

                            .PageIndex = datarw.Item("PageIndex")

                        End If


                        Dim hasEnvironmentVariable As Boolean = Not IsDBNull(datarw.Item("EnvironmentVariable"))

                        If hasEnvironmentVariable = True Then

                            .EnvironmentVariable = datarw.Item("EnvironmentVariable")

                        End If

                        ' These text columns are written with a trailing space by the update
                        ' scripts and trimmed back here.
                        .DisplayFormat = (datarw.Item("DisplayFormat")).ToString.Trim
                        .FunctionInParameters = (datarw.Item("FunctionInParameters")).ToString.Trim
                        .FunctionOutParameters = (datarw.Item("FunctionOutParameters")).ToString.Trim


                    End With

                    ' Reached only for a non-Nothing row whose columns all read without error.
                    Return cs

                Else

                    ' Thrown inside the Try, so it is caught below and rethrown as
                    ' "Doc_CVE02.getSpreadsheet Error: Doc_CVE02.getSpreadsheet Error: Null
                    ' element!".
                    Throw New Exception("Doc_CVE02.getSpreadsheet Error: Null element!")

                End If


            Catch ex As Exception

                ' Also catches errors from reading a column that the row does not contain, and
                ' from converting a column value to its property type.
                Dim message As String = String.Format("Doc_CVE02.getSpreadsheet Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

#End Region

#Region "FindBy"

        ''' <summary>
        ''' Builds a query by example. Each property of Clave that differs from the same property on
        ''' a freshly constructed CLS_TemplateFieldInfo adds one condition, and the conditions are
        ''' joined with OR, so a row is returned when any one set property matches. Text properties
        ''' use LIKE '%...%' for a substring match, and numbers use equality. When nothing differs,
        ''' no WHERE clause is added and every row is returned. A Nothing Clave only writes a
        ''' console line, after which the function yields Nothing.
        ''' </summary>
        Public Function FindBy(ByVal Clave As CLS_TemplateFieldInfo) As List(Of CLS_TemplateFieldInfo)

            Try

                Dim hasnotnull As Boolean = Clave IsNot Nothing

                If hasnotnull Then

                    ' The default object defines what counts as unset. A property becomes a filter
                    ' only when it differs from a new instance's value, so a caller can never
                    ' search for that default value itself.
                    Dim o As New CLS_TemplateFieldInfo
                    Dim where As String = String.Empty
                    ' HelpId is tested first, so when it is set it always opens the condition list
                    ' without a leading OR.
                    Dim dif As Boolean = Clave.HelpId <> o.HelpId

                    If dif Then

                        ' The emptiness check decides whether the condition needs an OR in front
                        ' of it. Only the first condition added goes in without one.
                        If where.Trim = String.Empty Then

                            where = where & " HelpId = " & Clave.HelpId

                        Else

                            where = where & " OR HelpId = " & Clave.HelpId

                        End If


                    End If

                    ' String.Compare with ignoreCase True means a Description differing from the
                    ' default only in letter case counts as unset. Single quotes are doubled
                    ' before insertion, so a'b becomes a''b inside the LIKE pattern. Any % or _ in
                    ' the value keeps its LIKE wildcard meaning.
                    If String.Compare(Clave.Description, o.Description, True) <> 0 Then


                        If where.Trim = String.Empty Then

                            where += String.Format(" Description LIKE '%{0}%' ", Replace(Clave.Description, "'", "''"))

                        Else

                            where += String.Format(" OR Description LIKE '%{0}%' ", Replace(Clave.Description, "'", "''"))

                        End If

                    End If


                    ' BindingField, FilterField and ParentField follow the same case-insensitive
                    ' test and substring match as Description.
                    If String.Compare(Clave.BindingField, o.BindingField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" BindingField LIKE '%{0}%' ", Replace(Clave.BindingField, "'", "''"))
                        Else
                            where += String.Format(" OR BindingField LIKE '%{0}%' ", Replace(Clave.BindingField, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.FilterField, o.FilterField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" FilterField LIKE '%{0}%' ", Replace(Clave.FilterField, "'", "''"))
                        Else
                            where += String.Format(" OR FilterField LIKE '%{0}%' ", Replace(Clave.FilterField, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.ParentField, o.ParentField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" ParentField LIKE '%{0}%' ", Replace(Clave.ParentField, "'", "''"))
                        Else
                            where += String.Format(" OR ParentField LIKE '%{0}%' ", Replace(Clave.ParentField, "'", "''"))
                        End If

                    End If

                    ' BaseField is numeric on the entity but matched with LIKE, so the number is
                    ' compared as text. A BaseField of 1 also matches stored values containing
                    ' that digit, such as 10 or 21.
                    If Clave.BaseField <> o.BaseField Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" BaseField LIKE '%{0}%' ", Clave.BaseField)
                        Else
                            where += String.Format(" OR BaseField LIKE '%{0}%' ", Clave.BaseField)
                        End If

                    End If

                    ' Coordinates are matched exactly, and only when they differ from the defaults
                    ' of a new object.
                    If Clave.Coord_X <> o.Coord_X Then

                        If where.Trim = String.Empty Then
                            where += " Coord_X = " & Clave.Coord_X
                        Else
                            where += " OR Coord_X = " & Clave.Coord_X
                        End If

                    End If

                    If Clave.Coord_Y <> o.Coord_Y Then

                        If where.Trim = String.Empty Then
                            where += " Coord_Y = " & Clave.Coord_Y
                        Else
                            where += " OR Coord_Y = " & Clave.Coord_Y
                        End If

                    End If

                    ' TemplateId is filtered through BASE01_id, the column getCompoundSpreadsheet
                    ' reads it from.
                    If Clave.TemplateId <> o.TemplateId Then

                        If where.Trim = String.Empty Then
                            where += " BASE01_id = " & Clave.TemplateId
                        Else
                            where += " OR BASE01_id = " & Clave.TemplateId
                        End If

                    End If

                    ' DefaultValue is checked for Nothing first, so only a non-Nothing value can
                    ' become a filter. The other text properties go straight to String.Compare.
                    If Clave.DefaultValue IsNot Nothing Then

                        If String.Compare(Clave.DefaultValue, o.DefaultValue, True) <> 0 Then


                            If where.Trim = String.Empty Then
                                where += String.Format(" DefaultValue LIKE '%{0}%' ", Replace(Clave.DefaultValue, "'", "''"))
                            Else
                                where += String.Format(" OR DefaultValue LIKE '%{0}%' ", Replace(Clave.DefaultValue, "'", "''"))
                            End If

                        End If

                    End If

                    ' Documentation, SpecialFunction and SpecialValidation use the same
                    ' case-insensitive test and quoted substring match.
                    If String.Compare(Clave.Documentation, o.Documentation, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" Documentation LIKE '%{0}%' ", Replace(Clave.Documentation, "'", "''"))
                        Else
                            where += String.Format(" OR Documentation LIKE '%{0}%' ", Replace(Clave.Documentation, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.SpecialFunction, o.SpecialFunction, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" SpecialFunction LIKE '%{0}%' ", Replace(Clave.SpecialFunction, "'", "''"))
                        Else
                            where += String.Format(" OR SpecialFunction LIKE '%{0}%' ", Replace(Clave.SpecialFunction, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.SpecialValidation, o.SpecialValidation, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" SpecialValidation LIKE '%{0}%' ", Replace(Clave.SpecialValidation, "'", "''"))
                        Else
                            where += String.Format(" OR SpecialValidation LIKE '%{0}%' ", Replace(Clave.SpecialValidation, "'", "''"))
                        End If

                    End If

                    ' Id, TabIndex, PageIndex, BindingTable and PasswordTable are exact numeric
                    ' matches added under the same default rule.
                    If Clave.Id <> o.Id Then

                        If where.Trim = String.Empty Then
                            where += " Id = " & Clave.Id
                        Else
                            where = where & " OR ID = " & Clave.Id
                        End If

                    End If

                    If Clave.TabIndex <> o.TabIndex Then

                        If where.Trim = String.Empty Then
                            where += " TabIndex = " & Clave.TabIndex
                        Else
                            where = where & " OR TabIndex = " & Clave.TabIndex
                        End If

                    End If


                    ' FieldName is searched in ReportLabel, the same column getCompoundSpreadsheet
                    ' reads it from.
                    If String.Compare(Clave.FieldName, o.FieldName, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" ReportLabel LIKE '%{0}%' ", Replace(Clave.FieldName, "'", "''"))
                        Else
                            where += String.Format(" OR ReportLabel LIKE '%{0}%' ", Replace(Clave.FieldName, "'", "''"))
                        End If
                    End If

                    If Clave.PageIndex <> o.PageIndex Then

                        If where.Trim = String.Empty Then
                            where = where & " PageIndex = " & Clave.PageIndex
                        Else
                            where = where & " OR PageIndex = " & Clave.PageIndex
                        End If

                    End If

                    If Clave.BindingTable <> o.BindingTable Then

                        If where.Trim = String.Empty Then
                            where = where & " BindingTable = " & Clave.BindingTable
                        Else
                            where = where & " OR BindingTable = " & Clave.BindingTable
                        End If

                    End If

                    If Clave.PasswordTable <> o.PasswordTable Then

                        If where.Trim = String.Empty Then
                            where = where & " PasswordTable = " & Clave.PasswordTable
                        Else
                            where = where & " OR PasswordTable = " & Clave.PasswordTable
                        End If

                    End If


                    ' SectionType is compared with the <> operator rather than String.Compare with
                    ' ignoreCase. It is an exact match instead of a LIKE pattern, with quotes
                    ' doubled.
                    If Clave.SectionType <> o.SectionType Then

                        If where.Trim() = String.Empty Then
                            where += String.Format(" SectionType = '{0}' ", Replace(Clave.SectionType, "'", "''"))
                        Else
                            where += String.Format(" OR SectionType = '{0}' ", Replace(Clave.SectionType, "'", "''"))
                        End If

                    End If

                    If Clave.Width <> o.Width Then

                        If where.Trim = String.Empty Then
                            where = where & " Width = " & Clave.Width
                        Else
                            where += String.Format(" OR Width = '{0}' ", Clave.Width)
                        End If
                    End If

                    ' The WHERE keyword is added only when there is at least one condition.
                    ' Otherwise the SELECT below stays unfiltered and returns the whole table.
                    If where.Trim <> String.Empty Then

                        where = " WHERE " & where

                    End If


                    ' With only HelpId 7 and Description Total set, this becomes SELECT * FROM
                    ' DOC_CVE02  WHERE  HelpId = 7 OR Description LIKE '%Total%', which matches
                    ' rows satisfying either condition.
                    Dim sql As String = "SELECT * FROM DOC_CVE02 " & where

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                    ' Created before the row check, so a search that finds nothing returns an
                    ' empty list rather than Nothing.
                    Dim l As New List(Of CLS_TemplateFieldInfo)

                    ' Guards against a Nothing table as well as an empty one.
                    Dim hasElements As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0

                    If hasElements Then

                        ' Each row goes through getCompoundSpreadsheet, so a single row that fails
                        ' to map aborts the whole search with "Doc_CVE02.FindBy Error:
                        ' Doc_CVE02.getSpreadsheet Error: ..." instead of skipping that row.
                        For Each elmnt As DataRow In dt.Rows

                            l.Add(getCompoundSpreadsheet(elmnt))

                        Next

                    End If

                    Return l

                Else

                    ' Only a message is written on this path. No value is returned, so the caller
                    ' receives Nothing and must handle it.
                    Console.WriteLine("The query is returning all the elements of the row.")

                End If

            Catch ex As Exception

                Dim message As String = String.Format("Doc_CVE02.FindBy Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function


        ''' <summary>
        ''' Builds the same OR-joined WHERE text as FindBy, condition for condition, so a change to
        ''' one search should be mirrored in the other. It selects only six columns and fills
        ''' lightweight objects with ID, Description, FieldName, SectionType and TabIndex, while the
        ''' other properties keep their defaults. Unlike FindBy, a Nothing Clave throws instead of
        ''' returning Nothing.
        ''' </summary>
        Public Function SimpleHelp_FindBy(ByVal Clave As CLS_TemplateFieldInfo) As List(Of CLS_TemplateFieldInfo)

            Try

                Dim hasnotnull As Boolean = Clave IsNot Nothing

                If hasnotnull Then

                    ' The default instance again marks which properties are unset and therefore
                    ' left out of the filter.
                    Dim o As New CLS_TemplateFieldInfo
                    Dim where As String = String.Empty
                    Dim dif As Boolean = Clave.HelpId <> o.HelpId

                    If dif Then

                        If where.Trim = String.Empty Then

                            where = where & " HelpId = " & Clave.HelpId

                        Else

                            where = where & " OR HelpId = " & Clave.HelpId

                        End If


                    End If

                    If String.Compare(Clave.Description, o.Description, True) <> 0 Then


                        If where.Trim = String.Empty Then

                            where += String.Format(" Description LIKE '%{0}%' ", Replace(Clave.Description, "'", "''"))

                        Else

                            where += String.Format(" OR Description LIKE '%{0}%' ", Replace(Clave.Description, "'", "''"))

                        End If

                    End If


                    If String.Compare(Clave.BindingField, o.BindingField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" BindingField LIKE '%{0}%' ", Replace(Clave.BindingField, "'", "''"))
                        Else
                            where += String.Format(" OR BindingField LIKE '%{0}%' ", Replace(Clave.BindingField, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.FilterField, o.FilterField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" FilterField LIKE '%{0}%' ", Replace(Clave.FilterField, "'", "''"))
                        Else
                            where += String.Format(" OR FilterField LIKE '%{0}%' ", Replace(Clave.FilterField, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.ParentField, o.ParentField, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" ParentField LIKE '%{0}%' ", Replace(Clave.ParentField, "'", "''"))
                        Else
                            where += String.Format(" OR ParentField LIKE '%{0}%' ", Replace(Clave.ParentField, "'", "''"))
                        End If

                    End If

                    If Clave.BaseField <> o.BaseField Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" BaseField LIKE '%{0}%' ", Clave.BaseField)
                        Else
                            where += String.Format(" OR BaseField LIKE '%{0}%' ", Clave.BaseField)
                        End If

                    End If

                    If Clave.Coord_X <> o.Coord_X Then

                        If where.Trim = String.Empty Then
                            where += " Coord_X = " & Clave.Coord_X
                        Else
                            where += " OR Coord_X = " & Clave.Coord_X
                        End If

                    End If

                    If Clave.Coord_Y <> o.Coord_Y Then

                        If where.Trim = String.Empty Then
                            where += " Coord_Y = " & Clave.Coord_Y
                        Else
                            where += " OR Coord_Y = " & Clave.Coord_Y
                        End If

                    End If

                    If Clave.TemplateId <> o.TemplateId Then

                        If where.Trim = String.Empty Then
                            where += " BASE01_id = " & Clave.TemplateId
                        Else
                            where += " OR BASE01_id = " & Clave.TemplateId
                        End If

                    End If

                    If Clave.DefaultValue IsNot Nothing Then

                        If String.Compare(Clave.DefaultValue, o.DefaultValue, True) <> 0 Then


                            If where.Trim = String.Empty Then
                                where += String.Format(" DefaultValue LIKE '%{0}%' ", Replace(Clave.DefaultValue, "'", "''"))
                            Else
                                where += String.Format(" OR DefaultValue LIKE '%{0}%' ", Replace(Clave.DefaultValue, "'", "''"))
                            End If

                        End If

                    End If

                    If String.Compare(Clave.Documentation, o.Documentation, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" Documentation LIKE '%{0}%' ", Replace(Clave.Documentation, "'", "''"))
                        Else
                            where += String.Format(" OR Documentation LIKE '%{0}%' ", Replace(Clave.Documentation, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.SpecialFunction, o.SpecialFunction, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" SpecialFunction LIKE '%{0}%' ", Replace(Clave.SpecialFunction, "'", "''"))
                        Else
                            where += String.Format(" OR SpecialFunction LIKE '%{0}%' ", Replace(Clave.SpecialFunction, "'", "''"))
                        End If

                    End If

                    If String.Compare(Clave.SpecialValidation, o.SpecialValidation, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" SpecialValidation LIKE '%{0}%' ", Replace(Clave.SpecialValidation, "'", "''"))
                        Else
                            where += String.Format(" OR SpecialValidation LIKE '%{0}%' ", Replace(Clave.SpecialValidation, "'", "''"))
                        End If

                    End If

                    If Clave.Id <> o.Id Then

                        If where.Trim = String.Empty Then
                            where += " Id = " & Clave.Id
                        Else
                            where = where & " OR ID = " & Clave.Id
                        End If

                    End If

                    If Clave.TabIndex <> o.TabIndex Then

                        If where.Trim = String.Empty Then
                            where += " TabIndex = " & Clave.TabIndex
                        Else
                            where = where & " OR TabIndex = " & Clave.TabIndex
                        End If

                    End If


                    If String.Compare(Clave.FieldName, o.FieldName, True) <> 0 Then

                        If where.Trim = String.Empty Then
                            where += String.Format(" ReportLabel LIKE '%{0}%' ", Replace(Clave.FieldName, "'", "''"))
                        Else
                            where += String.Format(" OR ReportLabel LIKE '%{0}%' ", Replace(Clave.FieldName, "'", "''"))
                        End If
                    End If

                    If Clave.PageIndex <> o.PageIndex Then

                        If where.Trim = String.Empty Then
                            where = where & " PageIndex = " & Clave.PageIndex
                        Else
                            where = where & " OR PageIndex = " & Clave.PageIndex
                        End If

                    End If

                    If Clave.BindingTable <> o.BindingTable Then

                        If where.Trim = String.Empty Then
                            where = where & " BindingTable = " & Clave.BindingTable
                        Else
                            where = where & " OR BindingTable = " & Clave.BindingTable
                        End If

                    End If

                    If Clave.PasswordTable <> o.PasswordTable Then

                        If where.Trim = String.Empty Then
                            where = where & " PasswordTable = " & Clave.PasswordTable
                        Else
                            where = where & " OR PasswordTable = " & Clave.PasswordTable
                        End If

                    End If


                    If Clave.SectionType <> o.SectionType Then

                        If where.Trim() = String.Empty Then
                            where += String.Format(" SectionType = '{0}' ", Replace(Clave.SectionType, "'", "''"))
                        Else
                            where += String.Format(" OR SectionType = '{0}' ", Replace(Clave.SectionType, "'", "''"))
                        End If

                    End If

                    If Clave.Width <> o.Width Then

                        If where.Trim = String.Empty Then
                            where = where & " Width = " & Clave.Width
                        Else
                            where += String.Format(" OR Width = '{0}' ", Clave.Width)
                        End If
                    End If

                    ' As in FindBy, an empty condition list leaves the query unfiltered, so a
                    ' default Clave returns every row.
                    If where.Trim <> String.Empty Then

                        where = " WHERE " & where

                    End If


                    ' Only these columns come back, so the rows cannot go through
                    ' getCompoundSpreadsheet, which reads every column. They are mapped inline
                    ' below instead.
                    Dim sql As String = "SELECT Id,BASE01_id,Description,ReportLabel,SectionType,TabIndex FROM DOC_CVE02 " & where

                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, ConnectionString)

                    Dim l As New List(Of CLS_TemplateFieldInfo)

                    Dim hasElements As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0

                    If hasElements Then

                        For Each elmnt As DataRow In dt.Rows

                            ' A new object per row, so values never carry over from the previous
                            ' row.
                            Dim fld = New CLS_TemplateFieldInfo

                            With fld


                                ' ID is assigned without a DBNull check, so this loop relies on
                                ' the key column never being null.
                                .Id = elmnt.Item("ID")


                                ' FieldName comes from ReportLabel, as in getCompoundSpreadsheet.
                                ' ToString and Trim turn DBNull into an empty string and strip the
                                ' stored surrounding spaces.
                                .Description = (elmnt.Item("Description")).ToString.Trim
                                .FieldName = (elmnt.Item("ReportLabel")).ToString.Trim
                                .SectionType = (elmnt.Item("SectionType")).ToString.Trim

                                ' TabIndex is the only numeric column mapped here, and it is
                                ' guarded against DBNull like the others.
                                Dim hasTabIndex As Boolean = Not IsDBNull(elmnt.Item("TabIndex"))

                                If hasTabIndex Then

                                    .TabIndex = elmnt.Item("TabIndex")

                                End If

                            End With

                            l.Add(fld)

                        Next

                    End If

                    ' An empty list is returned when no row matches.
                    Return l

                Else

                    ' Thrown inside the Try, so callers see "Doc_CVE02.SimpleHelp_FindBy Error:
                    ' The query is returning all the elements of the row." rather than a Nothing
                    ' result.
                    Throw New Exception("The query is returning all the elements of the row.")

                End If

            Catch ex As Exception

                Dim message As String = String.Format("Doc_CVE02.SimpleHelp_FindBy Error: {0}", ex.Message)

                Console.WriteLine(message)

                Throw New Exception(message)

            End Try

        End Function

#End Region

#End Region

    End Class
End Namespace
