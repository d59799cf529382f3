' Builds in-memory schema descriptions for three tables, INDEXFACTS, NOTEMASTERS and NOTERECORDS,
' as DatabaseSchemaDataTable objects in which each row describes one column. Each private function
' creates a fresh table and sets its TableName. It then appends one DatabaseSchemaRow per field,
' carrying the field name, the SQL type text, a default value as text, nullability, an identity
' flag and an InitializeQuery string, and returns the table. The functions use only locals, so
' they share no state, can be called in any order, and each call yields a new, independent table.
' All three tables start with a KeyID COUNTER column, which is the non-null identity. If building
' throws, the message is shown in a message box and the function returns Nothing rather than a
' partly filled table.
Imports LORVAVEX.EVRERA.Data.GeneralTables


Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT


    ''' <summary>
    ''' Describes INDEXFACTS in 19 rows: KeyID, then IndexTitle, AOSNumber and ArtifactNumber, then
    ''' three groups (A, B, C) of Initials, Signature, Name, OrgNumber and Date fields. Every column
    ''' after KeyID is nullable, and every column leaves both DefaultValue and InitializeQuery
    ''' empty.
    ''' </summary>
    Private Function SetupDBSchemaTable() As DatabaseSchemaDataTable
        Try
            ' The local is typed as the base DataTable. NewRow therefore returns a plain DataRow
            ' that is converted to DatabaseSchemaRow on each assignment, and the Return converts
            ' the table back to DatabaseSchemaDataTable. Both are implicit narrowing conversions,
            ' which the language accepts only with Option Strict Off.
            Dim DBSchemaTable As DataTable = New DatabaseSchemaDataTable
            Dim SchemaRow As DatabaseSchemaRow
            With DBSchemaTable
                .TableName = "INDEXFACTS"
                ' NewRow only creates a detached row shaped like the table's columns. The property
                ' assignments that follow do not reach the table until Rows.Add attaches the row.
                ' Each block must therefore end with Rows.Add before SchemaRow is pointed at the
                ' next new row, or that field is silently lost.
                SchemaRow = .NewRow
                ' KeyID is the only row in this table with AllowNull False and IsIdentity True,
                ' which makes it the table's single non-null identity column.
                SchemaRow.FieldName = "KeyID"
                SchemaRow.SQLTypeName = "COUNTER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = True
                SchemaRow.InitializeQuery = String.Empty
                ' Rows.Add appends at the end, so the order of these blocks is the order of the
                ' field rows in the returned table. Reordering or inserting blocks changes that
                ' order.
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "IndexTitle"
                SchemaRow.SQLTypeName = "TEXT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "AOSNumber"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "ArtifactNumber"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' The A, B and C groups repeat the same five field names with a letter suffix.
                ' Each row's SQL type is set on its own, so changing one group does not change the
                ' others.
                SchemaRow.FieldName = "InitialsA"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "SignatureA"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "NameA"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "OrgNumberA"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateA"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "InitialsB"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "SignatureB"
                SchemaRow.SQLTypeName = "SMALLDATETIME"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "NameB"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "OrgNumberB"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateB"
                SchemaRow.SQLTypeName = "SMALLDATETIME"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "InitialsC"
                SchemaRow.SQLTypeName = "SMALLDATETIME"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "SignatureC"
                SchemaRow.SQLTypeName = "CHAR(50)"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "NameC"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "OrgNumberC"
                SchemaRow.SQLTypeName = "CHAR(100)"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateC"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

            End With
            ' Reached only when every row was added without an exception, so the caller receives
            ' the complete 19-row description.
            Return DBSchemaTable
        Catch ex As Exception
            ' The exception is not rethrown. After the message box the function ends without a
            ' Return, so the caller gets Nothing and has to handle that before using the result.
            MessageBox.Show("Error initializing database schema table: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Describes NOTEMASTERS in 9 rows, with KeyID as the only non-null column. Unlike INDEXFACTS,
    ''' several columns here carry a non-empty DefaultValue or InitializeQuery. These are always
    ''' written as strings whatever the column's SQL type, for example "8" for an INTEGER column and
    ''' "True" for a YESNO column.
    ''' </summary>
    Private Function SetupNoteMastersTable() As DatabaseSchemaDataTable
        Try
            Dim DBSchemaTable As DataTable = New DatabaseSchemaDataTable
            Dim SchemaRow As DatabaseSchemaRow
            With DBSchemaTable
                ' The table name travels with the returned object, so a consumer can tell the
                ' three descriptions apart by TableName alone.
                .TableName = "NOTEMASTERS"
                SchemaRow = .NewRow
                SchemaRow.FieldName = "KeyID"
                SchemaRow.SQLTypeName = "COUNTER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = True
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "MasterToChildRelate"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteMasterTitle"
                SchemaRow.SQLTypeName = "SMALLDATETIME"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' In this table NoteStatusTableKey is nullable and gets the default text "8". The
                ' NOTERECORDS description of a column with the same name makes it non-null and
                ' gives it no default, so the two must be edited separately.
                SchemaRow.FieldName = "NoteStatusTableKey"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = "8"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "ReportNotesToGeneralTable"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "AllApprovementsComplete"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' Here DefaultValue is empty while InitializeQuery is "NONE", which shows the two
                ' properties are set independently. The same-named column in NOTERECORDS sets both
                ' to "NONE".
                SchemaRow.FieldName = "TabColorCodeTableKey"
                SchemaRow.SQLTypeName = "CHAR(20)"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = "NONE"
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' UseMemo2 and IsOption2 pair a DefaultValue written as "True"/"False" with an
                ' InitializeQuery written as "Yes"/"No". UseMemo2 uses "True" with "Yes", and
                ' IsOption2 below uses "False" with "No".
                SchemaRow.FieldName = "UseMemo2"
                SchemaRow.SQLTypeName = "YESNO"
                SchemaRow.DefaultValue = "True"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = "Yes"
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "IsOption2"
                SchemaRow.SQLTypeName = "YESNO"
                SchemaRow.DefaultValue = "False"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = "No"
                .Rows.Add(SchemaRow)

            End With
            ' Returns the completed 9-row NOTEMASTERS description.
            Return DBSchemaTable
        Catch ex As Exception
            ' As in the other two functions, the error is only displayed, and the function falls
            ' through to return Nothing.
            MessageBox.Show("Error initializing database schema table: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Describes NOTERECORDS, the largest of the three at 22 rows. It is the only table with
    ''' non-null columns besides KeyID: NoteStatusTableKey, NoteName and UseNoteTitle all set
    ''' AllowNull False. None of those three has a non-empty DefaultValue.
    ''' </summary>
    Private Function SetupNoteRecordsTable() As DatabaseSchemaDataTable
        Try
            Dim DBSchemaTable As DataTable = New DatabaseSchemaDataTable
            Dim SchemaRow As DatabaseSchemaRow
            With DBSchemaTable
                .TableName = "NOTERECORDS"
                SchemaRow = .NewRow
                SchemaRow.FieldName = "KeyID"
                SchemaRow.SQLTypeName = "COUNTER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = True
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' ReportToGeneralData, Option2 and Option3 are BIT columns whose defaults are the
                ' strings "True" or "False". Option2 defaults to "True" and Option3 to "False".
                SchemaRow.FieldName = "ReportToGeneralData"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = "True"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteStatusTableKey"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' CHAR(10) limits NoteName to ten characters, and because the column is non-null
                ' with an empty default, a value has to come from outside this schema.
                SchemaRow.FieldName = "NoteName"
                SchemaRow.SQLTypeName = "CHAR(10)"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Option3"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = "False"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' AllApprovementsComplete appears in both NOTEMASTERS and NOTERECORDS as BIT. Only
                ' this table gives it the default "False"; the NOTEMASTERS row leaves it empty.
                SchemaRow.FieldName = "AllApprovementsComplete"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = "False"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Option2"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = "True"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "TabColorCodeTableKey"
                SchemaRow.SQLTypeName = "CHAR(20)"
                ' This is the one column in the table whose DefaultValue and InitializeQuery hold
                ' the same text, "NONE".
                SchemaRow.DefaultValue = "NONE"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = "NONE"
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteTitle"
                SchemaRow.SQLTypeName = "CHAR(100)"
                ' NoteTitle is the only column here with a word as its default, "Untitled", and
                ' CHAR(100) bounds its length to one hundred characters.
                SchemaRow.DefaultValue = "Untitled"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "UseNoteTitle"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                ' UseNoteTitle is non-null with an empty default, like NoteName above.
                SchemaRow.AllowNull = False
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Memo1"
                SchemaRow.SQLTypeName = "TEXT"
                ' Memo1, Memo2 and NoteDate default to "-", while Memo3 and Memo4 leave
                ' DefaultValue empty. The TEXT columns therefore do not share one default.
                SchemaRow.DefaultValue = "-"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Memo2"
                SchemaRow.SQLTypeName = "TEXT"
                SchemaRow.DefaultValue = "-"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateApproved1"
                SchemaRow.SQLTypeName = "YESNO"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                ' The three DateApproved YESNO columns differ. DateApproved1 has no default but
                ' InitializeQuery "No", DateApproved2 has "False" with "No", and DateApproved3
                ' leaves both empty.
                SchemaRow.InitializeQuery = "No"
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Memo3"
                SchemaRow.SQLTypeName = "TEXT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' The NoteApprover01, 02 and 03 rows share identical settings apart from the name.
                ' Rows.Add order places 01 and 02 together and 03 last in the table, after
                ' DateApproved3.
                SchemaRow.FieldName = "NoteApprover01TableKey"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteApprover02TableKey"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                ' NoteOwnerTableKey is INTEGER and nullable with no default or InitializeQuery.
                SchemaRow.FieldName = "NoteOwnerTableKey"
                SchemaRow.SQLTypeName = "INTEGER"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateApproved2"
                SchemaRow.SQLTypeName = "YESNO"
                SchemaRow.DefaultValue = "False"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = "No"
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "Memo4"
                SchemaRow.SQLTypeName = "TEXT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)
                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteDate"
                SchemaRow.SQLTypeName = "TEXT"
                SchemaRow.DefaultValue = "-"
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "DateApproved3"
                SchemaRow.SQLTypeName = "YESNO"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)

                SchemaRow = .NewRow
                SchemaRow.FieldName = "NoteApprover03TableKey"
                SchemaRow.SQLTypeName = "BIT"
                SchemaRow.DefaultValue = String.Empty
                SchemaRow.AllowNull = True
                SchemaRow.IsIdentity = False
                SchemaRow.InitializeQuery = String.Empty
                .Rows.Add(SchemaRow)


            End With
            ' Returns the completed 22-row NOTERECORDS description.
            Return DBSchemaTable
        Catch ex As Exception
            ' On failure only the message is shown, so the caller receives Nothing instead of a
            ' partial NOTERECORDS table.
            MessageBox.Show("Error initializing database schema table: " & ex.Message)
        End Try
    End Function

End Class
End Namespace
