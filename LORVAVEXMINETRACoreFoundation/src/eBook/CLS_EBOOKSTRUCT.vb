' Builds three in-memory schema descriptions, each a GeneralTables.DatabaseSchemaDataTable whose
' rows each describe one database column by field name, SQL type name, default value, nullability,
' identity flag and an initialization query. Each private builder creates a fresh table, names it,
' appends its column rows in a fixed order and returns it, so the order of the Rows.Add calls is
' the column order any consumer sees. The builders share no state and can be called in any order.
' All text values come from n.a calls with numeric keys, and several keys repeat across builders,
' so some field names and types are shared between schemas. If any step throws, a builder shows a
' message box and returns Nothing, never a partly filled table.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.Data
Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT

    Private schemaTable As DataTable

    ''' <summary>
    ''' Builds the seven-row schema whose table name comes from n.a(1458607533): one non-null
    ''' identity column first, then six nullable, non-identity columns. result stays Nothing until
    ''' the very end of the Try, so a failure after some rows were added still returns Nothing;
    ''' callers must test the result for Nothing before using it.
    ''' </summary>
    Private Function CreateEBookSchema() As GeneralTables.DatabaseSchemaDataTable
        Dim result As GeneralTables.DatabaseSchemaDataTable = Nothing
        Try

            ' A new table is created on every call and no field keeps it, so each caller gets its
            ' own instance and changes to it do not affect later calls.
            Dim table As New GeneralTables.DatabaseSchemaDataTable
            ' The typed table is also held through a plain DataTable reference, so NewRow below
            ' returns a DataRow; assigning that to a DatabaseSchemaRow variable is an implicit
            ' narrowing conversion that works only when the table produces rows of that class,
            ' otherwise an InvalidCastException lands in the Catch.
            table.TableName = n.a(1458607533) : Dim schema As DataTable = table
            Dim identityRow As GeneralTables.DatabaseSchemaRow
            ' NewRow gives a detached row with the table's columns; it joins schema.Rows only at
            ' the matching Rows.Add, and that call fixes its position in the schema.
            identityRow = schema.NewRow
            identityRow.FieldName = n.a(1458609999)
            ' The identity column of all three builders uses this same SQL type key,
            ' n.a(1458609990).
            identityRow.SQLTypeName = n.a(1458609990)
            identityRow.DefaultValue = String.Empty 'None
            identityRow.AllowNull = False 'Don't allow nulls
            ' This identity row is the only row in this table with AllowNull False or IsIdentity
            ' True; every later row sets both flags the other way.
            identityRow.IsIdentity = True 'Identity
            identityRow.InitializeQuery = String.Empty
            schema.Rows.Add(identityRow)
            Dim secondRow As GeneralTables.DatabaseSchemaRow
            secondRow = schema.NewRow
            secondRow.FieldName = n.a(1458607196)
            secondRow.SQLTypeName = n.a(1458609990)
            secondRow.DefaultValue = String.Empty 'No value
            secondRow.AllowNull = True 'Allow nulls
            secondRow.IsIdentity = False 'Not an identity
            secondRow.InitializeQuery = String.Empty
            schema.Rows.Add(secondRow)
            ' row is reused for several columns below: each NewRow returns a new object and the
            ' earlier one is already held by schema.Rows, so reassigning the variable leaves added
            ' rows untouched.
            Dim row As GeneralTables.DatabaseSchemaRow
            row = schema.NewRow
            row.FieldName = n.a(1458607181) 'eBook type
            row.SQLTypeName = n.a(1458607170)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)
            Dim fourthRow As GeneralTables.DatabaseSchemaRow
            fourthRow = schema.NewRow
            fourthRow.FieldName = n.a(1458607215) 'Active
            fourthRow.SQLTypeName = n.a(1458609830)
            ' This row and the fifth row of the column schema are the only rows to take the
            ' n.a(1458606493) default; every other row in this table uses String.Empty.
            fourthRow.DefaultValue = n.a(1458606493)
            fourthRow.AllowNull = True 'Allow nulls
            fourthRow.IsIdentity = False 'Not an identity
            fourthRow.InitializeQuery = String.Empty
            schema.Rows.Add(fourthRow)

            row = schema.NewRow
            row.FieldName = n.a(1458607891) 'eBook Redirection
            ' Shares its SQL type key with the identity and second rows, but unlike the identity
            ' row it allows nulls.
            row.SQLTypeName = n.a(1458609990)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458607872) 'eBook SelectFrom
            row.SQLTypeName = n.a(1458608835)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458607133) 'eBook Expression
            row.SQLTypeName = n.a(1458608708)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            ' Reached only after all seven Rows.Add calls succeed; schema still points at table,
            ' so the typed instance is what gets returned.
            result = schema

        Catch ex As Exception
            ' The exception is not rethrown: a modal box shows the n.a(1458607123) text followed
            ' directly by ex.Message, and the function then returns Nothing.
            MessageBox.Show(n.a(1458607123) & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the 34-row column schema named by n.a(1458621016) with the same pattern: a non-null
    ''' identity column first, then 33 nullable, non-identity columns in Rows.Add order. Unlike the
    ''' first builder, many rows here set both a DefaultValue and a non-empty InitializeQuery, and
    ''' every InitializeQuery key used here is distinct. As before, result is assigned only after
    ''' the last row, so any failure yields Nothing.
    ''' </summary>
    Private Function CreateEBookColumnSchema() As GeneralTables.DatabaseSchemaDataTable
        Dim result As GeneralTables.DatabaseSchemaDataTable = Nothing
        Try


            Dim table As New GeneralTables.DatabaseSchemaDataTable
            table.TableName = n.a(1458621016) : Dim schema As DataTable = table
            Dim identityRow As GeneralTables.DatabaseSchemaRow
            identityRow = schema.NewRow
            ' The same field name key n.a(1458621002) appears again in the dynamic-field schema,
            ' where it is an ordinary nullable column with a default instead of the identity.
            identityRow.FieldName = n.a(1458621002)
            identityRow.SQLTypeName = n.a(1458609990)
            identityRow.DefaultValue = String.Empty 'None
            identityRow.AllowNull = False 'Don't allow nulls
            identityRow.IsIdentity = True 'Identity
            identityRow.InitializeQuery = String.Empty
            schema.Rows.Add(identityRow)
            Dim secondRow As GeneralTables.DatabaseSchemaRow
            secondRow = schema.NewRow
            secondRow.FieldName = n.a(1458621051)
            secondRow.SQLTypeName = n.a(1458608708)
            secondRow.DefaultValue = String.Empty 'No value
            secondRow.AllowNull = True 'Allow nulls
            secondRow.IsIdentity = False 'Not an identity
            secondRow.InitializeQuery = String.Empty
            schema.Rows.Add(secondRow)
            Dim row As GeneralTables.DatabaseSchemaRow
            row = schema.NewRow
            row.FieldName = n.a(1458621032) 'Field EBook Type
            row.SQLTypeName = n.a(1458608639)
            row.DefaultValue = String.Empty
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            ' First row in this table with a non-empty InitializeQuery; it keeps a String.Empty
            ' default, as the row using n.a(1458609325) further down also does.
            row.InitializeQuery = n.a(1458620952)
            schema.Rows.Add(row)
            Dim fourthRow As GeneralTables.DatabaseSchemaRow
            fourthRow = schema.NewRow
            ' Key n.a(1458620970) is also the identity field name of the dynamic-field schema, so
            ' the same name is nullable and non-identity here but the required identity column
            ' there.
            fourthRow.FieldName = n.a(1458620970) 'Field EBook ACTIVE

            fourthRow.SQLTypeName = n.a(1458609990)
            fourthRow.DefaultValue = String.Empty 'None
            fourthRow.AllowNull = True 'Allow nulls
            fourthRow.IsIdentity = False 'Not an identity
            fourthRow.InitializeQuery = String.Empty
            schema.Rows.Add(fourthRow)
            Dim fifthRow As GeneralTables.DatabaseSchemaRow
            fifthRow = schema.NewRow
            fifthRow.FieldName = n.a(1458621144)
            fifthRow.SQLTypeName = n.a(1458608737)
            ' The fifth and sixth rows share SQL type key n.a(1458608737), but only the fifth
            ' takes the n.a(1458606493) default.
            fifthRow.DefaultValue = n.a(1458606493)
            fifthRow.AllowNull = True 'Allow nulls
            fifthRow.IsIdentity = False 'Not an identity
            fifthRow.InitializeQuery = String.Empty
            schema.Rows.Add(fifthRow)
            Dim sixthRow As GeneralTables.DatabaseSchemaRow

            sixthRow = schema.NewRow
            sixthRow.FieldName = n.a(1458621129)
            sixthRow.SQLTypeName = n.a(1458608737)
            sixthRow.DefaultValue = String.Empty 'None
            sixthRow.AllowNull = True 'Allow nulls
            sixthRow.IsIdentity = False 'Not an identity
            sixthRow.InitializeQuery = String.Empty
            schema.Rows.Add(sixthRow)

            Dim seventhRow As GeneralTables.DatabaseSchemaRow

            seventhRow = schema.NewRow
            seventhRow.FieldName = n.a(1458621177) 'LabelCaption Column
            seventhRow.SQLTypeName = n.a(1458610152)
            ' The only row in the file that uses the n.a(1458605879) default.
            seventhRow.DefaultValue = n.a(1458605879)
            seventhRow.AllowNull = True 'Allow nulls
            seventhRow.IsIdentity = False 'Not an identity
            seventhRow.InitializeQuery = String.Empty
            schema.Rows.Add(seventhRow)

            ' row, first declared for the third column, is reused for every remaining column of
            ' this table.
            row = schema.NewRow
            row.FieldName = n.a(1458621166) 'ColumnMember field name
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458621084) 'FOLDER
            row.SQLTypeName = n.a(1458609702)
            ' Same field name, SQL type and default keys as the folder row of the dynamic-field
            ' schema, but a different InitializeQuery key (n.a(1458621060) here, n.a(1458619712)
            ' there), so editing one leaves the other unchanged.
            row.DefaultValue = n.a(1458621074)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458621060)
            schema.Rows.Add(row)

            row = schema.NewRow
            ' This row and the next two use the same field name and SQL type keys as the fourth,
            ' fifth and seventh rows of the dynamic-field schema, keeping those columns alike in
            ' both tables.
            row.FieldName = n.a(1458620761) 'fRelatedTable
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620750) 'FieldRelatedTable
            row.SQLTypeName = n.a(1458608737)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458620796) 'RelationFieldOfTable
            row.SQLTypeName = n.a(1458608708)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458608034) 'ReferenceField
            row.SQLTypeName = n.a(1458609990)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458620786) 'fValueField
            row.SQLTypeName = n.a(1458620768)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620690) 'fValueRecord
            row.SQLTypeName = n.a(1458608708)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            ' This row and the one labelled as the second display field share SQL type key
            ' n.a(1458620724), and each is followed by a row of type n.a(1458608491), giving two
            ' matching field-and-record pairs.
            row.FieldName = n.a(1458620673) 'fDisplayField
            row.SQLTypeName = n.a(1458620724)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620707) 'fDisplayRecord
            row.SQLTypeName = n.a(1458608491)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)
            row = schema.NewRow
            row.FieldName = n.a(1458620886) 'fDisplayField2
            row.SQLTypeName = n.a(1458620724)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            ' The record row of the second pair: same SQL type key and flags as the record row of
            ' the first pair, with its own field name key.
            row.FieldName = n.a(1458620869)
            row.SQLTypeName = n.a(1458608491)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            ' From here on, each row in this builder that takes the n.a(1458607865) default also
            ' gets its own non-empty InitializeQuery key.
            row.FieldName = n.a(1458620920) 'fOrderField
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620906)
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620857) 'fOrder
            row.SQLTypeName = n.a(1458610065)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620843)
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458620542) 'fFilterField1
            row.SQLTypeName = n.a(1458610065)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620524)
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620423) 'fFilterField2
            row.SQLTypeName = n.a(1458610065)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620475)
            schema.Rows.Add(row)


            row = schema.NewRow
            ' The next five rows share SQL type key n.a(1458610127) and set neither a default nor
            ' an InitializeQuery.
            row.FieldName = n.a(1458620624) 'fFilterValue  S
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620609) 'FilterDescription  S
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620662) 'OrderDescription  S
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620647) 'RelationDescription  S
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620564) 'GroupByFields des
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458617163) 'ShowSearcherRow
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620549)
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458617208) 'fColumnaValor  S
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620255)
            schema.Rows.Add(row)
            row = schema.NewRow
            row.FieldName = n.a(1458620273) 'IdRelatedQuery  S
            ' The only row in the file with SQL type key n.a(1458609325); it has an
            ' InitializeQuery but String.Empty as its default.
            row.SQLTypeName = n.a(1458609325)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620260)
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620221) 'fColumnaDisplay  S
            row.SQLTypeName = n.a(1458610065)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620207)
            schema.Rows.Add(row)

            row = schema.NewRow
            row.FieldName = n.a(1458620352) 'UoMField  S
            ' Uses the same SQL type key as the second row, but adds the shared n.a(1458607865)
            ' default and its own InitializeQuery.
            row.SQLTypeName = n.a(1458608708)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620403)
            schema.Rows.Add(row)
            row = schema.NewRow
            row.FieldName = n.a(1458620292) 'fColumnByDefault  S
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620334)
            schema.Rows.Add(row)

            ' Reached only once all 34 rows are added; the last row added, the one using
            ' n.a(1458620292), is the final column.
            result = schema

        Catch ex As Exception
            ' Same handling as the first builder with its own message prefix: the exception is
            ' shown, not rethrown, and Nothing is returned.
            MessageBox.Show(n.a(1458620021) & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Builds the 12-row dynamic-field schema named by n.a(1458619930), following the same row
    ''' pattern and returning Nothing on failure. Its identity, related-table and folder rows reuse
    ''' field name keys from the column schema, so a rename through one of those keys affects both
    ''' tables.
    ''' </summary>
    Private Function CreateEBookDynamicFieldSchema() As GeneralTables.DatabaseSchemaDataTable
        Dim result As GeneralTables.DatabaseSchemaDataTable = Nothing
        Try


            Dim table As New GeneralTables.DatabaseSchemaDataTable
            table.TableName = n.a(1458619930) : Dim schema As DataTable = table
            Dim identityRow As GeneralTables.DatabaseSchemaRow
            identityRow = schema.NewRow
            ' Identity field name key shared with a nullable, non-identity column of the column
            ' schema.
            identityRow.FieldName = n.a(1458620970)
            identityRow.SQLTypeName = n.a(1458609990)
            identityRow.DefaultValue = String.Empty 'None
            identityRow.AllowNull = False 'Don't allow nulls
            identityRow.IsIdentity = True 'Identity
            identityRow.InitializeQuery = String.Empty
            schema.Rows.Add(identityRow)
            Dim secondRow As GeneralTables.DatabaseSchemaRow
            secondRow = schema.NewRow
            secondRow.FieldName = n.a(1458619909)
            ' SQL type key n.a(1458619962) is used only by this row in the whole file.
            secondRow.SQLTypeName = n.a(1458619962)
            secondRow.DefaultValue = String.Empty 'No value
            secondRow.AllowNull = True 'Allow nulls
            secondRow.IsIdentity = False 'Not an identity
            secondRow.InitializeQuery = String.Empty
            schema.Rows.Add(secondRow)
            Dim row As GeneralTables.DatabaseSchemaRow
            row = schema.NewRow
            row.FieldName = n.a(1458619947) ' Field Dinamic
            row.SQLTypeName = n.a(1458608708)
            row.DefaultValue = String.Empty
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)
            Dim fourthRow As GeneralTables.DatabaseSchemaRow
            fourthRow = schema.NewRow
            fourthRow.FieldName = n.a(1458620761) 'RelatedTable
            fourthRow.SQLTypeName = n.a(1458610127)
            fourthRow.DefaultValue = String.Empty 'None
            fourthRow.AllowNull = True 'Allow nulls
            fourthRow.IsIdentity = False 'Not an identity
            fourthRow.InitializeQuery = String.Empty
            schema.Rows.Add(fourthRow)
            Dim fifthRow As GeneralTables.DatabaseSchemaRow
            fifthRow = schema.NewRow
            fifthRow.FieldName = n.a(1458620750) 'FieldRelatedTable
            fifthRow.SQLTypeName = n.a(1458608737)
            fifthRow.DefaultValue = String.Empty 'NONE
            fifthRow.AllowNull = True 'Allow nulls
            fifthRow.IsIdentity = False 'Not an identity
            fifthRow.InitializeQuery = String.Empty
            schema.Rows.Add(fifthRow)
            Dim sixthRow As GeneralTables.DatabaseSchemaRow

            sixthRow = schema.NewRow
            sixthRow.FieldName = n.a(1458620120)
            sixthRow.SQLTypeName = n.a(1458609990)
            sixthRow.DefaultValue = String.Empty 'None
            sixthRow.AllowNull = True 'Allow nulls
            sixthRow.IsIdentity = False 'Not an identity
            sixthRow.InitializeQuery = String.Empty
            schema.Rows.Add(sixthRow)

            Dim seventhRow As GeneralTables.DatabaseSchemaRow

            seventhRow = schema.NewRow
            seventhRow.FieldName = n.a(1458620796)
            seventhRow.SQLTypeName = n.a(1458608708)
            seventhRow.DefaultValue = String.Empty
            seventhRow.AllowNull = True 'Allow nulls
            seventhRow.IsIdentity = False 'Not an identity
            seventhRow.InitializeQuery = String.Empty
            schema.Rows.Add(seventhRow)

            row = schema.NewRow
            ' Follows the column schema's rule for rows with the n.a(1458607865) default: its own
            ' non-empty InitializeQuery key.
            row.FieldName = n.a(1458620106)
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620145)
            schema.Rows.Add(row)

            row = schema.NewRow
            ' Reuses the column schema's identity field name key, here as a nullable column with a
            ' default and the InitializeQuery n.a(1458620038).
            row.FieldName = n.a(1458621002)
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458620038)
            schema.Rows.Add(row)


            row = schema.NewRow
            row.FieldName = n.a(1458621084) 'FOLDER
            row.SQLTypeName = n.a(1458609702)
            row.DefaultValue = n.a(1458621074)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = n.a(1458619712)
            schema.Rows.Add(row)

            row = schema.NewRow
            ' The only row in the file that takes the n.a(1458607865) default while leaving
            ' InitializeQuery as String.Empty.
            row.FieldName = n.a(1458619674) 'Picture Name
            row.SQLTypeName = n.a(1458610152)
            row.DefaultValue = n.a(1458607865)
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)

            row = schema.NewRow
            ' Added last, so it is the final column of this schema; result is set right after it.
            row.FieldName = n.a(1458619648) 'Picture  Type S
            row.SQLTypeName = n.a(1458610127)
            row.DefaultValue = String.Empty 'None
            row.AllowNull = True 'Allow nulls
            row.IsIdentity = False 'Not an identity
            row.InitializeQuery = String.Empty
            schema.Rows.Add(row)
            result = schema

        Catch ex As Exception
            ' Unlike the other two builders, the message is built with String.Format, so
            ' ex.Message appears where the format text puts its {0} placeholder; a FormatException
            ' raised here would leave the Catch and reach the caller.
            MessageBox.Show(String.Format(n.a(1458619702), ex.Message))
        End Try
        ' Returns Nothing whenever the Catch ran, and the complete twelve-row table otherwise.
        Return result
    End Function

End Class
End Namespace
