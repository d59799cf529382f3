' Builds in-memory descriptions of five local eBook tables, one private function per table. Each
' function creates a fresh DatabaseSchemaDataTable, sets its TableName and appends one
' DatabaseSchemaRow per column with the column's SQL type, default value, nullability, identity
' flag and optional initialization query. The functions share no state and can be called in any
' order; each call builds a new table. Rows are appended in the order written, so anything reading
' a returned table row by row sees the columns in that order. If building fails, the function
' shows a message box and returns Nothing instead of a table.
Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT


#Region " Database Schema "


    ''' <summary>
    ''' Describes the EBOOKSTRUCT table as twelve columns: an identity integer key, two nullable
    ''' integer references, TEXT key, BLOB value, DATETIME stamp, one TEXT print setting and five
    ''' NUMERIC(18,0) settings. Only the first column is non-nullable, and every column leaves
    ''' DefaultValue and InitializeQuery empty.
    ''' </summary>
    Private Function MTPDatabaseSchema() As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        '****************************************
        Dim _Schema As System.Data.DataTable
        ' Each new column row is built in this variable, filled in and then appended, so it holds
        ' only the row currently being described.
        Dim _SchemaRow As PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        ' Refers to the same object as _Schema, typed as the base DataTable; NewRow and Rows are
        ' used through it, and each NewRow result is cast back to the typed row.
        Dim _SchemaTable As System.Data.DataTable
        ' Starts as Nothing so that a failure before the final assignment makes the function
        ' return Nothing rather than a half-built table.
        Dim _SchemaQuery As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        '****************************************
        Try

            'Creates a new Schema table
            _Schema = New PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            ' The table name identifies which table the rows describe; each function in this
            ' region sets a different name.
            _Schema.TableName = "EBOOKSTRUCT"


            'Defines a new table in the Schema table
            _SchemaTable = _Schema

            'Defines the Schema's fields
            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' The key column is the only row here with AllowNull False and IsIdentity True, so it
            ' is the one column marked as generated and required.
            _SchemaRow.FieldName = "IDEBOOKSTRUCT"
            _SchemaRow.SQLTypeName = "INTEGER"
            ' An empty DefaultValue together with an empty InitializeQuery leaves both settings
            ' blank for this column, unlike the EBOOKSTRUCTST columns that fill them in.
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            _SchemaRow.IsIdentity = True
            _SchemaRow.InitializeQuery = String.Empty
            ' NewRow only creates a detached row with the table's columns; the row becomes part of
            ' the table's Rows only when this Add call runs.
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Nullable integer, so a row may be stored without a type reference.
            _SchemaRow.FieldName = "IDEBOOKSTRUCTTYPE"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Nullable integer as well, so a row may have no parent value.
            _SchemaRow.FieldName = "IDEBOOKSTRUCTPARENT"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' The key is stored as TEXT, while its paired value below is a BLOB.
            _SchemaRow.FieldName = "EBOOKSTRUCT_KEY"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCT_VALUE"
            ' BLOB type lets the value column hold binary content next to the TEXT key.
            _SchemaRow.SQLTypeName = "BLOB"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' DATETIME column with no default, so it stays empty unless a value is written.
            _SchemaRow.FieldName = "EBOOKSTRUCT_TIMESTAMP"
            _SchemaRow.SQLTypeName = "DATETIME"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCT_PRINTON"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCT_PRINTORDER"
            ' NUMERIC(18,0) allows up to 18 digits with no decimal places, so a value such as 3 is
            ' stored whole and a fraction would have no decimal digits to keep.
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCT_PRINTPAGENUMBER"
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCT_PRINTPAGECOUNT"
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Same whole-number type as the print columns, so this setting is held as a number
            ' rather than a boolean type.
            _SchemaRow.FieldName = "EBOOKSTRUCT_COMPILETOTOC"
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Last column of this table; adding another column means appending another NewRow,
            ' set, Add block after this one.
            _SchemaRow.FieldName = "EBOOKSTRUCT_PAGEBREAK"
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            'End and return the Schema table
            _SchemaTable = Nothing
            ' The cast back to the typed table succeeds because _Schema was created as that type;
            ' the earlier line that sets _SchemaTable to Nothing only drops the alias and does not
            ' affect _Schema.
            _SchemaQuery = CType(_Schema, PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable)


        Catch ex As Exception

            ' The modal message shows the fixed text with the exception's Message appended; the
            ' exception is not rethrown, so the caller only sees Nothing.
            System.Windows.Forms.MessageBox.Show("No se pudo definir el Schema de Datos Local eBooks. " & ex.Message)

        End Try

        ' Returns either the complete table or Nothing when the Try block failed.
        Return _SchemaQuery

    End Function
    ''' <summary>
    ''' Describes EBOOKSTRUCTCTANT as four columns: a required identity integer key, a nullable
    ''' DATETIME version and two nullable TEXT columns. It follows the same build, cast and catch
    ''' steps as MTPDatabaseSchema.
    ''' </summary>
    Private Function MTPDatabaseSchemaCTANT() As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        '****************************************
        Dim _Schema As System.Data.DataTable
        ' Reused for each of the four column rows in turn.
        Dim _SchemaRow As PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        Dim _SchemaTable As System.Data.DataTable
        ' Stays Nothing if any step in the Try block throws.
        Dim _SchemaQuery As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        '****************************************
        Try

            'Creates a new Schema table
            _Schema = New PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            _Schema.TableName = "EBOOKSTRUCTCTANT"


            'Defines a new table in the Schema table
            _SchemaTable = _Schema

            'Defines the Schema's fields
            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Required identity key, the only non-nullable column of this table.
            _SchemaRow.FieldName = "IDEBOOKSTRUCTCTANT"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            _SchemaRow.IsIdentity = True
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' The version column is typed DATETIME here, whereas the version column of
            ' EBOOKSTRUCTST uses TEXT.
            _SchemaRow.FieldName = "EBOOKSTRUCTCTANT_VERSION"
            _SchemaRow.SQLTypeName = "DATETIME"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Nullable TEXT column with no default or initialization query.
            _SchemaRow.FieldName = "EBOOKSTRUCTCTANT_PACKAGE"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Second nullable TEXT column.
            _SchemaRow.FieldName = "EBOOKSTRUCTCTANT_DATA"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            'End and return the Schema table
            _SchemaTable = Nothing
            ' Cast back to the typed table that was created at the top of the Try block.
            _SchemaQuery = CType(_Schema, PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable)


        Catch ex As Exception

            ' The same message text as the other functions, so the message itself does not say
            ' which of the tables failed.
            System.Windows.Forms.MessageBox.Show("No se pudo definir el Schema de Datos Local eBooks. " & ex.Message)

        End Try

        ' Returns Nothing after a failure.
        Return _SchemaQuery

    End Function

    ''' <summary>
    ''' Describes EBOOKSTRUCTMD as three columns: a required integer column named IDEBOOKSTRUCTCTANT
    ''' that is not an identity, a nullable BLOB value and a nullable TEXT type. It uses the same
    ''' pattern and failure handling as the other functions.
    ''' </summary>
    Private Function MTPDatabaseSchemaMD() As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        '****************************************
        Dim _Schema As System.Data.DataTable
        ' Holds the row being filled for the current column.
        Dim _SchemaRow As PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        Dim _SchemaTable As System.Data.DataTable
        ' Stays Nothing if the schema cannot be built.
        Dim _SchemaQuery As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        '****************************************
        Try

            'Creates a new Schema table
            _Schema = New PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            ' This name must differ from the other tables' names because each function describes
            ' its own table.
            _Schema.TableName = "EBOOKSTRUCTMD"


            'Defines a new table in the Schema table
            _SchemaTable = _Schema

            'Defines the Schema's fields
            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Flagged as neither nullable nor identity, so the schema marks this column as
            ' required without being generated.
            _SchemaRow.FieldName = "IDEBOOKSTRUCTCTANT"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            ' IsIdentity False is the difference from the same-named key in EBOOKSTRUCTCTANT,
            ' where the column is an identity.
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTMD_VALUE"
            ' BLOB column for the value, nullable with no default.
            _SchemaRow.SQLTypeName = "BLOB"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTMD_TYPE"
            ' TEXT column paired with the BLOB value above.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            'End and return the Schema table
            _SchemaTable = Nothing
            ' Cast back to the typed table.
            _SchemaQuery = CType(_Schema, PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable)


        Catch ex As Exception

            ' Shows the error and leaves _SchemaQuery as Nothing.
            System.Windows.Forms.MessageBox.Show("No se pudo definir el Schema de Datos Local eBooks. " & ex.Message)

        End Try

        ' Returns the three-row table or Nothing.
        Return _SchemaQuery

    End Function

    ''' <summary>
    ''' Describes EBOOKSTRUCTDT as fourteen columns: a required identity integer, a required integer
    ''' key, a NUMERIC(18,0) value, six NUMERIC(18,2) columns and five TEXT columns. It is built the
    ''' same way as the other schema functions.
    ''' </summary>
    Private Function MTPDatabaseSchemaDT() As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        '****************************************
        Dim _Schema As System.Data.DataTable
        ' Reused for each of the fourteen column rows.
        Dim _SchemaRow As PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        Dim _SchemaTable As System.Data.DataTable
        ' Stays Nothing when the Try block fails.
        Dim _SchemaQuery As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        '****************************************
        Try

            'Creates a new Schema table
            _Schema = New PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            _Schema.TableName = "EBOOKSTRUCTDT"


            'Defines a new table in the Schema table
            _SchemaTable = _Schema

            'Defines the Schema's fields
            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Required identity integer named like the key of EBOOKSTRUCT.
            _SchemaRow.FieldName = "IDEBOOKSTRUCT"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            _SchemaRow.IsIdentity = True
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Integer key flagged as not nullable and not identity, so the schema requires a value
            ' for it in every row.
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_KEY"
            _SchemaRow.SQLTypeName = "INTEGER"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_VALUE"
            ' Whole-number value of up to 18 digits.
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM1"
            ' NUMERIC(18,2) keeps two decimal places within 18 total digits, so a value like
            ' 1234.56 fits, with at most 16 digits before the point.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM2"
            ' Same two-decimal type as NUM1.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM3"
            ' Same two-decimal type as NUM1.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM4"
            ' Same two-decimal type as NUM1.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM5"
            ' Same two-decimal type as NUM1.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_NUM6"
            ' Last of the six numeric columns; all six are nullable with no default.
            _SchemaRow.SQLTypeName = "NUMERIC(18,2)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_TEXT1"
            ' First of five nullable TEXT columns, each with no default or initialization query.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_TEXT2"
            ' Second TEXT column.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_TEXT3"
            ' Third TEXT column.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_TEXT4"
            ' Fourth TEXT column.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTDT_TEXT5"
            ' Fifth and last TEXT column, making fourteen rows in total.
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            'End and return the Schema table
            _SchemaTable = Nothing
            ' Cast back to the typed table after all fourteen rows are added.
            _SchemaQuery = CType(_Schema, PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable)


        Catch ex As Exception

            ' Shows the error with the exception text; the caller gets Nothing.
            System.Windows.Forms.MessageBox.Show("No se pudo definir el Schema de Datos Local eBooks. " & ex.Message)

        End Try

        ' Returns the fourteen-row table or Nothing.
        Return _SchemaQuery

    End Function
    ''' <summary>
    ''' Describes EBOOKSTRUCTST as six columns and is the only function in this region that sets
    ''' default values and initialization queries. Two columns have them: a DATETIME column
    ''' defaulting to CURRENT_TIMESTAMP and a NUMERIC(18,0) column defaulting to 0, each with an
    ''' UPDATE that fills in NULLs.
    ''' </summary>
    Private Function MTPDatabaseSchemaST() As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
        '****************************************
        Dim _Schema As System.Data.DataTable
        ' Holds the row for the column being defined.
        Dim _SchemaRow As PROCNASA.Data.GeneralTables.DatabaseSchemaRow
        Dim _SchemaTable As System.Data.DataTable
        ' Stays Nothing if an exception occurs.
        Dim _SchemaQuery As PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable = Nothing
        '****************************************
        Try

            'Creates a new Schema table
            _Schema = New PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable
            ' The UPDATE queries below refer to this same table name, so renaming the table means
            ' changing them as well.
            _Schema.TableName = "EBOOKSTRUCTST"


            'Defines a new table in the Schema table
            _SchemaTable = _Schema

            'Defines the Schema's fields
            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Required key column typed BLOB, neither nullable nor identity.
            _SchemaRow.FieldName = "IDEBOOKSTRUCTST"
            _SchemaRow.SQLTypeName = "BLOB"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = False
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Version kept as TEXT, nullable.
            _SchemaRow.FieldName = "EBOOKSTRUCTST_VERSION"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTST_IDTOC"
            ' DATETIME column with a default and a query that fill it in.
            _SchemaRow.SQLTypeName = "DATETIME"
            ' The default is held as the SQL keyword text CURRENT_TIMESTAMP, not as a .NET date,
            ' so the database works out the time.
            _SchemaRow.DefaultValue = "CURRENT_TIMESTAMP"
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            ' The WHERE clause limits the UPDATE to rows whose value IS NULL, so running it again
            ' leaves rows that already have a timestamp unchanged.
            _SchemaRow.InitializeQuery = "UPDATE EBOOKSTRUCTST SET EBOOKSTRUCTST_IDTOC = CURRENT_TIMESTAMP WHERE EBOOKSTRUCTST_IDTOC IS NULL"
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTST_AUTO"
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            ' Default given as the string "0" because DefaultValue holds SQL text; an empty string
            ' would mean no default, as in the other columns.
            _SchemaRow.DefaultValue = "0"
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            ' Fills existing NULLs with 0 and touches only rows still NULL, matching the default
            ' given to new rows.
            _SchemaRow.InitializeQuery = "UPDATE EBOOKSTRUCTST SET EBOOKSTRUCTST_AUTO = 0 WHERE EBOOKSTRUCTST_AUTO IS NULL"
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            ' Nullable TEXT column with no default.
            _SchemaRow.FieldName = "EBOOKSTRUCTST_NAME"
            _SchemaRow.SQLTypeName = "TEXT"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            _SchemaRow = CType(_SchemaTable.NewRow, PROCNASA.Data.GeneralTables.DatabaseSchemaRow)
            _SchemaRow.FieldName = "EBOOKSTRUCTST_ACTIVE"
            ' Whole-number column with no default or initialization query, unlike
            ' EBOOKSTRUCTST_AUTO.
            _SchemaRow.SQLTypeName = "NUMERIC(18,0)"
            _SchemaRow.DefaultValue = String.Empty
            _SchemaRow.AllowNull = True
            _SchemaRow.IsIdentity = False
            _SchemaRow.InitializeQuery = String.Empty
            _SchemaTable.Rows.Add(_SchemaRow)

            'End and return the Schema table
            _SchemaTable = Nothing
            ' Cast back to the typed table after the six rows are added.
            _SchemaQuery = CType(_Schema, PROCNASA.Data.GeneralTables.DatabaseSchemaDataTable)


        Catch ex As Exception

            ' Shows the error and returns Nothing, as the other functions do.
            System.Windows.Forms.MessageBox.Show("No se pudo definir el Schema de Datos Local eBooks. " & ex.Message)

        End Try

        ' Returns the six-row table or Nothing.
        Return _SchemaQuery

    End Function


#End Region


End Class
End Namespace
