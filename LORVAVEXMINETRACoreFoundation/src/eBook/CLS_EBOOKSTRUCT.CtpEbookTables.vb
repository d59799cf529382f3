' Builds in-memory schema descriptions for three database tables, one per private function, each
' returning a DatabaseSchemaDataTable whose rows describe one column apiece: field name, SQL type,
' default value, nullability, identity flag and an initialization query. Every function follows
' the same pattern of creating the table, setting its TableName, then adding one row per column in
' a fixed order, so column order in the description matches the order of the blocks. Many names,
' types, defaults and queries come from StringTable.GetString lookups by numeric key rather than
' literals. On any exception a function shows a message box and returns Nothing instead of a
' table.
Imports LORVAVEX.EVRERA.Data.GeneralModule
Imports LORVAVEX.EVRERA.Data.GeneralTables

Imports LORVAVEX.MINETRA.CoreFoundation.Strings


Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT


#Region "Esquema de base de datos"

    ''' <summary>
    ''' Describes the ctp_image_on_ebook table as 20 column rows: the identity key, name, image, and
    ''' seventeen further columns. It is the only function here with a column typed image and an
    ''' UPDATETEXT-based initialization query.
    ''' </summary>
    Private Function GetImageOnEbook() As DatabaseSchemaDataTable
        Try
            ' The variable is declared as DataTable although a DatabaseSchemaDataTable is created,
            ' so the Return at the end depends on an implicit narrowing conversion back to
            ' DatabaseSchemaDataTable.
            Dim _Table As DataTable = New DatabaseSchemaDataTable

            With _Table
                ' The With block only sets TableName; the columns are added through the tb alias
                ' below, which refers to the same table object.
                .TableName = "ctp_image_on_ebook"

                ' Each NewRow result is assigned to a DatabaseSchemaRow variable, which succeeds
                ' only if this table's NewRow produces DatabaseSchemaRow instances; otherwise an
                ' InvalidCastException is thrown and handled by the Catch below.
                Dim tb As DataTable = _Table
                Dim row As DatabaseSchemaRow

                ' The id row is the only row in this table with AllowNull False and IsIdentity
                ' True. Its SQL type string carries the IDENTITY(1,1) clause itself, so the first
                ' generated value is 1 and each following one is 1 higher.
                row = tb.NewRow()
                row.FieldName = "id"
                row.SQLTypeName = "int IDENTITY(1,1)"
                row.DefaultValue = String.Empty
                row.AllowNull = False
                row.IsIdentity = True
                row.InitializeQuery = String.Empty
                ' Rows.Add appends, so the position of each block fixes the column's position in
                ' the description; moving a block reorders the columns.
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = "name"
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = "image"
                row.SQLTypeName = "image"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                ' UPDATETEXT with insert offset 0 and a NULL delete length removes all data from
                ' offset 0 to the end of the text/image value, and with no inserted data this
                ' clears the column. The {0} and {1} placeholders and the @image_pointer variable
                ' mean the string is not runnable as written and must be filled in and given a
                ' text pointer before execution.
                row.InitializeQuery = "updatetext {0}.{1} @image_pointer 0 null"
                tb.Rows.Add(row)

                row = tb.NewRow()
                ' From here on most column attributes are StringTable lookups by numeric key, so
                ' the actual column name, type or query text is not visible in this file and has
                ' to be checked in the string table before changing a row.
                row.FieldName = StringTable.GetString(1458619785)
                row.SQLTypeName = StringTable.GetString(1458619962)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                ' This column has an initialization query but no literal default, the same
                ' combination as the image column above.
                row.InitializeQuery = StringTable.GetString(1458619832)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = "type"
                row.SQLTypeName = "varchar(50)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                ' The SQL type key 1458619501 is shared by this row and four later rows, so they
                ' all get the same type string.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619519)
                row.SQLTypeName = StringTable.GetString(1458619501)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619417)
                row.SQLTypeName = StringTable.GetString(1458619501)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619407)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619394)
                row.SQLTypeName = "varchar(50)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619439)
                row.SQLTypeName = StringTable.GetString(1458619501)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619611)
                row.SQLTypeName = StringTable.GetString(1458619501)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                ' From this row on, columns carry a non-literal DefaultValue as well, and several
                ' also have an InitializeQuery.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619591)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458605879)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619636)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619530)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619576)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = StringTable.GetString(1458606163)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458621084)
                row.SQLTypeName = StringTable.GetString(1458620768)
                row.DefaultValue = StringTable.GetString(1458621074)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619563)
                tb.Rows.Add(row)

                ' This row and the next two share the same SQL type key 1458610065 and default key
                ' 1458607865 but differ in name and, except for the last two of the group, in
                ' initialization query.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619674)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619256)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619143)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619185)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619328)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619378)
                tb.Rows.Add(row)

                ' This row uses the same InitializeQuery key, 1458619378, as the row just above
                ' it, even though its SQL type key differs (1458610152 versus 1458610065).
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619325)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458619378)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619308)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = StringTable.GetString(1458605879)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618965)
                tb.Rows.Add(row)

                ' Setting tb to Nothing only drops the local alias; _Table still references the
                ' populated table that is returned.
                tb = Nothing
            End With

            ' Reached only when every row was created and added; any failure before this point
            ' skips it and goes to the Catch.
            Return _Table
        Catch ex As Exception
            ' After the message box, execution leaves the Catch and reaches End Function without a
            ' Return, so the function yields Nothing and callers have to handle a Nothing result.
            ' The message box is modal and blocks the calling thread until the user closes it.
            MessageBox.Show("Ocurrio un error al obtener la estructura de ImageOnEbook: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Describes the ctp_ebook_detail table as 15 column rows. The column names, SQL types and
    ''' defaults match GetEbook row for row; only the InitializeQuery keys of the last six rows
    ''' differ, so a change to a shared column usually has to be made in both functions.
    ''' </summary>
    Private Function GetEbookDetail() As DatabaseSchemaDataTable
        Try
            ' Same DataTable-typed variable and implicit conversion on return as in
            ' GetImageOnEbook.
            Dim _Table As DataTable = New DatabaseSchemaDataTable

            With _Table
                ' Only the TableName distinguishes this table from the ctp_ebook description at
                ' the top level; the column structure is the same.
                .TableName = "ctp_ebook_detail"

                Dim tb As DataTable = _Table
                Dim row As DatabaseSchemaRow

                ' Only the identity key here is non-nullable; every other column in this table
                ' allows nulls.
                row = tb.NewRow()
                row.FieldName = "id"
                row.SQLTypeName = "int IDENTITY(1,1)"
                row.DefaultValue = String.Empty
                row.AllowNull = False
                row.IsIdentity = True
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                ' Field-name key 1458618916 is also the second column in GetEbook, giving both
                ' tables the same second column.
                row.FieldName = StringTable.GetString(1458618916)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                ' Declared as the text type, the legacy SQL Server large-text type, and nullable
                ' with no initialization query.
                row.FieldName = "description"
                row.SQLTypeName = "text"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                ' The next rows through the one with key 1458619061 have no default and no
                ' initialization query, so they start with whatever the table creation gives them.
                row.FieldName = StringTable.GetString(1458619078)
                row.SQLTypeName = StringTable.GetString(1458607833)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619126)
                row.SQLTypeName = StringTable.GetString(1458608380)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619110)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619034)
                row.SQLTypeName = StringTable.GetString(1458610019)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619012)
                row.SQLTypeName = StringTable.GetString(1458620724)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619061)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                ' This row and the next three share the SQL type key 1458610152 and default key
                ' 1458607865; their InitializeQuery keys (1458618718, 1458618646, 1458618821,
                ' 1458618752) differ from the matching rows in GetEbook (1458618498, 1458634573,
                ' 1458634515, 1458634713).
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619051)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618718)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618732)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618646)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618843)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618821)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618774)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618752)
                tb.Rows.Add(row)

                ' The last two rows have an initialization query but no default, unlike the four
                ' rows above, which have both.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618445)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618495)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618379)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618423)
                tb.Rows.Add(row)

                ' Clears only the alias; the table built above remains referenced by _Table.
                tb = Nothing
            End With

            ' Returned only on success; the result is converted back to DatabaseSchemaDataTable on
            ' the way out.
            Return _Table
        Catch ex As Exception
            ' As in the other functions, the Catch falls through to End Function, so on error the
            ' caller receives Nothing after the user dismisses the dialog.
            MessageBox.Show("Ocurrio un error al obtener la estructura de EbookDetail: " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Describes the ctp_ebook table as 15 column rows, with the same column names, SQL types,
    ''' defaults and nullability as GetEbookDetail, in the same order.
    ''' </summary>
    Private Function GetEbook() As DatabaseSchemaDataTable
        Try
            ' Declared as DataTable and returned through an implicit conversion, as in the other
            ' two functions.
            Dim _Table As DataTable = New DatabaseSchemaDataTable

            With _Table
                ' The table name is the only literal here that tells this description apart from
                ' ctp_ebook_detail before the initialization queries.
                .TableName = "ctp_ebook"

                Dim tb As DataTable = _Table
                Dim row As DatabaseSchemaRow

                ' Identity key column, the only non-nullable, identity column in the table,
                ' starting at 1 and growing by 1.
                row = tb.NewRow()
                row.FieldName = "id"
                row.SQLTypeName = "int IDENTITY(1,1)"
                row.DefaultValue = String.Empty
                row.AllowNull = False
                row.IsIdentity = True
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                ' The first nine rows, up to the one with key 1458619061, are identical to those
                ' in GetEbookDetail, including the empty defaults and initialization queries.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618916)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = "description"
                row.SQLTypeName = "text"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619078)
                row.SQLTypeName = StringTable.GetString(1458607833)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619126)
                row.SQLTypeName = StringTable.GetString(1458608380)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619110)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619034)
                row.SQLTypeName = StringTable.GetString(1458610019)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619012)
                row.SQLTypeName = StringTable.GetString(1458620724)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619061)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = String.Empty
                tb.Rows.Add(row)

                ' From this row on, the InitializeQuery keys differ from GetEbookDetail (for
                ' example 1458618498 here against 1458618718 there), so the two tables share
                ' columns but not initialization logic.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458619051)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458618498)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618732)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458634573)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618843)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458634515)
                tb.Rows.Add(row)

                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618774)
                row.SQLTypeName = StringTable.GetString(1458610152)
                row.DefaultValue = StringTable.GetString(1458607865)
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458634713)
                tb.Rows.Add(row)

                ' This column has a literal varchar(100) type but its name and initialization
                ' query come from the string table.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618445)
                row.SQLTypeName = "varchar(100)"
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458634727)
                tb.Rows.Add(row)

                ' Last column; shares type key 1458610065 with rows in GetImageOnEbook but has no
                ' default.
                row = tb.NewRow()
                row.FieldName = StringTable.GetString(1458618379)
                row.SQLTypeName = StringTable.GetString(1458610065)
                row.DefaultValue = String.Empty
                row.AllowNull = True
                row.IsIdentity = False
                row.InitializeQuery = StringTable.GetString(1458634668)
                tb.Rows.Add(row)

                ' Drops only the local alias; the populated table is still returned.
                tb = Nothing
            End With

            ' Reached only if all 15 rows were added without an exception.
            Return _Table
        Catch ex As Exception
            ' On failure the user sees the message and the function returns Nothing, because no
            ' Return runs after the Catch.
            MessageBox.Show("Ocurrio un error al obtener la estructura de Ebook: " & ex.Message)
        End Try

    End Function
#End Region

End Class
End Namespace
