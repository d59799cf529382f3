' Builds in-memory column descriptions for three database tables (an eBook table, a paper-book
' table and a pagination table) and returns each as a DatabaseSchemaDataTable in which every row
' describes one column. Each function follows the same pattern. It creates the table and names it
' from a class constant. Then, for each column, it takes a fresh typed row from NewRow, fills in
' the field name, SQL type name, default value, nullability, identity flag and initialize query,
' and appends the row with Rows.Add. The order of the Add calls is the column order of the
' resulting table. The functions share no mutable state and only read the class's constants; on an
' exception each shows a message box and returns Nothing instead of a partial table, so callers
' must test the result before using it.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Data
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.EVRERA.Security
Imports LORVAVEX.EVRERA.General


Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
    ''' <summary>
    ''' Describes the eBook table as 41 column rows; after success, Rows.Count is 41, Rows(0) is the
    ''' c_ID_EBOOK identity key and Rows(40) is c_BACK_IMAGE. The key is the only column with
    ''' AllowNull False and IsIdentity True; every later column sets AllowNull True and IsIdentity
    ''' False.
    ''' </summary>
    Private Function CreateEBook() As DatabaseSchemaDataTable
        ' Stays Nothing unless the whole table was built, because the Catch path never assigns it;
        ' Nothing is therefore the failure signal seen by the caller.
        Dim result As DatabaseSchemaDataTable = Nothing
        ' One variable is reused for every column; each NewRow call yields a new row object, so
        ' reassigning it does not change rows already added to the table.
        Dim row As DatabaseSchemaRow

        Try
            ' Declared inside the Try so a table that failed halfway cannot escape; only a
            ' completed instance is copied into result.
            Dim table As New DatabaseSchemaDataTable

            With table
                ' The table name comes from a class constant, so the name the caller sees changes
                ' only if that constant changes.
                .TableName = c_eBooks

                ' NewRow creates a row shaped by this table's columns but not yet part of it, and
                ' CType narrows it to the typed row so the named properties can be set; the row
                ' joins the table only at Rows.Add.
                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID_EBOOK
                    .SQLTypeName = c_DToSql_Int
                    ' String.Empty is the default on most columns; in this table only five columns
                    ' (c_pkg_PbQty, c_pkg_IsActive, c_pkg_Discount, c_IS_ACTIVE and c_IS_VISIBLE)
                    ' set c_Default_Numeric instead.
                    .DefaultValue = String.Empty
                    .AllowNull = False
                    ' The identity flag appears on this key column only, and together with
                    ' AllowNull False it makes this the one column of the eBook description that
                    ' rejects nulls.
                    .IsIdentity = True
                    .InitializeQuery = String.Empty
                    ' Each Add sits inside its own With block, so every column is self-contained;
                    ' moving a block moves that column's position, since Rows keeps insertion
                    ' order.
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    ' The columns from here through c_POST_DATE all leave InitializeQuery empty;
                    ' the first column to set one is c_DISPONIBILITY.
                    .FieldName = c_ID_EBOOKCODE
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_COPIES
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PATH
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_DESCRIPTION
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_NAME
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_FOLIO
                    .SQLTypeName = c_DToSql_Date
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PRINTINGDATE
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_POST_DATE
                    .SQLTypeName = c_DToSql_Date
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_DISPONIBILITY
                    .SQLTypeName = c_DToSql_Date
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    ' First column with a non-empty InitializeQuery. From here on, columns mix
                    ' empty and non-empty values, and each non-empty one uses the c_InitQuery_
                    ' constant with the same suffix as its field constant.
                    .InitializeQuery = c_InitQuery_DISPONIBILITY
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_EMIT_REGISTER
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID_EBOOKAREA
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID_LANGUAGE
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PAGEAREA
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_BINDING
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_COVER
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_MAIN_ENT_AUTHOR
                    .SQLTypeName = c_DToSql_DateTime
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PHYSICALIZATION
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID_PROVIDER
                    .SQLTypeName = c_DToSql_DateTime
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_IS_OFFICIAL
                    .SQLTypeName = c_DToSql_Float
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_DIGITAL_EDITION
                    .SQLTypeName = c_DToSql_DateTime
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_IS_PUBLISHED
                    .SQLTypeName = c_DToSql_Bit
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_IS_DIGITAL
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    ' c_IS_DIGITAL and c_SUMMARY carry initialize queries, while c_IS_NUMERIC
                    ' between them leaves its query empty, so the presence of a query varies
                    ' column by column rather than by position.
                    .InitializeQuery = c_InitQuery_IS_DIGITAL
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_IS_NUMERIC
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_SUMMARY
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_SUMMARY
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    ' This is the only column across the three tables whose name is a string
                    ' literal rather than a class constant, so changing field-name constants
                    ' leaves it untouched; its initialize query still comes from
                    ' c_InitQuery_ABBREV.
                    .FieldName = "abbrev"
                    .SQLTypeName = c_DToSql_Text
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_ABBREV
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_TOTAL_PAGES
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    ' From c_TOTAL_PAGES onward, every column except c_REGISTER_CODE sets an
                    ' initialize query.
                    .InitializeQuery = c_InitQuery_TOTAL_PAGES
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_REGISTER_CODE
                    .SQLTypeName = c_DToSql_Decimal
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_LOCALIZATION
                    .SQLTypeName = c_DToSql_Float
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_LOCALIZATION
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID_SECTION
                    .SQLTypeName = c_DToSql_Float
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_ID_SECTION
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                ' The five c_pkg_ columns are added as one contiguous block and each has its own
                ' initialize query; three of them (PbQty, IsActive, Discount) also set
                ' c_Default_Numeric as their default.
                With row
                    .FieldName = c_pkg_POrder
                    .SQLTypeName = c_DToSql_DateTime
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_pkg_POrder
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_pkg_PbQty
                    .SQLTypeName = c_DToSql_Bit
                    ' First column in this table with a non-empty default; the same DefaultValue
                    ' property that elsewhere holds String.Empty receives c_Default_Numeric here.
                    .DefaultValue = c_Default_Numeric
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_pkg_PbQty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_pkg_IsActive
                    .SQLTypeName = c_DToSql_Bit
                    .DefaultValue = c_Default_Numeric
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_pkg_IsActive
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_pkg_Price
                    .SQLTypeName = c_DToSql_Decimal
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_pkg_Price
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_pkg_Discount
                    ' The only SmallInt column among the three tables; like the bit columns around
                    ' it, it defaults to c_Default_Numeric.
                    .SQLTypeName = c_DToSql_SmallInt
                    .DefaultValue = c_Default_Numeric
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_pkg_Discount
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    ' c_IS_ACTIVE and c_IS_VISIBLE repeat the bit-type, c_Default_Numeric,
                    ' own-initialize-query pattern of c_pkg_IsActive.
                    .FieldName = c_IS_ACTIVE
                    .SQLTypeName = c_DToSql_Bit
                    .DefaultValue = c_Default_Numeric
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_IS_ACTIVE
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_IS_VISIBLE
                    .SQLTypeName = c_DToSql_Bit
                    .DefaultValue = c_Default_Numeric
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_IS_VISIBLE
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_WEIGHT
                    .SQLTypeName = c_DToSql_Float
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_WEIGHT
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    ' c_REGISTER_DATE is nullable with an empty default, so any starting value it
                    ' gets can come only from c_InitQuery_REGISTER_DATE.
                    .FieldName = c_REGISTER_DATE
                    .SQLTypeName = c_DToSql_DateTime
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_REGISTER_DATE
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_COVER_IMAGE
                    ' The two image columns close the table, both nullable and each with its own
                    ' initialize query; a new column added after this pair becomes Rows(41).
                    .SQLTypeName = c_DToSql_Image
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_COVER_IMAGE
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_BACK_IMAGE
                    .SQLTypeName = c_DToSql_Image
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = c_InitQuery_BACK_IMAGE
                    table.Rows.Add(row)
                End With

            End With
            ' Reached only when all 41 Add calls succeeded, so result is either Nothing or the
            ' complete description, never a partial one.
            result = table

        Catch Ex As Exception
            ' The error is shown and swallowed, so no exception reaches the caller; because result
            ' was never assigned, the function returns Nothing. MessageBox.Show is modal, so
            ' execution waits here until the user dismisses it.
            MessageBox.Show(String.Format("An error occured creating table eBook: {0}", Ex.Message))
        End Try


        ' Single exit point for both the success and the failure path.
        Return result
    End Function

  
    ''' <summary>
    ''' Describes the paper-book table with five columns: Rows(0) is the c_ID identity key, Rows(1)
    ''' is c_PB_ID_EBOOK, followed by copies, location and notes. The error contract matches
    ''' CreateEBook, with a message box and a Nothing result on failure.
    ''' </summary>
    Private Function CreatePaperBook() As DatabaseSchemaDataTable
        Dim result As DatabaseSchemaDataTable = Nothing
        ' Reused for each of the five columns in the same way as in CreateEBook; each NewRow gives
        ' an independent row.
        Dim row As DatabaseSchemaRow

        Try
            Dim table As New DatabaseSchemaDataTable

            With table
                ' Named by c_paperBook; the column descriptions below are tied to this table only
                ' through the Rows.Add calls on it.
                .TableName = c_paperBook

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = False
                    ' The only identity and only non-nullable column of this table.
                    .IsIdentity = True
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PB_ID_EBOOK
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    ' The only column in this table with a non-empty InitializeQuery; the other
                    ' four leave it empty.
                    .InitializeQuery = c_InitQuery_PB_ID_EBOOK
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PB_COPIES
                    ' Unlike c_COPIES in the eBook table, which uses c_DToSql_String, this copies
                    ' column uses c_DToSql_Int.
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PB_LOCATION
                    .SQLTypeName = c_DToSql_String
                    ' The only column in this table with a non-empty default, c_Default_Text; the
                    ' rest use String.Empty.
                    .DefaultValue = c_Default_Text
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PB_NOTES
                    .SQLTypeName = c_DToSql_String
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

            End With
            ' Assigned only after all five rows were added, so a failure leaves result as Nothing.
            result = table
        Catch Ex As Exception
            ' Same swallow-and-return-Nothing behaviour as CreateEBook; the message is built with
            ' +, which joins the two strings here.
            MessageBox.Show("An error occured creating table paperBook: " + Ex.Message)
        End Try
        ' Returns the five-column table or Nothing.
        Return result
    End Function

    
    ''' <summary>
    ''' Describes the table named by c_Pagination with four columns: the c_ID identity key, then
    ''' c_PG_NAME, c_PAGES and c_PG_PATH. None of them sets an initialize query, and on failure it
    ''' returns Nothing after a message box, like the other two functions.
    ''' </summary>
    Private Function CreatePathBook() As DatabaseSchemaDataTable
        Dim result As DatabaseSchemaDataTable = Nothing
        Dim row As DatabaseSchemaRow

        Try
            Dim table As New DatabaseSchemaDataTable

            With table
                ' The table name comes from c_Pagination, not from the function's own name.
                .TableName = c_Pagination

                ' c_ID is also the key name in the paper-book table; each table is a separate
                ' DatabaseSchemaDataTable, so the shared field name does not clash between them.
                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_ID
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = False
                    ' Only identity column here, and the only one with AllowNull False; after
                    ' success, Rows.Count is 4 with this key at Rows(0).
                    .IsIdentity = True
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PG_NAME
                    ' The only NText column among the three tables.
                    .SQLTypeName = c_DToSql_NText
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PAGES
                    .SQLTypeName = c_DToSql_Int
                    .DefaultValue = String.Empty
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

                row = CType(.NewRow, DatabaseSchemaRow)
                With row
                    .FieldName = c_PG_PATH
                    ' Uses c_DToSql_Char with c_Default_Text, making this the only column of this
                    ' table with a non-empty default.
                    .SQLTypeName = c_DToSql_Char
                    .DefaultValue = c_Default_Text
                    .AllowNull = True
                    .IsIdentity = False
                    .InitializeQuery = String.Empty
                    table.Rows.Add(row)
                End With

            End With
            ' Reached only when all four rows were added.
            result = table
        Catch Ex As Exception
            ' The error text is prefixed directly to Ex.Message with no separator; as in the other
            ' functions, the exception is swallowed and result stays Nothing.
            MessageBox.Show(" An error was ocurred creating table Pagination" + Ex.Message)
        End Try
        ' Returns the four-column table or Nothing.
        Return result
    End Function

End Class
End Namespace
