' Builds an in-memory description of the columns of a table named "eBook", one schema row per
' column, for other members of the partial CLS_EBOOKSTRUCT class to consume. The single private
' function creates a DatabaseSchemaDataTable and appends forty rows, each giving a column name,
' SQL type, default value, nullability, identity flag and initialize query. The rows fall into
' groups: key and ownership, dates, planning and identification data, and a signature block and a
' report block whose columns carry non-empty initialize queries. Nothing is read from or written
' to a database here, and the function returns the finished table, or Nothing if building it
' throws.
#Region " Imports "

Imports LORVAVEX.EVRERA.Data.GeneralTables

#End Region

Namespace eBook
    Partial Public Class CLS_EBOOKSTRUCT

#Region " Private Methods "

        ''' <summary>
        ''' Returns a new schema table on every call, so callers each get their own copy and may
        ''' change it without affecting later calls. On failure it returns Nothing instead of
        ''' throwing, so a caller must check the result before reading rows.
        ''' </summary>
        Private Function DataBaseDefinition() As DatabaseSchemaDataTable

            ' Starts as Nothing and is assigned only after every row has been added, so a failure
            ' partway through never returns a half-filled table.
            Dim thisDataBase As DatabaseSchemaDataTable = Nothing

            ' Any exception while building rows is caught below, shown to the user and swallowed,
            ' so the caller sees only a Nothing result.
            Try

                ' The variable is typed as a plain DataTable but holds a DatabaseSchemaDataTable
                ' instance, which is what lets the CType cast at the end succeed.
                Dim eBookDataBase As DataTable = New DatabaseSchemaDataTable()
                ' The table name is the only place the target table is identified. The column rows
                ' themselves carry no table name, so a consumer must take it from here.
                eBookDataBase.TableName = "eBook"
                ' One row variable is reused for every column. Each block replaces it with a fresh
                ' NewRow before setting fields, so no values carry over from the previous column.
                Dim thisField As DatabaseSchemaRow

                ' Rows are appended in the order written, so the Rows collection lists the columns
                ' in this same order. Inserting a new column block moves every later row's index.
                With eBookDataBase

                    ' The first column is the only one marked IsIdentity = True and AllowNull =
                    ' False. Every other row below sets AllowNull = True and IsIdentity = False.
                    thisField = .NewRow
                    thisField.FieldName = "cnf_id_code"
                    thisField.SQLTypeName = "bigint"
                    ' DefaultValue is left empty for every column in this table, so none of the
                    ' rows supplies a default through this field.
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = False
                    thisField.IsIdentity = True
                    ' An empty InitializeQuery is used for every column from here through
                    ' AddCondition except AddDate and AddHour.
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    ' The columns whose names start with "k" (kApplication, kAuthor, kTeam,
                    ' kAddressedTo, kUserEnd) all use bigint, the same type as the identity
                    ' column.
                    thisField = .NewRow
                    thisField.FieldName = "kApplication"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Code"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    '
                    ' Info Dates 
                    '
                    thisField = .NewRow
                    ' The date-related columns use datetime for the date, while the matching hour
                    ' or time columns further down (AddHour, Sign_Hour, Report_time) are declared
                    ' nvarchar and keep the time as text.
                    thisField.FieldName = "CreationDate"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "kAuthor"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "eBook"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    '
                    ' Info Planeación 
                    '
                    thisField = .NewRow
                    ' Start_Plan and End_Plan are both nullable datetime columns, so nothing here
                    ' requires a planned range to be set or requires the start to come before the
                    ' end.
                    thisField.FieldName = "Start_Plan"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "End_Plan"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' The path and descriptive fields from here on are nvarchar with no length in
                    ' the type name. Any length is left to whatever code turns SQLTypeName into a
                    ' column definition.
                    thisField.FieldName = "DrawerPath"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "rPath"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Traveler"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Deliveries"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Requirement"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "ecnNumber"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' nWorkingDays is the only column declared with the type name "integer". The
                    ' other whole-number columns use bigint.
                    thisField.FieldName = "nWorkingDays"
                    thisField.SQLTypeName = "integer"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Total_Hours"
                    ' numeric(18, 2) gives 18 digits in total with 2 after the decimal point, so
                    ' at most 16 digits before it. For example, 12.5 hours is held as 12.50.
                    thisField.SQLTypeName = "numeric(18, 2)"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Priority"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' IsTracking is declared as nvarchar rather than a bit or boolean type, so
                    ' whatever flag value it holds is kept as text.
                    thisField.FieldName = "IsTracking"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    '
                    ' Info Identificación 
                    '
                    thisField = .NewRow
                    ' The identification group continues with nullable nvarchar columns, apart
                    ' from kTeam and kAddressedTo, which are bigint.
                    thisField.FieldName = "DLE_No"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "ActivityGroup"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' The column name is stored exactly as written in this string, including its
                    ' characters and spacing. Any consumer that matches columns by name has to use
                    ' the same string.
                    thisField.FieldName = "Activity "
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = ""
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "ImportDat"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "nCode"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "PEDeliver"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "kTeam"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = ""
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "kAddressedTo"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = ""
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Media"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = ""
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' The SQL type is written in upper case here, unlike the lower-case "bigint"
                    ' used elsewhere. The value is stored verbatim.
                    thisField.FieldName = "kUserEnd"
                    thisField.SQLTypeName = "BIGINT"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = String.Empty
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "AddDate"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    ' AddDate is the first column with a non-empty InitializeQuery. The token is
                    ' stored unchanged, and the schema row records it without interpreting it.
                    thisField.InitializeQuery = "eb9905D60ff1108Ec47b3c"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "AddHour"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    ' AddHour pairs with AddDate. Its initialize token is stored verbatim and must
                    ' stay in step with whatever code resolves these tokens.
                    thisField.InitializeQuery = "eb5901D628CUTaM1e617"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    ' AddCondition closes the add-information group and returns to an empty
                    ' InitializeQuery, like the earlier general columns.
                    thisField.FieldName = "AddCondition"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = ""
                    .Rows.Add(thisField)
                    '
                    ' ###################################################################
                    '  Sign		
                    ' ###################################################################		
                    '

                    thisField = .NewRow
                    ' The five signature columns all carry non-empty InitializeQuery tokens, and
                    ' each token begins with the same prefix. Renaming or reordering these rows
                    ' does not change their tokens.
                    thisField.FieldName = "Sign_id_code"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    ' Sign_id_code is a nullable bigint rather than an identity column, so only
                    ' cnf_id_code is generated by the database according to this schema.
                    thisField.InitializeQuery = "sg502Dcd3896a1D5c091"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Sign_Date"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "sg9905D60ff1108Ec47b3c"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Sign_Hour"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "sg5901D628CUTaM1e617"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Sign_useCode"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "sg5502D61abe2108D5Bc61"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Sign_message"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = ""
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "sg5503D2fFbe1507D56c01"
                    .Rows.Add(thisField)
                    '
                    ' ###################################################################
                    ' activity Reported
                    ' ###################################################################
                    '
                    thisField = .NewRow
                    ' The four report columns mirror the first four signature columns (id, date,
                    ' time, user code) with the same types, each with its own InitializeQuery
                    ' token. The report group has no message column.
                    thisField.FieldName = "Report_id_code"
                    thisField.SQLTypeName = "bigint"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    ' Report_id_code, like Sign_id_code, is a nullable bigint that holds a
                    ' reference value and is not an identity.
                    thisField.InitializeQuery = "CRd502D825a371d12206"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Report_date"
                    thisField.SQLTypeName = "datetime"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "CRd9905D60ff1108Ec47b3c"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Report_time"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "CRd5901D628CUTaM1e617"
                    .Rows.Add(thisField)

                    thisField = .NewRow
                    thisField.FieldName = "Report_useCode"
                    thisField.SQLTypeName = "nvarchar"
                    thisField.DefaultValue = String.Empty
                    thisField.AllowNull = True
                    thisField.IsIdentity = False
                    thisField.InitializeQuery = "CRd5502D61abe2108D5Bc61"
                    .Rows.Add(thisField)

                End With

                ' The cast succeeds because the object was created as a DatabaseSchemaDataTable on
                ' the first line of the Try block. Assigning it here, after the With block ends,
                ' is what makes the filled table the return value.
                thisDataBase = CType(eBookDataBase, DatabaseSchemaDataTable)

            Catch ex As Exception
                ' The error is reported through a modal Windows Forms message box, so calling this
                ' from code without a user interface still pops up a dialog. The exception itself
                ' is not rethrown.
                MessageBox.Show("eBook Structure - Cls_eBook.CopyDataBaseStructure() - Error: " & ex.Message)
            End Try

            ' Returns the filled table on success, or the initial Nothing if any step above threw.
            Return thisDataBase

        End Function

#End Region

    End Class
End Namespace
