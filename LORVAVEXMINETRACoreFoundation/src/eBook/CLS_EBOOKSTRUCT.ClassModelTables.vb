' Builds in-memory descriptions of four e-book tables, each returned as a DatabaseSchemaDataTable
' in which every row describes one column: its name, SQL type, default, nullability, identity flag
' and initialize query. Every builder follows the same pattern: set the table name, then create,
' fill and append one row per column, so row order in the result matches the order the columns are
' written here. The tables are linked by name only. The settings and class tables carry int
' columns named after the class-database table, and the method table carries one named after the
' class table. Each builder is Private to CLS_EBOOKSTRUCT, and on any exception it shows a message
' box and then returns Nothing.
Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
    ''' <summary>
    ''' Describes EBOOKCLASSDATABASEMODEL, the table whose name the other builders' int reference
    ''' columns are built from. Apart from the identity Id, every column here is a nullable
    ''' nvarchar(100), so each text value is capped at 100 characters.
    ''' </summary>
    Private Function CreateTableEBOOKCLASSDATABASEMODEL() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        ' The Try wraps every column step, so a failure at any one column abandons the whole
        ' table; the caller never receives a partly built schema.
        Try
            Dim _DatabaseSchema As New DatabaseSchemaDataTable
            With _DatabaseSchema

                ' TableName is the only member set through the With block; the column rows go in
                ' through tbl below, which is the same object seen as a plain DataTable.
                .TableName = "EBOOKCLASSDATABASEMODEL"

                Dim _DatabaseSchemaRow As DatabaseSchemaRow

                ' DataTable.NewRow is declared to return DataRow, so assigning its result to a
                ' DatabaseSchemaRow variable compiles only with Option Strict Off, and it works at
                ' run time only if this table's NewRow creates DatabaseSchemaRow instances.
                Dim tbl As DataTable = _DatabaseSchema
                ' A row from NewRow is detached until Rows.Add; a row that is filled but never
                ' added does not appear in the returned table.
                _DatabaseSchemaRow = tbl.NewRow
                ' Id here is a non-nullable int identity, as in the other three tables, so
                ' inserts leave it out and the int foreign keys that point at it match its type.
                _DatabaseSchemaRow.FieldName = "Id"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = False
                _DatabaseSchemaRow.IsIdentity = True
                ' InitializeQuery is left empty for every column in all four tables, so no column
                ' description carries a query of its own.
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "CODLABEL_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                ' Each column uses the same block: NewRow, six assignments, then Rows.Add. To add
                ' a column, copy one block, and note that where it sits in the sequence sets its
                ' row position in the returned table.
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "PARCLASS_ID"
                ' PARCLASS_ID is typed nvarchar(100), not int, so it holds its identifier as text
                ' and cannot match the int Id columns without a conversion.
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "NAME_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = ""
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "DESCRIP_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                ' Spelled FILENAM_STR here but FILENAME_STR in the class and method tables; any
                ' code that finds columns by exact name must use each table's own spelling.
                _DatabaseSchemaRow.FieldName = "FILENAM_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "DEFAULTVALUES_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "PATH_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "CLASSPATH_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "FUNCTIONAL_BOOL"
                ' The _BOOL suffix does not set the type. The column is declared nvarchar(100), so
                ' the database keeps its values as text of up to 100 characters.
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "ERROR_HAND_EVENT_BOOL"
                ' ERROR_HAND_EVENT_BOOL is text as well, with the same nvarchar(100) type as
                ' FUNCTIONAL_BOOL above.
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "INSTRUCTION_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                ' ISBLOCK_BOOK, ISCHAPTER_BOOK and ISSUBCHAPTER_BOOK are three separate nullable
                ' nvarchar(100) columns. Nothing in these rows makes them exclusive, so one row
                ' may carry values in all three or in none.
                _DatabaseSchemaRow.FieldName = "ISBLOCK_BOOK"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "ISCHAPTER_BOOK"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "ISSUBCHAPTER_BOOK"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

            End With

            ' Reached only after every column row has been added, so the caller gets the complete
            ' table with TableName set.
            Return _DatabaseSchema

        Catch ex As Exception
            ' After the message box, control falls through to End Function with no Return, and VB
            ' then returns Nothing. Callers of any of these builders must handle a Nothing result,
            ' and the user has already seen the error text by then.
            MessageBox.Show("Error creating tables " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Describes EBOOKSETTINGSMODEL: the identity Id, two nullable int columns named after the
    ''' class-database table, and four nullable nvarchar(100) text columns.
    ''' </summary>
    Private Function CreateTableEBOOKSETTINGSMODEL() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        Try
            Dim _DatabaseSchema As New DatabaseSchemaDataTable

            With _DatabaseSchema

                .TableName = "EBOOKSETTINGSMODEL"

                Dim _DatabaseSchemaRow As DatabaseSchemaRow

                Dim tbl As DataTable = _DatabaseSchema
                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "Id"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = False
                _DatabaseSchemaRow.IsIdentity = True
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' Named after EBOOKCLASSDATABASEMODEL and typed int like that table's Id. These
                ' schema rows have no field for a constraint, so only the name and type tie the
                ' two tables together.
                _DatabaseSchemaRow.FieldName = "EBOOKCLASSDATABASEMODELFK"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                ' Nullable, so a settings row can exist without pointing at any class-database
                ' row.
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' A second int reference beside EBOOKCLASSDATABASEMODELFK. Both are nullable, so a
                ' settings row may fill either one, both or neither.
                _DatabaseSchemaRow.FieldName = "EBOOKCLASSDATABASEMODELCHILDFK"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "FIELDNAME_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)
                _DatabaseSchemaRow = tbl.NewRow
                ' REQUIREFRONTEND_BOOL is declared nvarchar(100) despite its suffix, so its values
                ' are held as text.
                _DatabaseSchemaRow.FieldName = "REQUIREFRONTEND_BOOL"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)
                _DatabaseSchemaRow = tbl.NewRow
                ' VALUE_STR caps a setting's value at 100 characters, the same width as every text
                ' column in these tables.
                _DatabaseSchemaRow.FieldName = "VALUE_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)
                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "DESCRIPTION_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

            End With

            ' Returned only when all seven column rows were added without error.
            Return _DatabaseSchema

        Catch ex As Exception
            ' Same handling as the class-database builder: the message is shown, then Nothing is
            ' returned.
            MessageBox.Show("Error creating tables " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Describes EBOOKCLASSMODEL: the identity Id, one nullable int column named after the
    ''' class-database table, and text columns for the class's name, file and paths.
    ''' EBOOKMETHODMODEL's EBOOKCLASSMODELFK is named after this table.
    ''' </summary>
    Private Function CreateTableEBOOKCLASSMODEL() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        Try
            Dim _DatabaseSchema As New DatabaseSchemaDataTable

            With _DatabaseSchema

                .TableName = "EBOOKCLASSMODEL"

                Dim _DatabaseSchemaRow As DatabaseSchemaRow

                Dim tbl As DataTable = _DatabaseSchema
                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "Id"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = False
                _DatabaseSchemaRow.IsIdentity = True
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' Typed int to match the Id of EBOOKCLASSDATABASEMODEL, and nullable, so a class
                ' row need not reference one.
                _DatabaseSchemaRow.FieldName = "EBOOKCLASSDATABASEMODELFK"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "CLASSIFICATION_STR"
                ' CLASSIFICATION_STR is declared int despite the _STR suffix, so the column takes
                ' whole numbers rather than free text.
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "CLASS_TYPE_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "NAME_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "FILENAME_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "CLASSPATH_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' The parent is recorded as text, both as a path here and as PARENTCLASS_STR
                ' below, rather than as an int reference to an Id. Nothing in this schema ties a
                ' class row to a parent row.
                _DatabaseSchemaRow.FieldName = "PARENTCLASSPATH_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "PARENTCLASS_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' Text-typed like the FUNCTIONAL_BOOL column of the class-database table, so the
                ' database holds it as nvarchar(100) rather than as a bit.
                _DatabaseSchemaRow.FieldName = "FUNCTIONAL_BOOL"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)
            End With

            ' Returned only when all ten column rows were added without error.
            Return _DatabaseSchema

        Catch ex As Exception
            ' On failure the message is shown and the function returns Nothing, as in the other
            ' builders.
            MessageBox.Show("Error creating tables " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Describes EBOOKMETHODMODEL: the identity Id, a nullable int column named after the class
    ''' table, nvarchar(100) text columns, and an int ordering column.
    ''' </summary>
    Private Function CreateTableEBOOKMETHODMODEL() As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

        Try
            Dim _DatabaseSchema As New DatabaseSchemaDataTable

            With _DatabaseSchema

                .TableName = "EBOOKMETHODMODEL"

                Dim _DatabaseSchemaRow As DatabaseSchemaRow

                Dim tbl As DataTable = _DatabaseSchema
                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "Id"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = False
                _DatabaseSchemaRow.IsIdentity = True
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' Nullable int named after EBOOKCLASSMODEL, whose Id is also int; a method row may
                ' carry no class reference.
                _DatabaseSchemaRow.FieldName = "EBOOKCLASSMODELFK"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                ' CONTENT_STR shares the nvarchar(100) width, so method content longer than 100
                ' characters exceeds the declared column size.
                _DatabaseSchemaRow.FieldName = "CONTENT_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "RETURNTYPE_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                ' Written as Name_STR here but NAME_STR in the other tables; exact-string lookups
                ' of field names must match this casing.
                _DatabaseSchemaRow.FieldName = "Name_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = ""
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)


                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "DESCRIPTION_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                _DatabaseSchemaRow.FieldName = "FILENAME_STR"
                _DatabaseSchemaRow.SQLTypeName = "nvarchar(100)"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

                _DatabaseSchemaRow = tbl.NewRow
                ' Besides the Id and the class reference, ORDER_INT is the only int column in this
                ' table. It is nullable, so a method row need not carry an order value.
                _DatabaseSchemaRow.FieldName = "ORDER_INT"
                _DatabaseSchemaRow.SQLTypeName = "int"
                _DatabaseSchemaRow.DefaultValue = String.Empty
                _DatabaseSchemaRow.AllowNull = True
                _DatabaseSchemaRow.IsIdentity = False
                _DatabaseSchemaRow.InitializeQuery = String.Empty
                tbl.Rows.Add(_DatabaseSchemaRow)

            End With

            ' Returned only when all eight column rows were added without error.
            Return _DatabaseSchema

        Catch ex As Exception
            ' As in the other builders, the error text is shown and Nothing is returned to the
            ' caller.
            MessageBox.Show("Error creating tables " & ex.Message)
        End Try

    End Function


End Class
End Namespace
