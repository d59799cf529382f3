' Builds an in-memory description of a database's tables. Each private builder fills a
' DatabaseSchemaDataTable with one row per column: the column's name, its SQL type text, its
' default expression, whether it allows NULL, whether it is an identity column, and an optional
' SQL statement to run for it. The shared getTableStruct is the only public method. It creates an
' instance, calls all sixteen builders once in a fixed order and gathers their tables into one
' DataSet named MINETRADB. The builders keep no state between calls and each one creates a fresh
' table. Errors are shown in message boxes rather than thrown.
Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace Welravia
''' <summary>
''' An instance needs no setup. The builders read no instance fields, and getTableStruct makes its
''' own instance only because the builders are instance methods. Every call to a builder returns a
''' new table, so calling builders again, or in another order, yields equal but separate tables. A
''' table can belong to only one DataSet, so this matters when callers want the same description in
''' two DataSets.
''' </summary>
Public Class CLS_TableStruct

    ''' <summary>
    ''' The attribute hides this field from debugger variable windows. The builders and
    ''' getTableStruct keep each schema table in a local variable until it is returned, so nothing
    ''' passes through this field between calls.
    ''' </summary>
    <DebuggerBrowsable(DebuggerBrowsableState.Never)>
    Private m_tablaActual As DataTable

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Areas
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaAreas() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Areas with seven columns, adding one schema row per column in column order, so
        ' the first row is id and the last is abreviatura. Every InitializeQuery here is empty, so
        ' no column of this table asks for a statement to be run against existing data. Only id
        ' disallows NULL. The other six columns may be omitted from an insert and then hold NULL,
        ' except insertDate, which has a default.
        Try
            ' tabla is typed as a plain DataTable, so .NewRow() returns a DataRow. Storing that
            ' row in a DatabaseSchemaRow variable, and returning tabla as DatabaseSchemaDataTable,
            ' are narrowing conversions. They compile only with Option Strict off, and they
            ' succeed at run time only because the object created here is the schema table type
            ' and produces rows of the matching type. Every builder in this class repeats this
            ' pattern.
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            ' getTableStruct tells its tables apart by TableName. Two tables with the same name in
            ' the default namespace cannot both be added to one DataSet; Tables.Add throws
            ' DuplicateNameException. Every builder therefore needs a distinct name, and renaming
            ' one can clash with another.
            tabla.TableName = "Areas"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                ' Each column takes the same steps. NewRow creates a detached row that already has
                ' the schema table's columns, the property setters fill it, and Rows.Add attaches
                ' it. Reusing the task variable is safe because Rows.Add keeps the row object and
                ' the next NewRow returns a different row. A row that is filled but never added is
                ' not part of the table.
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                ' In this table only id combines IsIdentity True with AllowNull False, so its
                ' values come from the database rather than from the insert. The columns after it
                ' set IsIdentity False and AllowNull True.
                task.IsIdentity = True
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "nombre"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "username"
                task.SQLTypeName = "nvarchar"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "insertDate"
                task.SQLTypeName = "smalldatetime"
                ' DefaultValue holds SQL expression text, here the server's current date and time.
                ' In this table it is written with outer parentheses, as (getdate()). Project,
                ' Hidro and Condiciones write it as getdate() without them, so the strings differ
                ' even though the expression is the same. Any code that compares these strings as
                ' text sees two different values.
                task.DefaultValue = "(getdate())"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idPadre"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "comentario"
                task.SQLTypeName = "varchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "abreviatura"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

            End With
            ' Returns the filled table with its seven rows. The conversion to
            ' DatabaseSchemaDataTable succeeds because of the type created above.
            Return tabla

        Catch ex As Exception
            ' The exception is shown and not rethrown. The Try has no Return after this point, so
            ' the function reaches End Function and returns Nothing. getTableStruct then passes
            ' that Nothing to Tables.Add, which throws, and its own Catch shows a second message.
            ' One failure in a builder therefore produces two dialogs.
            MessageBox.Show("Error : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Data
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaData() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Data, the widest table here with twenty-eight columns. It is the only builder
        ' that reads the environment: the RutaArchivo default and its statement embed the
        ' process's current directory at the moment this runs. Many columns pair a DefaultValue
        ' with an UPDATE that is filtered on IS NULL. Because of that filter, running such a
        ' statement a second time changes no rows, so running it again is harmless.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Data"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "idSource"
                task.SQLTypeName = "nvarchar(20)"
                ' '' is the SQL literal for an empty string, so inserts that omit idSource, Clave1
                ' or Clave2 store empty text. This differs from String.Empty, which leaves
                ' DefaultValue with no SQL expression at all. These three columns have no
                ' InitializeQuery, so nothing here turns existing NULLs into empty text.
                task.DefaultValue = "''"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Clave1"
                task.SQLTypeName = "nvarchar(20)"
                task.DefaultValue = "''"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Clave2"
                task.SQLTypeName = "nvarchar(20)"
                task.DefaultValue = "''"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Value"
                task.SQLTypeName = "nvarchar(255)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Minimo"
                ' Minimo and Maximo are float, which is double precision in SQL Server and maps to
                ' Double in ADO.NET. Neither has a default, so both read as DBNull unless an
                ' insert supplies them.
                task.SQLTypeName = "float"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Unidad"
                task.SQLTypeName = "nvarchar(255)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Nivel"
                task.SQLTypeName = "numeric(18, 0)"
                ' Written as a bare 1 here. DetData and Project write their numeric defaults as
                ' ((1)) and ((0)). Both forms are SQL expression text for a constant, but they are
                ' not the same string.
                task.DefaultValue = "1"
                task.AllowNull = True
                task.IsIdentity = False
                ' A column default applies only to rows inserted after the column exists. Rows
                ' already in Data when Nivel is added stay NULL, because the column allows
                ' NULL. This query gives those rows the default value 1, so old and new rows
                ' agree. The same pairing of default and backfill is used for the columns below
                ' that have both.
                task.InitializeQuery = "UPDATE Data SET Nivel = 1 WHERE Nivel IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Formato"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Fuente"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Visible"
                task.SQLTypeName = "bit"
                ' bit columns take 0 or 1. Visible, Acumulado and Bloqueado each have 0 as both
                ' default and backfill value, so rows end with 0 rather than NULL unless an insert
                ' writes NULL explicitly. Since AllowNull stays True, the column can still hold
                ' NULL, and readers must handle DBNull.
                task.DefaultValue = "0"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Visible = 0 WHERE Visible IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Factor"
                task.SQLTypeName = "real"
                ' Factor has a statement but no DefaultValue. The UPDATE gives 1 to the rows that
                ' exist when it runs, while later inserts that omit Factor store NULL. Code
                ' reading Factor must therefore handle both 1 and NULL for rows that were never
                ' given a value. The type is real, a single-precision float that maps to Single in
                ' ADO.NET.
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Factor = 1 WHERE Factor IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Decimales"
                task.SQLTypeName = "numeric(18, 0)"
                ' Decimales, and Posicion further on, use -1 both as default and as backfill
                ' value. A reader sees -1 both for rows filled by the default and for older rows
                ' the statement updated, so the two cases cannot be told apart from the data.
                task.DefaultValue = "-1"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Decimales = -1 WHERE Decimales IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "TipoDato"
                task.SQLTypeName = "numeric(18, 0)"
                ' The value 2 appears twice, once in DefaultValue and once in InitializeQuery.
                ' Changing one without the other makes rows filled by the default differ from rows
                ' filled by the statement. The same holds for every column here that has both.
                task.DefaultValue = "2"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET TipoDato = 2 WHERE TipoDato IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "RutaArchivo"
                task.SQLTypeName = "nvarchar(255)"
                ' Every single quote in the current directory is doubled so the path stays inside
                ' one SQL string literal. For a current directory of D:\it's\app, this default
                ' becomes the text 'D:\it''s\app'. The value is fixed when tablaData runs; if the
                ' current directory changes later, the new path is picked up only by a later call
                ' to getTableStruct.
                task.DefaultValue = String.Format("'{0}'", Environment.CurrentDirectory.Replace("'", "''"))
                task.AllowNull = True
                task.IsIdentity = False
                ' With the same directory this becomes UPDATE Data SET RutaArchivo =
                ' 'D:\it''s\app' WHERE RutaArchivo IS NULL, using the same escaped path as the
                ' default above. A path longer than 255 characters does not fit the nvarchar(255)
                ' column.
                task.InitializeQuery = String.Format("UPDATE Data SET RutaArchivo = '{0}' WHERE RutaArchivo IS NULL", Environment.CurrentDirectory.Replace("'", "''"))
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Posicion"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "-1"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Posicion = -1 WHERE Posicion IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Expresion"
                ' nvarchar(max) has no fixed length limit, unlike the nvarchar(255) columns around
                ' it. It still maps to String in ADO.NET.
                task.SQLTypeName = "nvarchar(max)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                ' Formats to UPDATE Data SET Expresion = N'' WHERE Expresion IS NULL. N'' is a
                ' Unicode empty string, so backfilled rows hold empty text rather than NULL. New
                ' rows still get NULL, because the column has no default.
                task.InitializeQuery = String.Format("UPDATE Data SET {0} = {1} WHERE {0} IS NULL", "Expresion", "N''")
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Maximo"
                task.SQLTypeName = "float"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                ' Acumulado follows the same bit pattern as Visible: default 0 and backfill 0 for
                ' rows that hold NULL.
                task.FieldName = "Acumulado"
                task.SQLTypeName = "bit"
                task.DefaultValue = "0"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Acumulado = 0 WHERE Acumulado IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Leyenda"
                task.SQLTypeName = "nvarchar(255)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                ' Categoria uses 1 as both default and backfill value, like Nivel. Its numeric(18,
                ' 0) type maps to Decimal in ADO.NET, so readers get 1D rather than an Integer.
                task.FieldName = "Categoria"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "1"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Categoria = 1 WHERE Categoria IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Etiqueta"
                task.SQLTypeName = "nvarchar(255)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Origen"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Destino"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Bloqueado"
                task.SQLTypeName = "bit"
                task.DefaultValue = "0"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Bloqueado = 0 WHERE Bloqueado IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                ' Ancho and Alto are numeric(18, 0) with 0 as both default and backfill value.
                ' After the statements run, rows without a size read 0 rather than NULL.
                task.FieldName = "Ancho"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "0"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Ancho = 0 WHERE Ancho IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Alto"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "0"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = "UPDATE Data SET Alto = 0 WHERE Alto IS NULL"
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Observacion"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            ' Same handling as the other builders. The message names tablaData and nothing is
            ' rethrown, so the function returns Nothing and getTableStruct's Tables.Add then fails
            ' on it.
            MessageBox.Show(String.Format("Error en tablaData: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla RUTAS
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaRutas() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Rutas with four columns: a bigint identity id, an int idAreas, and two ntext
        ' text columns. idAreas is int, unlike the bigint ids elsewhere, so it maps to Int32 in
        ' ADO.NET and holds values only up to 2,147,483,647. No column here has a default or a
        ' statement.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Rutas"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idAreas"
                task.SQLTypeName = "int"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Ruta"
                ' ntext maps to String in ADO.NET, like nvarchar. Ruta and Comentario both allow
                ' NULL and have no default, so readers must check for DBNull before using them as
                ' text.
                task.SQLTypeName = "ntext"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Comentario"
                task.SQLTypeName = "ntext"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)


            End With

            ' Returns the table with four column rows and no extra statement row.
            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaRutas : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla DetData
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaDetData() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes DetData. No column here is an identity, and among the named columns only
        ' idProyecto, idEscenario and Anio disallow NULL, so inserts must supply those three
        ' themselves. The table ends with a row that names no column and carries only an
        ' activeRecord value and a statement. Any code that walks these rows as column definitions
        ' meets that row last.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "DetData"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "idProyecto"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idEscenario"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Escenario"
                task.SQLTypeName = "nvarchar(250)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Caudal"
                ' decimal(18, 4) keeps four digits after the point. A value such as 12.34567 is
                ' stored as 12.3457, because SQL Server rounds to the declared scale. It maps to
                ' Decimal in ADO.NET.
                task.SQLTypeName = "decimal(18, 4)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "UnidadMedida"
                task.SQLTypeName = "varchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Anio"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Mes"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Dia"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Version"
                task.SQLTypeName = "numeric(18, 0)"
                ' ((1)) and ((0)) are SQL default expressions in doubly parenthesized form.
                ' Version starts at 1 and Procesado at 0 for inserts that omit them. Neither
                ' column has an InitializeQuery, so nothing here updates NULLs that are already in
                ' the table.
                task.DefaultValue = "((1))"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Procesado"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "((0))"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Prioridad"
                ' Prioridad and Secuencia are smallint, mapping to Int16 in ADO.NET. They hold
                ' values only from -32,768 to 32,767.
                task.SQLTypeName = "smallint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Secuencia"
                task.SQLTypeName = "smallint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Fecha"
                task.SQLTypeName = "datetime"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                ' This row describes no column. FieldName, SQLTypeName and DefaultValue are empty,
                ' and AllowNull and IsIdentity are False. Its content is the activeRecord value
                ' and the statement set below, so it is told apart from the column rows only by
                ' its empty FieldName.
                task.FieldName = String.Empty
                task.SQLTypeName = String.Empty
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                ' The value is written by column name rather than through a typed property. This
                ' requires the schema table to have an activeRecord column, because DataRow's
                ' string indexer throws ArgumentException when the name is missing, and the Catch
                ' below would then report it.
                task("activeRecord") = False

                ' The statement has no WHERE clause, so every existing row of DetData gets
                ' activeRecord = 0 whenever this query runs, not only rows holding NULL.
                task.InitializeQuery = "UPDATE DetData set activeRecord = 0 "

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            ' Shows the error and returns Nothing, as the other builders do. getTableStruct then
            ' stops at the DetData Tables.Add.
            MessageBox.Show("Error en TablaProy : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla PROYECTO
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaProject() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Project with nine columns, starting with a numeric(18, 0) identity idProyecto.
        ' Version, InsertDate, Estado and activeRecord have defaults, but only activeRecord also
        ' has a statement to fill existing NULLs.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Project"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "idProyecto"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                ' An identity of type numeric(18, 0) maps to Decimal in ADO.NET rather than Int64.
                ' DetData and Hidro also declare idProyecto as numeric(18, 0), so the three
                ' columns share one type.
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Nombre"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Albur"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Descripcion"
                task.SQLTypeName = "nvarchar(max)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Version"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "((1))"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "InsertDate"
                task.SQLTypeName = "datetime"
                ' getdate() without the outer parentheses used in Areas. The database fills
                ' InsertDate with the current date and time when an insert omits it.
                task.DefaultValue = "getdate()"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "userName"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Estado"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = "((0))"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "activeRecord"
                task.SQLTypeName = "bit"
                task.DefaultValue = "((0))"
                task.AllowNull = True
                task.IsIdentity = False
                ' Here activeRecord is an ordinary named bit column, and the IS NULL filter leaves
                ' rows that already hold 0 or 1 untouched. The nameless rows of DetData, Hidro and
                ' Condiciones run a statement without a filter instead.
                task.InitializeQuery = "UPDATE Project SET activeRecord = 0 WHERE activeRecord IS NULL"

                .Rows.Add(task)
            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaProject : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla HIdro
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaHidro() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Hidro with ten named columns plus the same kind of nameless activeRecord row
        ' that DetData and Condiciones end with. idProyecto and FechaAlta are the only named
        ' columns that disallow NULL. FechaAlta has getdate() as its default, so the database can
        ' fill it when an insert leaves it out, while idProyecto must be supplied by every insert.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Hidro"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "idProyecto"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Albur"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idEscenario"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Escenario"
                task.SQLTypeName = "nvarchar(250)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Anio"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idHidro"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "FechaAlta"
                task.SQLTypeName = "datetime"
                task.DefaultValue = "getdate()"
                ' FechaAlta combines AllowNull False with a default, so it always holds a date. An
                ' insert gets NULL into it only by writing NULL explicitly, and that is rejected.
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Notas"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Periodo"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Responsable"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                ' Same nameless row as at the end of tablaDetData: empty FieldName and
                ' SQLTypeName, with the activeRecord value written through the string indexer.
                ' That indexer depends on the schema table having an activeRecord column.
                task = .NewRow()
                task.FieldName = String.Empty
                task.SQLTypeName = String.Empty
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task("activeRecord") = False

                ' With no WHERE clause, every row of Hidro is set to activeRecord = 0 each time
                ' this runs.
                task.InitializeQuery = "UPDATE Hidro set activeRecord = 0 "

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            ' Reports the error and returns Nothing, so Hidro is missing from the DataSet and
            ' getTableStruct's own Catch follows.
            MessageBox.Show("Error en TablaProy : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Condiciones
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaCondiciones() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        ' Describes Condiciones, which has no identity column. Tipo and Condicion are the only
        ' named columns that disallow NULL, so inserts must supply both. Condicion is nvarchar(7),
        ' so text longer than seven characters does not fit. The last row again carries only an
        ' activeRecord value and a statement, like DetData and Hidro.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Condiciones"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla

                task = .NewRow()
                task.FieldName = "Tipo"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Condicion"
                task.SQLTypeName = "nvarchar(7)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Valor"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Concepto"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "InsertDate"
                task.SQLTypeName = "datetime"
                ' InsertDate defaults to getdate(), as in Project, and allows NULL. An insert that
                ' omits it gets the current date and time.
                task.DefaultValue = "getdate()"
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "referencias"
                task.SQLTypeName = "nvarchar(150)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                ' Nameless row again. It is told apart from real columns only by its empty
                ' FieldName and SQLTypeName, and it carries the activeRecord value and the
                ' statement below.
                task.FieldName = String.Empty
                task.SQLTypeName = String.Empty
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task("activeRecord") = False

                ' Resets activeRecord to 0 on every row of Condiciones, since there is no WHERE
                ' clause.
                task.InitializeQuery = "UPDATE Condiciones set activeRecord = 0 "

                .Rows.Add(task)


            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaCondiciones : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla tblBD
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaBD() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' The smallest description here: an int identity id and a nullable bd name of up to 50
        ' characters. task is declared inside the With block rather than before it, which changes
        ' nothing about the rows produced. The int id maps to Int32, unlike the bigint identities
        ' of most other tables.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "tblBD"

            With tabla
                Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "int"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "bd"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

            End With

            ' Returns the two-row description. Its TableName, tblBD, is the name getTableStruct's
            ' DataSet uses for it.
            Return tabla

        Catch ex As Exception
            MessageBox.Show(String.Format("Error en tablaBD: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Grupo
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaGrupo() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Grupo with seven columns. idGrupo is the identity, and idArea, Descripcion and
        ' Porc also disallow NULL without a default, so every insert must supply those three.
        ' PorcMin and Porc are decimal(18, 4), so a value like 0.12345 is stored rounded to
        ' 0.1235.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Grupo"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "idGrupo"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "idArea"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Descripcion"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Indice"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "PorcMin"
                task.SQLTypeName = "decimal(18, 4)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Porc"
                task.SQLTypeName = "decimal(18, 4)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Observaciones"
                task.SQLTypeName = "nvarchar(250)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

            End With

            ' Returns the seven-row description. Grupo is the last table getTableStruct adds.
            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaGrupo : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Cruces
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaCruces() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Cruces with seventeen columns, of which only id disallows NULL. idGrupo1 is
        ' bigint while idGrupo2 is numeric(18, 0), so ADO.NET returns Int64 for the first and
        ' Decimal for the second, and code comparing the two must convert one of them. Value and
        ' Tolerancia are real (single precision), while Peso and Ajuste are float (double
        ' precision).
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Cruces"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "idGrupo1"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "idGrupo2"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Value"
                task.SQLTypeName = "real"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Titulo"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Resumen"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Autor"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Peso"
                task.SQLTypeName = "float"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "FechaInicio"
                ' FechaInicio, FechaFin and FechaRevision are datetime with no default, so each is
                ' NULL unless an insert supplies it.
                task.SQLTypeName = "datetime"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "FechaFin"
                task.SQLTypeName = "datetime"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Codigo"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Revision"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "FechaRevision"
                task.SQLTypeName = "datetime"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                ' idMetodoCruce is numeric(18, 0) and maps to Decimal, while Metodos.id is bigint
                ' and maps to Int64. Any comparison between the two needs a conversion.
                task.FieldName = "idMetodoCruce"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Ajuste"
                task.SQLTypeName = "float"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Tolerancia"
                task.SQLTypeName = "real"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)
                task = .NewRow()
                task.FieldName = "Observaciones"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)


            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaCruces : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla METODOS
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaMetodos() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Metodos with ten columns. Apart from the identity id, only Activo disallows
        ' NULL, and it has no DefaultValue, so every insert has to give it 0 or 1. FechaMetodo is
        ' date, which holds no time of day, unlike the datetime columns of the other tables.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Metodos"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idMetodoCaso"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "NombreMetodo"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "FechaMetodo"
                task.SQLTypeName = "date"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Formula"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Activo"
                task.SQLTypeName = "bit"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Iteraciones"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Orden"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Automatico"
                ' Automatico is a nullable bit with no default. Unlike Activo, it can read as
                ' DBNull as well as 0 or 1.
                task.SQLTypeName = "bit"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Referencia"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaMetodos : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla PARAMETROS
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaParametros() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Four columns: an identity id, a Clave text of up to 100 characters, a bigint idTipo and
        ' a bit named value. All but id allow NULL, and none has a default or a statement, so this
        ' description amounts to the column definitions alone.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Parametros"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Clave"
                task.SQLTypeName = "nvarchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idTipo"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "value"
                task.SQLTypeName = "bit"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaParametros : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Reportes
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaReportes() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes Reportes with nine columns. Its id is numeric(18, 0) rather than bigint, and
        ' idGrupo1 and idGrupo2 share that type, so all three map to Decimal. Value, Ruta and
        ' Comentario are ntext. Titulo is varchar(100), which stores non-Unicode text, while
        ' Resumen and Autor are nvarchar.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Reportes"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idGrupo1"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idGrupo2"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Value"
                task.SQLTypeName = "ntext"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Titulo"
                task.SQLTypeName = "varchar(100)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Resumen"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Autor"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Ruta"
                task.SQLTypeName = "ntext"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Comentario"
                task.SQLTypeName = "ntext"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaReportes : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla DATASOURCE
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaDataSource() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable
        ' Describes DataSource with ten columns, all nullable except the identity id. Conexion and
        ' Consulta each hold up to 500 characters. Puerto, TipoFuente and Timeout are numeric(18,
        ' 0), so they come back as Decimal and need a conversion before use as integers.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "DataSource"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "idSource"
                ' idSource here allows 50 characters, while the column of the same name in Data
                ' allows 20. A value of 21 to 50 characters fits here but not in Data.
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Conexion"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Consulta"
                task.SQLTypeName = "nvarchar(500)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Servidor"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "BaseDatos"
                task.SQLTypeName = "nvarchar(255)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Puerto"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "TipoFuente"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Timeout"
                task.SQLTypeName = "numeric(18, 0)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Usuario"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaDataSource : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Equivalencias
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaEquivalencias() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        ' Four columns: an identity id, a varchar(250) Equivalencia, a bigint valores and a bit
        ' value. Indicadores has the same shape except for its second column.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Equivalencias"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla
                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty


                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "Equivalencia"
                task.SQLTypeName = "varchar(250)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "valores"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty
                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "value"
                task.SQLTypeName = "bit"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)


            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show("Error en tablaEquivalencias : " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Genera el DataTable con el esquema de la tabla Indicadores
    ''' </summary>
    ''' <returns>Arreglo de los registros de la tabla</returns>
    Private Function tablaIndicadores() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        ' Differs from Equivalencias only in its second column, comentario, which is nvarchar(50)
        ' instead of varchar(250). The other three columns have the same names, types and flags.
        Try
            Dim tabla As DataTable = New LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            tabla.TableName = "Indicadores"

            Dim task As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaRow

            With tabla

                task = .NewRow()
                task.FieldName = "id"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = False
                task.IsIdentity = True
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "comentario"
                task.SQLTypeName = "nvarchar(50)"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "valores"
                task.SQLTypeName = "bigint"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)

                task = .NewRow()
                task.FieldName = "value"
                task.SQLTypeName = "bit"
                task.DefaultValue = String.Empty
                task.AllowNull = True
                task.IsIdentity = False
                task.InitializeQuery = String.Empty

                .Rows.Add(task)


            End With

            Return tabla

        Catch ex As Exception
            MessageBox.Show(String.Format("Error en tablaIndicadores: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Genera un array de DataTable con los datos del esquema de la 
    ''' Base de datos.
    ''' </summary>
    ''' <returns>DataSet con los datos de configuracion de la base de datos</returns>
    Public Shared Function getTableStruct() As DataSet
        ' Shared, so callers need no instance; it builds one because the builders are instance
        ' methods. Tables are added in a fixed order, so the DataSet's indexes follow it:
        ' Tables(0) is Areas, Tables(1) Data, Tables(10) Project, Tables(11) DetData, Tables(14)
        ' tblBD and Tables(15) Grupo. Lookups by name are unaffected by this order.
        Dim tableStr As New CLS_TableStruct

        Try
            ' MINETRADB is only the DataSet's own name. Each table keeps the TableName its builder
            ' set, and lookups such as Tables("Data") use those names.
            Dim _dataSet As New DataSet("MINETRADB")

            Dim tabla As DataTable
            ' Areas
            tabla = tableStr.tablaAreas
            ' Tables.Add throws if it receives Nothing, which happens when a builder failed, or if
            ' a table of the same name is already present. Either exception jumps to the Catch
            ' below and skips the remaining builders. Every builder in this sequence follows the
            ' same rule.
            _dataSet.Tables.Add(tabla)
            ' Data
            tabla = tableStr.tablaData
            _dataSet.Tables.Add(tabla)
            ' Rutas
            tabla = tableStr.tablaRutas
            _dataSet.Tables.Add(tabla)
            ' Cruces
            tabla = tableStr.tablaCruces
            _dataSet.Tables.Add(tabla)
            ' Metodos
            tabla = tableStr.tablaMetodos
            _dataSet.Tables.Add(tabla)
            ' Parametros
            tabla = tableStr.tablaParametros
            _dataSet.Tables.Add(tabla)
            ' Reportes
            tabla = tableStr.tablaReportes
            _dataSet.Tables.Add(tabla)
            ' DS
            tabla = tableStr.tablaDataSource
            _dataSet.Tables.Add(tabla)
            ' Equivalencias
            tabla = tableStr.tablaEquivalencias
            _dataSet.Tables.Add(tabla)
            ' Indicadores
            tabla = tableStr.tablaIndicadores
            _dataSet.Tables.Add(tabla)
            ' Proyecto
            tabla = tableStr.tablaProject
            _dataSet.Tables.Add(tabla)
            ' Det
            tabla = tableStr.tablaDetData
            ' The three tables whose last row is the nameless activeRecord row, DetData, Hidro and
            ' Condiciones, are added consecutively after Project.
            _dataSet.Tables.Add(tabla)
            ' Hidro
            tabla = tableStr.tablaHidro
            _dataSet.Tables.Add(tabla)
            ' Condiciones
            tabla = tableStr.tablaCondiciones
            _dataSet.Tables.Add(tabla)
            ' BBDD
            tabla = tableStr.tablaBD
            _dataSet.Tables.Add(tabla)
            ' Grupo
            tabla = tableStr.tablaGrupo
            _dataSet.Tables.Add(tabla)

            ' Reached only if all sixteen tables were added, so a returned DataSet always holds
            ' the full set.
            Return _dataSet

        Catch ex As Exception
            ' Shows the failing method's name from TargetSite together with the message, then
            ' falls through to End Function. Callers therefore receive Nothing rather than a
            ' partly filled DataSet and must check for Nothing before using the result.
            MessageBox.Show(String.Format("Error en la funcion {0}: {1}", ex.TargetSite.Name, ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function


End Class
End Namespace
