Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace ABCP
    ''' <summary>
    ''' Describes a fixed database layout as data. Each private builder returns one
    ''' DatabaseSchemaDataTable named after a database table, with one DatabaseSchemaRow per column
    ''' giving FieldName, SQLTypeName, DefaultValue, AllowNull, IsIdentity and InitializeQuery.
    ''' getTableStruct is the only public entry point and collects all 21 tables into one DataSet.
    ''' </summary>
    Public Class CLS_ABCPSTRUCT

        ''' <summary>
        ''' CARDOMODULE has two columns: the identity key and a nullable varchar(50) column.
        ''' </summary>
        Private Function CreateCARDOMODULETypeTable() As DatabaseSchemaDataTable
            ' ls_table is declared as DataTable, so the .NewRow calls inside the With block bind
            ' to DataTable.NewRow, which returns a DataRow. Assigning that to the
            ' DatabaseSchemaRow variable is an implicit narrowing conversion. It compiles only
            ' with Option Strict Off, and at run time it throws InvalidCastException if the row
            ' the table creates is not a DatabaseSchemaRow. The Catch below would then report it.
            Dim ls_table As DataTable
            ' This one variable is reused for every column. Each block must reach its Rows.Add
            ' before the next .NewRow overwrites the variable, or that column's row is never
            ' attached to the table and is lost.
            Dim ls_drow As DatabaseSchemaRow

            ' Creating the table, naming it and adding every row all happen inside this one Try. A
            ' failure at any step abandons the whole table: the partly filled ls_table is never
            ' returned and goes out of scope, so no caller ever sees a table that holds only some
            ' of its columns.
            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' The name is set before any rows exist, and it is the key under which
                ' getTableStruct's DataSet later holds this table. A DataTable that is not yet in
                ' a DataSet accepts any name. A clash with another table's name shows up only when
                ' Tables.Add runs in getTableStruct, never inside this builder.
                ls_table.TableName = "CARDOMODULE"

                ' Inside this block, .NewRow and .Rows both refer to ls_table. Each row created
                ' below therefore takes this table's schema and is added to this table alone. No
                ' other builder's table can receive a row from here.
                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' Every table except TABLE_02 and TABLE_17 opens with this same row:
                    ' FIELD_001, int, not null, identity.
                    ls_drow.FieldName = "FIELD_001"
                    ' The SQL type is stored as text, and nothing in this class parses or checks
                    ' it. Whatever string is written here, including a misspelt one, reaches the
                    ' reader of SQLTypeName unchanged.
                    ls_drow.SQLTypeName = "int"
                    ' DefaultValue and InitializeQuery are String.Empty on every row in this class
                    ' except three. FIELD_102 in TABLE_11 and FIELD_130 in TABLE_19 and TABLE_20
                    ' set DefaultValue; InitializeQuery is empty on every row.
                    ls_drow.DefaultValue = String.Empty
                    ' FIELD_001 is declared both not null and identity, and every FIELD_001 row in
                    ' the class repeats that pair. No other row anywhere in the class combines
                    ' AllowNull False with IsIdentity True, so these two flags together single out
                    ' the key row.
                    ls_drow.AllowNull = False
                    ' No table here marks more than one row as IsIdentity. Where a table has an
                    ' identity column, it is always FIELD_001.
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    ' A row from NewRow stays detached until this Add. Rows keep insertion order,
                    ' so the order of these blocks is the column order that readers of the table
                    ' receive.
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' This column has the same name as its table, but the two are set
                    ' independently, so renaming one leaves the other unchanged.
                    ls_drow.FieldName = "CARDOMODULE"
                    ' varchar(50) is the only type string in this class that carries a length
                    ' inside parentheses. The same text appears on FIELD_007, FIELD_009, FIELD_011
                    ' and FIELD_022 of CARDOCOND. Each copy is written out separately, so changing
                    ' the length means editing every copy that should change.
                    ls_drow.SQLTypeName = "varchar(50)"
                    ls_drow.DefaultValue = String.Empty
                    ' This column allows null and has no default, so an insert may leave it out
                    ' entirely. That makes FIELD_001 the only column of CARDOMODULE whose value is
                    ' required.
                    ls_drow.AllowNull = True
                    ' IsIdentity is written explicitly on every row rather than left to whatever
                    ' the row starts with. The value a reader sees is therefore always the one set
                    ' in these blocks, for the key and for every other column.
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' After this Add the table holds exactly two rows. Index 0 is FIELD_001 and
                    ' index 1 is CARDOMODULE, the order in which the two blocks above run.
                    .Rows.Add(ls_drow)

                End With

                ' This cast cannot fail, because ls_table was created as a
                ' DatabaseSchemaDataTable. It is needed only because the variable is declared as
                ' the base DataTable.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                ' The box is modal and blocks until dismissed. The Function then falls through
                ' with no Return, so this builder yields Nothing to its caller. Every builder
                ' below handles errors the same way.
                MessageBox.Show("getCARDOMODULE: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_02 has no identity column and no nullable column. All three columns, FIELD_002 to
        ''' FIELD_004, are AllowNull False with an empty DefaultValue. getTableStruct adds this
        ''' table last, not second.
        ''' </summary>
        Private Function CreateTABLE02TypeTable() As DatabaseSchemaDataTable
            ' Each builder declares its own table and row variables, so no state passes from one
            ' builder to another. That is why getTableStruct can call this builder last, after the
            ' other twenty, without affecting any table built before it.
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            ' As in every builder, the Try opens before the table exists, so even the constructor
            ' call on the next line is covered by the Catch and its message box.
            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' getTableStruct adds this table after all the others, so in the returned DataSet
                ' it sits at Tables(20). This holds even though its name and its place among the
                ' builders in this class might suggest second position.
                ls_table.TableName = "TABLE_02"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' This is the first of three required columns. None of the three has a
                    ' DefaultValue, so every stored row needs a value in each.
                    ls_drow.FieldName = "FIELD_002"
                    ' SQLTYPE_01 recurs across the class: FIELD_042 in OLDACTIVITY, FIELD_080 and
                    ' FIELD_088 in TABLE_10, and FIELD_091, FIELD_092, FIELD_097 and FIELD_098 in
                    ' TABLE_11. It also appears on FIELD_125 in TABLE_18 and on FIELD_097 and
                    ' FIELD_098 in TABLE_13 and TABLE_19. Only here is it attached to a required
                    ' column.
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ' Outside TABLE_02, only three columns are required, not identity and without
                    ' a default: FIELD_124 in TABLE_18, and FIELD_133 and FIELD_079 in TABLE_21.
                    ' FIELD_130 is also required, but it carries a DefaultValue.
                    ls_drow.AllowNull = False
                    ' None of the three columns is an identity, so nothing in this table's schema
                    ' rows marks a generated value. Every column value of TABLE_02 has to be
                    ' supplied by whoever writes the row.
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' With FIELD_002 added the table has one row. Because TABLE_02 has no key row
                    ' in front, its columns sit at indexes 0, 1 and 2 as FIELD_002, FIELD_003 and
                    ' FIELD_004. In most other tables the first named field is at index 1.
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_003"
                    ' SQLTYPE_02 is the type of 36 rows spread over 11 tables in this class, more
                    ' rows than any other type string. Renaming it in one place leaves every other
                    ' copy untouched, because each row writes the text out separately.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_004"
                    ' SQLTYPE_03 appears in one other place, FIELD_061 of TABLE_07, where the
                    ' column is nullable. The two rows share only the type string and have nothing
                    ' else in common.
                    ls_drow.SQLTypeName = "SQLTYPE_03"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' This Add completes TABLE_02 at three rows. Only CARDOMODULE, with two, is
                    ' smaller.
                    .Rows.Add(ls_drow)

                End With

                ' Reaching this Return means all three Adds succeeded. A caller therefore never
                ' receives a TABLE_02 with fewer than three rows: the table is either complete or
                ' not returned at all.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("getCARDOMODULE: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' CARDOCOND is the widest table, with 36 rows: FIELD_001 plus FIELD_005 through FIELD_039
        ''' in numeric order. Every column after the key is nullable.
        ''' </summary>
        Private Function CreatestsCARDOCONDTypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' The table name added to the DataSet is CARDOCOND. The method name plays no part
                ' in how the table is found.
                ls_table.TableName = "CARDOCOND"

                ' The 36 NewRow and Add pairs in this block run in the order written, with no
                ' loop. Inserting a column means adding a full block at the place where it should
                ' appear in the row order. Every block after that place then moves down one index.
                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' Row index 0 is the key. Each later FIELD_0nn in this table sits at index nn
                    ' minus 4, so FIELD_005 is at 1, FIELD_020 at 16 and FIELD_039 at 35.
                    ' Inserting or removing a block breaks that rule for every block below it.
                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' From this column on, every column in CARDOCOND allows null, so FIELD_001 is
                    ' the only value a row must carry.
                    ls_drow.FieldName = "FIELD_005"
                    ' SQLTYPE_04 is used five times in this table, on FIELD_005, FIELD_006,
                    ' FIELD_008, FIELD_020 and FIELD_039. Elsewhere it appears only on FIELD_040
                    ' and FIELD_041 of OLDACTIVITYPROCESS and on FIELD_124 of TABLE_18.
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_006"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_007"
                    ' This is the first of four varchar(50) columns in CARDOCOND; the others are
                    ' FIELD_009, FIELD_011 and FIELD_022. They share the literal with the second
                    ' column of CARDOMODULE, but nothing links the copies.
                    ls_drow.SQLTypeName = "varchar(50)"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_008"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_009"
                    ls_drow.SQLTypeName = "varchar(50)"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_010"
                    ' SQLTYPE_05 occurs only in this table, here and on FIELD_021. Both of those
                    ' columns sit directly before a varchar(50) column, FIELD_011 and FIELD_022
                    ' respectively.
                    ls_drow.SQLTypeName = "SQLTYPE_05"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_011"
                    ls_drow.SQLTypeName = "varchar(50)"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_012"
                    ' SQLTYPE_06 appears three times in this table, on FIELD_012, FIELD_033 and
                    ' FIELD_036. Its one use outside CARDOCOND is FIELD_048, the first column
                    ' after the key in TABLE_07.
                    ls_drow.SQLTypeName = "SQLTYPE_06"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_013"
                    ' FIELD_013 opens a run of five SQLTYPE_07 columns, FIELD_013 to FIELD_017,
                    ' followed by one SQLTYPE_08 column and one SQLTYPE_09 column. FIELD_025 to
                    ' FIELD_031 repeat the same seven types in the same order. The two runs are
                    ' separate blocks, so an edit to one does not reach the other.
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_014"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_015"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_016"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_017"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_018"
                    ' SQLTYPE_08 appears five times in this table, on FIELD_018, FIELD_023,
                    ' FIELD_030, FIELD_034 and FIELD_037. Its only use outside CARDOCOND is
                    ' FIELD_112 of TABLE_16.
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_019"
                    ' SQLTYPE_09 closes the first seven-column run. It sits on six columns here:
                    ' FIELD_019, FIELD_024, FIELD_031, FIELD_032, FIELD_035 and FIELD_038. It also
                    ' appears on FIELD_082 of TABLE_10 and on FIELD_107 of TABLE_13 and TABLE_19.
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_020"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_021"
                    ls_drow.SQLTypeName = "SQLTYPE_05"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_022"
                    ls_drow.SQLTypeName = "varchar(50)"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_023"
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_024"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_025"
                    ' FIELD_025 is at index 21 and begins the second run of five SQLTYPE_07
                    ' columns, mirroring FIELD_013 to FIELD_017 at indexes 9 to 13. The two runs
                    ' are exactly twelve rows apart.
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_026"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_027"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_028"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_029"
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_030"
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_031"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_032"
                    ' FIELD_031 and FIELD_032 are the only two adjacent SQLTYPE_09 columns in the
                    ' table. Directly after them the table switches to repeating three-column
                    ' groups.
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_033"
                    ' FIELD_033 to FIELD_035 and FIELD_036 to FIELD_038 each run SQLTYPE_06,
                    ' SQLTYPE_08 and SQLTYPE_09 in that order. The table therefore ends with two
                    ' identical type triples just before FIELD_039.
                    ls_drow.SQLTypeName = "SQLTYPE_06"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_034"
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_035"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_036"
                    ls_drow.SQLTypeName = "SQLTYPE_06"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_037"
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_038"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_039"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' This is the 36th Add in the block. FIELD_039 takes SQLTYPE_04, the same type
                    ' as FIELD_005, so the non-key columns of CARDOCOND open and close with the
                    ' same type string.
                    .Rows.Add(ls_drow)

                End With

                ' A caller gets CARDOCOND only after all 35 non-key rows are in place. This one
                ' table holds 36 of the 182 schema rows that the whole class builds.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("getCARDOCOND: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' OLDACTIVITYPROCESS has three columns: the key plus FIELD_040 and FIELD_041, both
        ''' nullable SQLTYPE_04.
        ''' </summary>
        Private Function CreatestsPROCESSPROJTypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' The table is registered as OLDACTIVITYPROCESS, which does not follow the method
                ' name. Looking it up in the returned DataSet takes this string, and it must stay
                ' distinct from OLDACTIVITY.
                ls_table.TableName = "OLDACTIVITYPROCESS"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' The same SQLTYPE_04 string sits on five CARDOCOND columns and on FIELD_124
                    ' of TABLE_18, where that column is required. Matching strings do not tie the
                    ' columns together, so each can be retyped on its own without touching the
                    ' others.
                    ls_drow.FieldName = "FIELD_040"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_041"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' This is the third and last Add, leaving FIELD_001, FIELD_040 and FIELD_041
                    ' at indexes 0, 1 and 2.
                    .Rows.Add(ls_drow)

                End With

                ' getTableStruct puts this table at index 2 of the DataSet, right after
                ' CARDOMODULE at 0 and CARDOCOND at 1.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("getPROJECTINVENTORIES: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' OLDACTIVITY has four columns. The three after the key are nullable and each uses a
        ''' different SQL type.
        ''' </summary>
        Private Function CreatestsPROCESSNODETypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' The table is registered as OLDACTIVITY, not under the method name. Lookups in
                ' the DataSet use this string.
                ls_table.TableName = "OLDACTIVITY"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_042 carries SQLTYPE_01, the same string as FIELD_002, the required
                    ' first column of TABLE_02. Here the column allows null.
                    ls_drow.FieldName = "FIELD_042"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_043"
                    ' SQLTYPE_10 is shared with FIELD_100 of TABLE_11 and with all ten columns of
                    ' TABLE_17. No other rows use it.
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_044"
                    ' SQLTYPE_11 appears on exactly one other row in the class, FIELD_129 of
                    ' TABLE_19.
                    ls_drow.SQLTypeName = "SQLTYPE_11"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                ' In the returned DataSet this table is Tables(3), immediately after
                ' OLDACTIVITYPROCESS. A lookup by name matches whole names, so asking for
                ' OLDACTIVITY never returns OLDACTIVITYPROCESS, even though one name is the start
                ' of the other.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreatestsPROCESSNODETypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' OATABLE has four columns: the key plus FIELD_045, FIELD_046 and FIELD_047. TABLE_08
        ''' repeats all four with the same types and flags, and a change here does not carry over to
        ''' it.
        ''' </summary>
        Private Function CreateOATABLETypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' OATABLE is added fifth, at index 4. TABLE_08, with identical columns, comes two
                ' places later at index 6, with TABLE_07 between them.
                ls_table.TableName = "OATABLE"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_045"
                    ' SQLTYPE_12 appears on four rows in the whole class: FIELD_045 and FIELD_046
                    ' here, and the same two fields in TABLE_08.
                    ls_drow.SQLTypeName = "SQLTYPE_12"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_046"
                    ls_drow.SQLTypeName = "SQLTYPE_12"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_047"
                    ' SQLTYPE_13 here matches FIELD_047 of TABLE_08 and the four columns FIELD_056
                    ' to FIELD_059 of TABLE_07. Those six rows are the only ones with this type.
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                ' Four rows reach the caller: the key at index 0, then FIELD_045, FIELD_046 and
                ' FIELD_047 at 1 to 3. TABLE_08 uses the same indexes for the same names, so code
                ' reading either table by position sees the same layout.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("getOATABLE: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_07 has 30 rows: FIELD_001 plus FIELD_048 through FIELD_076 in numeric order. All
        ''' columns after the key are nullable.
        ''' </summary>
        Private Function CreateTABLE07TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is stored at index 5 of the DataSet. With 30 rows it is the second
                ' largest table, after the 36 rows of CARDOCOND.
                ls_table.TableName = "TABLE_07"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' The key is row 0. Each FIELD_0nn after it sits at index nn minus 47, so
                    ' FIELD_048 is row 1, FIELD_061 is row 14 and FIELD_076 is row 29.
                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_048"
                    ' SQLTYPE_06 ties this first non-key column to FIELD_012, FIELD_033 and
                    ' FIELD_036 of CARDOCOND. No other column in TABLE_07 uses it.
                    ls_drow.SQLTypeName = "SQLTYPE_06"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_049"
                    ' SQLTYPE_14 is used only in this table, on FIELD_049, FIELD_060 and
                    ' FIELD_062.
                    ls_drow.SQLTypeName = "SQLTYPE_14"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_050"
                    ' SQLTYPE_15 sits on FIELD_050 and FIELD_065 here. It also appears in five
                    ' other tables, each time on a single column: FIELD_090, FIELD_106, FIELD_108,
                    ' FIELD_113 and FIELD_128.
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_051"
                    ' SQLTYPE_16 covers FIELD_051, FIELD_053 and FIELD_054 in this table. Outside
                    ' it, the type appears on FIELD_126 of TABLE_18 and on FIELD_131 of TABLE_19
                    ' and TABLE_20.
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_052"
                    ' SQLTYPE_17 occurs on only two rows in the class: here, and on FIELD_075 near
                    ' the end of this same table.
                    ls_drow.SQLTypeName = "SQLTYPE_17"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_053"
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_054"
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_055"
                    ' SQLTYPE_18 is used only by FIELD_055 and FIELD_067, both in this table.
                    ls_drow.SQLTypeName = "SQLTYPE_18"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_056"
                    ' FIELD_056 to FIELD_059 form a run of four SQLTYPE_13 columns at rows 9 to
                    ' 12. This is the longest run of one type in TABLE_07.
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_057"
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_058"
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_059"
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_060"
                    ls_drow.SQLTypeName = "SQLTYPE_14"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_061"
                    ' FIELD_061 is the only nullable SQLTYPE_03 column. The one other use of that
                    ' type is FIELD_004 of TABLE_02, where the column is required.
                    ls_drow.SQLTypeName = "SQLTYPE_03"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_062"
                    ls_drow.SQLTypeName = "SQLTYPE_14"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_063"
                    ' SQLTYPE_19 is found only on FIELD_063 and FIELD_064, two adjacent columns at
                    ' rows 16 and 17 of this table.
                    ls_drow.SQLTypeName = "SQLTYPE_19"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_064"
                    ls_drow.SQLTypeName = "SQLTYPE_19"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_065"
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_066"
                    ' FIELD_066 is the first of five SQLTYPE_02 columns in this table; the others
                    ' are FIELD_069, FIELD_070, FIELD_071 and FIELD_076.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_067"
                    ls_drow.SQLTypeName = "SQLTYPE_18"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_068"
                    ' SQLTYPE_20 sits on FIELD_068 and on FIELD_072 to FIELD_074 in this table.
                    ' Its one use outside TABLE_07 is FIELD_086 of TABLE_16.
                    ls_drow.SQLTypeName = "SQLTYPE_20"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_069"
                    ' FIELD_069 to FIELD_071 are three SQLTYPE_02 columns in a row. They are
                    ' followed directly by three SQLTYPE_20 columns, FIELD_072 to FIELD_074, so
                    ' rows 22 to 27 form two runs of three.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_070"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_071"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_072"
                    ls_drow.SQLTypeName = "SQLTYPE_20"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_073"
                    ls_drow.SQLTypeName = "SQLTYPE_20"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_074"
                    ls_drow.SQLTypeName = "SQLTYPE_20"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_075"
                    ls_drow.SQLTypeName = "SQLTYPE_17"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_076 is the 30th and last row, at index 29 by the nn minus 47 rule.
                    ls_drow.FieldName = "FIELD_076"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                ' This table is returned only after all thirty Adds have succeeded. A failure on
                ' any of them sends control to the Catch, and the thirty-row table is dropped as a
                ' whole.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE07TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_08 has the same column layout as OATABLE under a different table name. Changes
        ''' meant for both tables have to be made in both builders.
        ''' </summary>
        Private Function CreateTABLE08TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' TABLE_08 goes in at index 6, two places after OATABLE. The DataSet keys tables
                ' by name, so identical column rows in the two tables cause no clash; each table
                ' keeps its own four rows.
                ls_table.TableName = "TABLE_08"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_045 to FIELD_047 repeat OATABLE row for row: SQLTYPE_12, SQLTYPE_12,
                    ' then SQLTYPE_13.
                    ls_drow.FieldName = "FIELD_045"
                    ls_drow.SQLTypeName = "SQLTYPE_12"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_046"
                    ls_drow.SQLTypeName = "SQLTYPE_12"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_047"
                    ls_drow.SQLTypeName = "SQLTYPE_13"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                ' As with OATABLE, a successful return carries exactly four rows. The two tables
                ' keep equal row counts only as long as both builders are edited together.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE08TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_09 has four columns: the key, then FIELD_077, FIELD_078 and FIELD_079. FIELD_077
        ''' and FIELD_079 are SQLTYPE_02 here and in TABLE_12, TABLE_15 and TABLE_21. TABLE_14,
        ''' however, declares FIELD_079 as SQLTYPE_23, so a shared field name here does not mean a
        ''' shared type.
        ''' </summary>
        Private Function CreateTABLE09TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 7. It lists FIELD_077 before FIELD_079, while
                ' TABLE_12, TABLE_15 and TABLE_21 list FIELD_079 before FIELD_077. Row 3 is
                ' therefore FIELD_079 here but FIELD_077 in those three tables.
                ls_table.TableName = "TABLE_09"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_077"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_078"
                    ' SQLTYPE_21 is shared with FIELD_081, FIELD_086 and FIELD_087 of TABLE_10 and
                    ' appears on no other row.
                    ls_drow.SQLTypeName = "SQLTYPE_21"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_079"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE09TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_10 has ten columns: FIELD_001 plus FIELD_080 through FIELD_088. Here FIELD_085 is
        ''' SQLTYPE_02 and FIELD_086 is SQLTYPE_21. TABLE_16 declares both names with other types.
        ''' </summary>
        Private Function CreateTABLE10TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 8. It is the only table that uses SQLTYPE_22, on
                ' FIELD_083 and FIELD_084 at rows 4 and 5.
                ls_table.TableName = "TABLE_10"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_080"
                    ' SQLTYPE_01 opens and closes the non-key columns of this table, on FIELD_080
                    ' at row 1 and FIELD_088 at row 9.
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_081"
                    ls_drow.SQLTypeName = "SQLTYPE_21"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_082"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_083"
                    ls_drow.SQLTypeName = "SQLTYPE_22"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_084"
                    ls_drow.SQLTypeName = "SQLTYPE_22"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_085"
                    ' FIELD_085 is row 6 and FIELD_086 is row 7 here, against rows 4 and 5 in
                    ' TABLE_16. Code that reads these columns by position needs a separate index
                    ' for each table.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_086"
                    ls_drow.SQLTypeName = "SQLTYPE_21"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_087"
                    ls_drow.SQLTypeName = "SQLTYPE_21"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_088"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                ' Ten rows, at indexes 0 to 9, reach the caller only when every Add above has
                ' succeeded.
                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE10TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_11 has 16 rows: FIELD_001 plus FIELD_089 through FIELD_103. FIELD_094 to FIELD_099
        ''' appear again in TABLE_13 and TABLE_19 with the same types. In those tables they come in
        ''' the order 099, 097, 098, 094, 095, 096.
        ''' </summary>
        Private Function CreateTABLE11TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 9. Its 16 rows make it the third largest table,
                ' after CARDOCOND and TABLE_07.
                ls_table.TableName = "TABLE_11"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' The key is row 0. Each later FIELD_nnn sits at index nnn minus 88, from
                    ' FIELD_089 at 1 to FIELD_103 at 15.
                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_089"
                    ' SQLTYPE_23 followed by SQLTYPE_15 also opens TABLE_13, on FIELD_105 and
                    ' FIELD_106. The same two types make up TABLE_14's FIELD_079 and FIELD_108,
                    ' and those are the only three rows with SQLTYPE_23.
                    ls_drow.SQLTypeName = "SQLTYPE_23"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_090"
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_091"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_092"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_093"
                    ' FIELD_093 to FIELD_096 are four SQLTYPE_02 columns in a row. Of these, only
                    ' FIELD_094 to FIELD_096 recur in TABLE_13 and TABLE_19; FIELD_093 stays
                    ' unique to this table.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_094"
                    ' FIELD_094 is row 6 here, row 7 in TABLE_13 and row 8 in TABLE_19. The shared
                    ' columns can therefore be matched between tables only by name, not by
                    ' position.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_095"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_096"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_097"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_098"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_099"
                    ' SQLTYPE_24 is used only by FIELD_099, here and in TABLE_13 and TABLE_19.
                    ls_drow.SQLTypeName = "SQLTYPE_24"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_100"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_101"
                    ' No other row in the class uses SQLTYPE_25.
                    ls_drow.SQLTypeName = "SQLTYPE_25"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_102 carries the same DefaultValue text as FIELD_130 in TABLE_19 and
                    ' TABLE_20 but keeps AllowNull True. It is the only column in TABLE_11 with a
                    ' non-empty DefaultValue.
                    ls_drow.FieldName = "FIELD_102"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = "DEFAULT_01"
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_103"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' FIELD_103 is row 15 and the last row. It shares SQLTYPE_02 with FIELD_102
                    ' directly above it, but it has an empty DefaultValue.
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE11TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_12 has four columns: the key, FIELD_104, FIELD_079 and FIELD_077, all nullable
        ''' after the key. TABLE_15 has the same shape with FIELD_109 in second place, and TABLE_21
        ''' has it with FIELD_133 but different nullability.
        ''' </summary>
        Private Function CreateTABLE12TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 10. TABLE_12, TABLE_15 and TABLE_21 each have
                ' FIELD_079 at row 2 and FIELD_077 at row 3. Code that reads those columns by
                ' position in one of these tables reads the same fields in the other two.
                ls_table.TableName = "TABLE_12"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_104"
                    ' FIELD_104 appears in no other table. Editing it affects only TABLE_12.
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_079"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_077"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE12TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_13 has ten rows. From FIELD_107 onward its columns match TABLE_19 in order, type
        ''' and nullability: FIELD_107, FIELD_099, FIELD_097, FIELD_098, FIELD_094, FIELD_095 and
        ''' FIELD_096.
        ''' </summary>
        Private Function CreateTABLE13TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 11, between TABLE_12 and TABLE_14.
                ls_table.TableName = "TABLE_13"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_105"
                    ' FIELD_105 and FIELD_106 are found in no other table, so edits to them affect
                    ' TABLE_13 alone.
                    ls_drow.SQLTypeName = "SQLTYPE_23"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_106"
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_107"
                    ' FIELD_107 begins the seven columns shared with TABLE_19. It is row 3 here
                    ' but row 4 in TABLE_19, because TABLE_19 puts three columns (FIELD_128,
                    ' FIELD_129 and FIELD_130) before it instead of two.
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_099"
                    ls_drow.SQLTypeName = "SQLTYPE_24"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_097"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_098"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_094"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_095"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_096"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' FIELD_096 is the tenth row, at index 9. In TABLE_19 the same column is
                    ' followed by FIELD_131 and FIELD_132, which this table does not have.
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE13TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_14 has three columns. Its FIELD_079 uses SQLTYPE_23, while the four other tables
        ''' that have FIELD_079 use SQLTYPE_02.
        ''' </summary>
        Private Function CreateTABLE14TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 12. With three rows it ties with TABLE_02 and
                ' OLDACTIVITYPROCESS; only CARDOMODULE is smaller.
                ls_table.TableName = "TABLE_14"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' This type differs from FIELD_079 in TABLE_09, TABLE_12, TABLE_15 and
                    ' TABLE_21. Changing it affects only TABLE_14.
                    ls_drow.FieldName = "FIELD_079"
                    ls_drow.SQLTypeName = "SQLTYPE_23"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_108"
                    ' FIELD_108 appears only in this table, at row 2. Changing it touches no other
                    ' builder.
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE14TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_15 matches TABLE_12 except for its second column, FIELD_109. Every column after
        ''' the key is nullable SQLTYPE_02.
        ''' </summary>
        Private Function CreateTABLE15TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 13, three places after TABLE_12, whose layout it
                ' shares apart from the second column.
                ls_table.TableName = "TABLE_15"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_109"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_079"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_077"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE15TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_16 has seven columns. FIELD_110 and FIELD_085 are plain int, nullable and not
        ''' identity; FIELD_001 is the only int column here with IsIdentity set.
        ''' </summary>
        Private Function CreateTABLE16TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 14. It is the only table with int columns other
                ' than FIELD_001: FIELD_110 and FIELD_085.
                ls_table.TableName = "TABLE_16"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_110"
                    ' FIELD_110 uses the same type text as the key but differs in AllowNull and
                    ' IsIdentity. It is the flags, not the type, that mark FIELD_001 as the key
                    ' row.
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_111"
                    ' SQLTYPE_26 appears on this row only.
                    ls_drow.SQLTypeName = "SQLTYPE_26"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_112"
                    ls_drow.SQLTypeName = "SQLTYPE_08"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_085 is int here but SQLTYPE_02 in TABLE_10. The two tables do not
                    ' share one definition.
                    ls_drow.FieldName = "FIELD_085"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_086 is SQLTYPE_20 here but SQLTYPE_21 in TABLE_10.
                    ls_drow.FieldName = "FIELD_086"
                    ls_drow.SQLTypeName = "SQLTYPE_20"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_113"
                    ' FIELD_113 is the seventh and last row, at index 6.
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE16TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_17 is the only table with no FIELD_001 row and no row marked IsIdentity. Its ten
        ''' columns, FIELD_114 through FIELD_123, are all nullable SQLTYPE_10, so no column in it is
        ''' required.
        ''' </summary>
        Private Function CreateTABLE17TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 15. It has no key row, so code that takes row 0 of
                ' each table to be FIELD_001 finds FIELD_114 here, just as it finds FIELD_002 in
                ' TABLE_02.
                ls_table.TableName = "TABLE_17"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ' The first column of TABLE_17 is FIELD_114. No key row comes before it,
                    ' unlike every other table except TABLE_02.
                    ls_drow.FieldName = "FIELD_114"
                    ' All ten rows use SQLTYPE_10, and row i holds FIELD_(114 + i): row 0 is
                    ' FIELD_114 and row 9 is FIELD_123.
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_115"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_116"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_117"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_118"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_119"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_120"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_121"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_122"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_123"
                    ls_drow.SQLTypeName = "SQLTYPE_10"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    ' FIELD_123 is row 9, the last of ten.
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE17TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_18 has five columns. FIELD_124 is the only required column besides the key, and it
        ''' has no DefaultValue, so every row needs a value for it.
        ''' </summary>
        Private Function CreateTABLE18TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 16. Its four non-key columns each use a different
                ' type: SQLTYPE_04, SQLTYPE_01, SQLTYPE_16 and SQLTYPE_07.
                ls_table.TableName = "TABLE_18"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' This column is AllowNull False with an empty DefaultValue, so it has to be
                    ' filled on every insert.
                    ls_drow.FieldName = "FIELD_124"
                    ls_drow.SQLTypeName = "SQLTYPE_04"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_125"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_126"
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_127"
                    ' FIELD_127 is the only SQLTYPE_07 column outside the ten SQLTYPE_07 columns
                    ' of CARDOCOND.
                    ls_drow.SQLTypeName = "SQLTYPE_07"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE18TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_19 has 13 rows. FIELD_130 is its only required column besides the key. FIELD_107
        ''' to FIELD_096 repeat TABLE_13, and FIELD_130 to FIELD_132 repeat TABLE_20.
        ''' </summary>
        Private Function CreateTABLE19TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 17. Of its 13 rows, seven are shared by name and
                ' type with TABLE_13 and three with TABLE_20. That leaves FIELD_128 and FIELD_129,
                ' besides the key, as columns of its own.
                ls_table.TableName = "TABLE_19"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_128"
                    ' FIELD_128 and FIELD_129 occur only in this table, at rows 1 and 2.
                    ls_drow.SQLTypeName = "SQLTYPE_15"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_129"
                    ls_drow.SQLTypeName = "SQLTYPE_11"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_130"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ' This is one of only two field names with a non-empty DefaultValue, and the
                    ' only one combining it with AllowNull False. TABLE_20 declares FIELD_130 with
                    ' the same type, default and flags, so the two definitions must be edited
                    ' together to stay alike.
                    ls_drow.DefaultValue = "DEFAULT_01"
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_107 sits at row 4, directly after FIELD_130. It starts the
                    ' seven-column sequence taken from TABLE_13, which ends with FIELD_096 at row
                    ' 10.
                    ls_drow.FieldName = "FIELD_107"
                    ls_drow.SQLTypeName = "SQLTYPE_09"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_099"
                    ls_drow.SQLTypeName = "SQLTYPE_24"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_097"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_098"
                    ls_drow.SQLTypeName = "SQLTYPE_01"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_094"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_095"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_096"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_131"
                    ' FIELD_131 and FIELD_132 close the table at rows 11 and 12. They are also the
                    ' last two rows of TABLE_20, at rows 4 and 5 there.
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_132"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE19TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_20 has six columns. FIELD_130, FIELD_131 and FIELD_132 are defined exactly as in
        ''' TABLE_19, while FIELD_133 is nullable here but required in TABLE_21.
        ''' </summary>
        Private Function CreateTABLE20TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 18, right after TABLE_19. It repeats TABLE_19's
                ' FIELD_130, FIELD_131 and FIELD_132 at rows 3, 4 and 5.
                ls_table.TableName = "TABLE_20"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_133"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' FIELD_134 is found in no other table. Every other non-key column here also
                    ' appears in TABLE_19 or TABLE_21.
                    ls_drow.FieldName = "FIELD_134"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ' This matches FIELD_130 in TABLE_19 exactly: SQLTYPE_02, the same
                    ' DefaultValue, and not null.
                    ls_drow.FieldName = "FIELD_130"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = "DEFAULT_01"
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_131"
                    ls_drow.SQLTypeName = "SQLTYPE_16"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_132"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE20TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' TABLE_21 has the same four field names as TABLE_12, with FIELD_133 in second place. Here
        ''' FIELD_133 and FIELD_079 are AllowNull False with no DefaultValue, while FIELD_077 stays
        ''' nullable.
        ''' </summary>
        Private Function CreateTABLE21TypeTable() As DatabaseSchemaDataTable
            Dim ls_table As DataTable
            Dim ls_drow As DatabaseSchemaRow

            Try
                'Create table
                ls_table = New DatabaseSchemaDataTable

                ' This table is added at index 19, the last position before TABLE_02. With
                ' FIELD_001, FIELD_133 and FIELD_079 required, it ties with TABLE_02 for the most
                ' required columns, three each.
                ls_table.TableName = "TABLE_21"

                With ls_table

                    'Table data

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_001"
                    ls_drow.SQLTypeName = "int"
                    ls_drow.DefaultValue = String.Empty
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = True
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_133"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ' FIELD_133 is required here but nullable in TABLE_20.
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_079"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ' FIELD_079 is required only in this table. In TABLE_09, TABLE_12, TABLE_14
                    ' and TABLE_15 it is nullable.
                    ls_drow.AllowNull = False
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                    ls_drow = .NewRow

                    ls_drow.FieldName = "FIELD_077"
                    ls_drow.SQLTypeName = "SQLTYPE_02"
                    ls_drow.DefaultValue = String.Empty
                    ' FIELD_077 stays nullable, so the required columns of TABLE_21 are exactly
                    ' FIELD_001, FIELD_133 and FIELD_079.
                    ls_drow.AllowNull = True
                    ls_drow.IsIdentity = False
                    ls_drow.InitializeQuery = String.Empty
                    .Rows.Add(ls_drow)

                End With

                Return DirectCast(ls_table, DatabaseSchemaDataTable)

            Catch ex As Exception
                MessageBox.Show("CreateTABLE21TypeTable: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Builds the whole schema description in one call: 21 tables, each holding one row per
        ''' column. The class keeps no fields and caches nothing, so each call rebuilds every table
        ''' and returns a new DataSet owned by the caller. On any exception it shows an error box
        ''' and ends without a Return, so the result is Nothing.
        ''' </summary>
        Public Shared Function getTableStruct() As DataSet

            ' The builders are instance methods, but this instance holds no state. It exists only
            ' to reach the private builders from this Shared function.
            Dim myStruct As New CLS_ABCPSTRUCT()

            ' The Try covers creating the DataSet and all 21 builder calls with their Adds. A
            ' failure at any of them skips the remaining Adds and the Return.
            Try

                ' The DataSet name is a fixed label for the whole set. The tables inside are found
                ' by their own TableName values, not by this name.
                Dim ls_dataset As New DataSet("QC_essentials")

                ' A builder that fails shows its own message box and then returns Nothing.
                ' Tables.Add rejects Nothing with ArgumentNullException, which is caught below. So
                ' one failed builder produces two message boxes, and the caller gets no DataSet at
                ' all rather than a set with one table missing.
                Dim ls_datatable As DataTable = myStruct.CreateCARDOMODULETypeTable()
                ' Tables.Add throws DuplicateNameException if a table with the same TableName is
                ' already in the set. Every builder must keep a name distinct from the other 20. A
                ' DataTable can belong to only one DataSet; that holds here because every builder
                ' creates a new table on each call.
                ls_dataset.Tables.Add(ls_datatable)
                ' A parameterless Function may be called without the empty parentheses in Visual
                ' Basic. These calls still run the builder, the same as the first call written
                ' with ().
                ls_datatable = myStruct.CreatestsCARDOCONDTypeTable
                ' CARDOCOND becomes Tables(1). Each Add below places its table at the next free
                ' index, following the order of these calls rather than the order in which the
                ' builders are declared.
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreatestsPROCESSPROJTypeTable
                ' OLDACTIVITYPROCESS lands at index 2. A lookup by name does not depend on
                ' position, so Tables("OLDACTIVITYPROCESS") keeps working if these pairs are
                ' reordered; only index-based reads would change.
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreatestsPROCESSNODETypeTable
                ' OLDACTIVITY takes index 3 and OATABLE, added next, takes index 4.
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateOATABLETypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE07TypeTable
                ' From TABLE_07 at index 5 through TABLE_21 at index 19, each TABLE_nn lands at
                ' index nn minus 2. For example, TABLE_11 is Tables(9) and TABLE_17 is Tables(15).
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE08TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE09TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE10TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE11TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE12TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE13TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE14TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE15TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE16TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE17TypeTable
                ' TABLE_17 goes in at index 15. Apart from TABLE_02, it is the only added table
                ' whose row 0 is not FIELD_001.
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE18TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE19TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE20TypeTable
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE21TypeTable
                ' After TABLE_21 the set holds 20 tables; TABLE_02 becomes the 21st.
                ls_dataset.Tables.Add(ls_datatable)
                ls_datatable = myStruct.CreateTABLE02TypeTable
                ' TABLE_02 is added last, although its builder is the second one defined.
                ' DataSet.Tables keeps insertion order. Any code that reads these tables by
                ' position depends on this exact sequence of 21 Add calls, and moving one pair
                ' shifts the index of every table after it.
                ls_dataset.Tables.Add(ls_datatable)

                ' At this point Tables.Count is 21, and the tables hold 182 schema rows in all.
                ' Nothing here calls AcceptChanges, so every row is still in the Added state when
                ' the caller receives the DataSet.
                Return ls_dataset

            Catch ex As Exception
                ' TargetSite names the method in which the exception was raised, which need not be
                ' one of the builders. A failing builder has already shown its own box before this
                ' one appears.
                MessageBox.Show("Esquema de datos: " & ex.TargetSite.Name & "  " & ex.Message, "Presentation", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Function

    End Class

End Namespace
