Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports LORVAVEX.EVRERA.Data


Namespace eBook


Partial Public Class CLS_EBOOKSTRUCT

#Region "tables"
    ''' <summary>
    ''' Builds, in memory only, the column list for a table named TRASDATAAUTHOR: one
    ''' DatabaseSchemaRow per column, appended in a fixed order to a new DatabaseSchemaDataTable
    ''' that is handed back to the caller. No database is touched here. If anything throws, a
    ''' message box is shown and the function returns Nothing, so callers must check the result
    ''' before using it.
    ''' </summary>
    Private Function fdtTraslationAuthorDefinitionTable() As DatabaseSchemaDataTable
        Try


            Dim tblScheme As DatabaseSchemaDataTable = New DatabaseSchemaDataTable
            ' The name is set before any rows are built. In CONFIGSTRUCT below, some
            ' InitializeQuery text is assembled from TableName, so the same ordering is kept in
            ' each builder.
            tblScheme.TableName = "TRASDATAAUTHOR"

            ' One variable is reused for every column. Each NewRow call yields a separate row
            ' object, and each Rows.Add must run before the next NewRow assignment, or that column
            ' is never stored.
            Dim tableRow As DatabaseSchemaRow

            ' The first column is the key. It is the only one in this table with AllowNull False
            ' and IsIdentity True; every later column is nullable and not an identity.
            tableRow = tblScheme.NewRow
            tableRow.FieldName = FNITEM
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = False
            tableRow.IsIdentity = True
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERNAME
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERNAMEFATHER
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSER
            tableRow.SQLTypeName = SQLINT
            ' The default text is the century prefix of the current year. Date.Now.Year / 100 is
            ' floating division, Int drops the fraction, Str adds a leading space for non-negative
            ' numbers and LTrim strips it. For a year of 1234: 12.34, then 12, then " 12", then
            ' "12". It is computed each time this method runs, not when a row is inserted.
            tableRow.DefaultValue = LTrim(Str(Int(Date.Now.Year / 100)))
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERROLE
            tableRow.SQLTypeName = SQL_STR_MODEMAX
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            ' From here on, field names are string literals rather than shared constants. A rename
            ' has to be repeated in every builder that uses the same literal (STAGE, OPTION1,
            ' OPTION2 and QUIZNUMBER also appear in TRASDATA).
            tableRow.FieldName = "STAGE"
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "SECTION"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "COURSE"
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "OPTION1"
            tableRow.SQLTypeName = SQL_STR_MODEMAX
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            ' OPTION1 and OPTION2 do not share a type: OPTION1 uses SQL_STR_MODEMAX while OPTION2
            ' is SQLINT in this table.
            tableRow.FieldName = "OPTION2"
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "QUIZNUMBER"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "SENDERUSER"
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            ' Assigning to the function name sets the return value. This line is reached only
            ' after all twelve columns were added; on an exception it is skipped and the result
            ' stays Nothing.
            fdtTraslationAuthorDefinitionTable = tblScheme
        Catch ex As Exception
            ' The exception is reported in a modal message box and then swallowed, so it never
            ' propagates. Only ex.Message is shown; the exception type and stack trace are not
            ' kept anywhere.
            MessageBox.Show("RenleMex.fdtTraslationAuthorDefinitionTable " & ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Builds the column list for table TRASDATA in the same way: an identity key followed by
    ''' nullable text, integer, date and date-time columns. It returns Nothing after showing a
    ''' message box if anything throws.
    ''' </summary>
    Private Function fdtTraslationDefinitionTable() As DatabaseSchemaDataTable
        Try
            Dim tblScheme As DatabaseSchemaDataTable = New DatabaseSchemaDataTable
            tblScheme.TableName = "TRASDATA"

            Dim tableRow As DatabaseSchemaRow

            ' The identity key has the same shape as the FNITEM key of TRASDATAAUTHOR and
            ' CONFIGSTRUCT: SQLINT, not nullable, identity, no default.
            tableRow = tblScheme.NewRow
            tableRow.FieldName = FNITEM
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = False
            tableRow.IsIdentity = True
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BNAME"
            tableRow.SQLTypeName = SQL_STR_MODEMAX
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BTEXT"
            tableRow.SQLTypeName = SQL_STR_MODEMAX
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BTYPE"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BSTATE"
            tableRow.SQLTypeName = SQLINT
            ' This uses the same century-prefix default as the author table, taken from Date.Now
            ' at build time; for a year of 1234 the text is "12". Here it is paired with an SQLINT
            ' column.
            tableRow.DefaultValue = LTrim(Str(Int(Date.Now.Year / 100)))
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BCODE"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "STAGE"
            ' Field names shared between tables do not share types. STAGE and OPTION2 are
            ' SQLDATETIME here but SQLINT in TRASDATAAUTHOR, so code that reads them has to know
            ' which table a row came from.
            tableRow.SQLTypeName = SQLDATETIME
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "OPTION2"
            tableRow.SQLTypeName = SQLDATETIME
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            ' DATE2 is the only date-only column in this table. It uses SQLDATE with no default
            ' and no constraint text.
            tableRow.FieldName = "DATE2"
            tableRow.SQLTypeName = SQLDATE
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "OPTION1"
            tableRow.SQLTypeName = SQL_STR_MODEMAX
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "QUIZNUMBER"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            ' This return assignment is reached only when all eleven columns were added; otherwise
            ' the function yields Nothing.
            fdtTraslationDefinitionTable = tblScheme
        Catch ex As Exception
            ' Errors get the same report-and-swallow handling as the author builder. Any caller
            ' that keeps going without checking for Nothing will fail later, away from the
            ' original error.
            MessageBox.Show("RenleMex.fdtTRASLATEDOCUMENTTABLE " & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Builds the 24-column list for table CONFIGSTRUCT. Most columns here are STRING100 text.
    ''' Three rows also carry SQL Server ALTER TABLE text in InitializeQuery that names a default
    ''' constraint built from the table name. Failure handling matches the other builders: a message
    ''' box, then Nothing.
    ''' </summary>
    Private Function fdtConfigStructTable() As DatabaseSchemaDataTable
        Try


            Dim tblScheme As DatabaseSchemaDataTable = New DatabaseSchemaDataTable
            ' This must be set before the DETAIL, BITMAP and DATELASTEDIT rows. Their
            ' InitializeQuery strings read tblScheme.TableName as they are concatenated, so moving
            ' this assignment later would put a different table name into those statements.
            tblScheme.TableName = "CONFIGSTRUCT"

            Dim tableRow As DatabaseSchemaRow

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FNITEM
            tableRow.SQLTypeName = SQLINT
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = False
            tableRow.IsIdentity = True
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERNAME
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERNAMEFATHER
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)


            ' FnUSER is STRING100 in this table but SQLINT in TRASDATAAUTHOR. Both get the same
            ' century-prefix default text computed from Date.Now.
            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSER
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = LTrim(Str(Int(Date.Now.Year / 100)))
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)


            tableRow = tblScheme.NewRow
            tableRow.FieldName = FnUSERROLE
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "NAME"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "CAPTION"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            ' Counts and levels such as NUMBEROF and LEVELNUMBER are stored as STRING100 text, so
            ' a reader needs to convert them before comparing or sorting them numerically.
            tableRow.FieldName = "NUMBEROF"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "STATE"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BCOLOR"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BCOLORL"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "MEASURE"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "LEVELNUMBER"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "ITEM"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "SUBITEM"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "PUBLICLINK"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)


            tableRow = tblScheme.NewRow
            tableRow.FieldName = "DETAIL"
            tableRow.SQLTypeName = SQLDATETIME
            tableRow.DefaultValue = DEFAULTDATE
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            ' DefaultValue holds DEFAULTDATE, while InitializeQuery separately adds a named
            ' default of 0. SQL Server converts integer 0 to its base datetime value. For this
            ' table the text reads ALTER TABLE [CONFIGSTRUCT] ADD CONSTRAINT
            ' [DF_CONFIGSTRUCT_DETAIL] DEFAULT 0 FOR DETAIL.
            tableRow.InitializeQuery = "ALTER TABLE [" & tblScheme.TableName & "] ADD CONSTRAINT [DF_" & tblScheme.TableName & "_DETAIL] DEFAULT 0 FOR DETAIL"
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BITMAP"
            ' The type is the literal IMAGE, a SQL Server binary large-object type, rather than
            ' one of the shared type constants used elsewhere.
            tableRow.SQLTypeName = "IMAGE"
            tableRow.DefaultValue = ""
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            ' DefaultValue is an empty string for this binary column; the ALTER TABLE text sets
            ' 0x, an empty binary literal, as the named default. Putting the table name into
            ' DF_CONFIGSTRUCT_BITMAP keeps names apart across tables, because SQL Server requires
            ' constraint names to be unique within a schema.
            tableRow.InitializeQuery = "ALTER TABLE [" & tblScheme.TableName & "] ADD CONSTRAINT [DF_" & tblScheme.TableName & "_BITMAP] DEFAULT 0x FOR BITMAP"
            tblScheme.Rows.Add(tableRow)


            tableRow = tblScheme.NewRow
            tableRow.FieldName = "BITMAPLINK"
            tableRow.SQLTypeName = STRING100
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            ' DATE1 through DATE4 use SQLDATE with no default and no constraint text. This differs
            ' from DETAIL and DATELASTEDIT, which use SQLDATETIME and carry constraint statements.
            tableRow.FieldName = "DATE1"
            tableRow.SQLTypeName = SQLDATE
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "DATE2"
            tableRow.SQLTypeName = SQLDATE
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "DATE3"
            tableRow.SQLTypeName = SQLDATE
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "DATE4"
            tableRow.SQLTypeName = SQLDATE
            tableRow.DefaultValue = String.Empty
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            tableRow.InitializeQuery = String.Empty
            tblScheme.Rows.Add(tableRow)

            tableRow = tblScheme.NewRow
            tableRow.FieldName = "DATELASTEDIT"
            tableRow.SQLTypeName = SQLDATETIME
            tableRow.DefaultValue = DEFAULTDATE
            tableRow.AllowNull = True
            tableRow.IsIdentity = False
            ' GETDATE() makes SQL Server fill in the current server time when an insert omits
            ' DATELASTEDIT. This is independent of the DEFAULTDATE placed in DefaultValue. SQL
            ' Server rejects ADD CONSTRAINT if a constraint named DF_CONFIGSTRUCT_DATELASTEDIT
            ' already exists.
            tableRow.InitializeQuery = "ALTER TABLE [" & tblScheme.TableName & "] ADD CONSTRAINT [DF_" & tblScheme.TableName & "_DATELASTEDIT] DEFAULT GETDATE() FOR DATELASTEDIT"
            tblScheme.Rows.Add(tableRow)

            ' The return value is set only after all 24 columns were added. An exception anywhere
            ' above leaves the result as Nothing.
            fdtConfigStructTable = tblScheme
        Catch ex As Exception
            ' The same message-box handling as the other builders. The exception is not rethrown,
            ' so the caller's only sign of failure is a Nothing result.
            MessageBox.Show("RenleMex.fdtConfigStructTable " & ex.Message)
        End Try
    End Function

#End Region

End Class
End Namespace
