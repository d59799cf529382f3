' Builds an in-memory description of the eBook database structure rather than reading it from a
' server. cb_dtable_SCHEMA fills a DatabaseSchemaDataTable with one row per column of T_E_BOOK,
' giving each column's name, SQL type and flags. getTableStruct creates an instance, calls 27
' cb_dtable_ builders in a fixed order, and adds each returned table to one DataSet named
' "eBOOK_DS_STRUCTURE". Both methods catch every exception, show it in a message box and return
' Nothing instead of throwing, so callers must test the result for Nothing.
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.Data
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.EVRERA.Data.BDManager
Imports LORVAVEX.MINETRA.CoreFoundation.CLS_PARAMETROS
Imports LORVAVEX.MINETRA.CoreFoundation.ESTADOS

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
    ''' <summary>
    ''' Returns 29 rows in the order they appear below: five book fields, fifteen author fields,
    ''' three INT counts, five more NVARCHAR fields and HEIGHT as FLOAT. Every row sets the same six
    ''' properties. Only FieldName and SQLTypeName differ between rows. All rows are nullable and
    ''' non-identity, with an empty DefaultValue and an empty InitializeQuery. No NVARCHAR length is
    ''' given. On any exception the method shows a message and returns Nothing.
    ''' </summary>
    Private Function cb_dtable_SCHEMA() As DatabaseSchemaDataTable
        Dim dta_schema As DatabaseSchemaDataTable = Nothing
        Try

            ' The table is built in a local and copied to the result only after the last row is
            ' added, so a failure midway returns Nothing rather than a half-filled table.
            Dim _dta_schema As New DatabaseSchemaDataTable

            ' TableName names the described database table and also becomes this DataTable's key
            ' inside the DataSet built by getTableStruct. That DataSet rejects a second table with
            ' the same name, so no other builder added there may also return a table named
            ' T_E_BOOK.
            _dta_schema.TableName = "T_E_BOOK"
            ' One row variable is reused for every field. Each NewRow returns a fresh row that is
            ' detached until Rows.Add attaches it, so a block that omits Add silently drops its
            ' field.
            Dim _r_ As DatabaseSchemaRow
            With _dta_schema
                _r_ = .NewRow
                ' Rows are added in this sequence, so the first row, at index 0, is always CODE.
                ' Any code that reads the schema rows by position depends on this order.
                _r_.FieldName = "CODE"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "COVER"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "DOCUMENT1"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "EXP_CITTED"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "TITLE"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                'NAME
                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_NAME01"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_MIDLENAME01"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_LASTNAME01"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_NAME02"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_MIDLENAME02"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_LASTNAME02"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_NAME03"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_MIDLENAME03"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_LASTNAME03"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_NAME04"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_MIDLENAME04"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_LASTNAME04"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_NAME05"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_MIDLENAME05"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "AUTHOR_LASTNAME05"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                ' The three count columns, NUM_PAGES, NUM_TOMES and NUM_CHAPTERS, are the only INT
                ' fields. They still carry an empty DefaultValue and are nullable.
                _r_.FieldName = "NUM_PAGES"
                _r_.SQLTypeName = "INT"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "NUM_TOMES"
                _r_.SQLTypeName = "INT"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "NUM_CHAPTERS"
                _r_.SQLTypeName = "INT"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "ISBN"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "COUNTRY"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "SUBJECT"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "LANGUAGE"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "TYPE_BOOK"
                _r_.SQLTypeName = "NVARCHAR"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

                _r_ = .NewRow
                _r_.FieldName = "HEIGHT"
                ' HEIGHT is the only FLOAT column and the last row, at index 28 of 29.
                _r_.SQLTypeName = "FLOAT"
                _r_.DefaultValue = String.Empty
                _r_.AllowNull = True
                _r_.IsIdentity = False
                _r_.InitializeQuery = String.Empty
                .Rows.Add(_r_)

            End With

            ' This is reached only when all 29 Rows.Add calls succeeded.
            dta_schema = _dta_schema
        Catch ex As Exception
            ' The error is shown and swallowed, and the method returns Nothing. getTableStruct
            ' passes this result straight to Tables.Add, which rejects Nothing. A failure here
            ' therefore surfaces there as a second message, and getTableStruct returns a Nothing
            ' DataSet.
            MessageBox.Show("eBookStruct.cb_dtable_SCHEMA " & ex.Message)
        End Try
        Return dta_schema
    End Function

    ''' <summary>
    ''' This method is Shared, but the cb_dtable_ builders are instance members, so it creates its
    ''' own CLS_EBOOKSTRUCT to call them. It returns a DataSet holding the 27 tables in the order
    ''' they are added, or Nothing if any builder call or Add throws.
    ''' </summary>
    Public Shared Function getTableStruct() As DataSet
        Dim eBSTR As New CLS_EBOOKSTRUCT
        Dim Ds_eBook_TS As DataSet
        Dim menu_dt As DataTable

        ' The result starts as Nothing and is replaced only at the end of the Try block. Any
        ' exception therefore leaves the return value Nothing, not a partly filled DataSet.
        Ds_eBook_TS = Nothing

        Try
            ' The structure is assembled in a local DataSet and copied to the result only after
            ' every table is added.
            Dim _Ds_eBook_TS As New DataSet("eBOOK_DS_STRUCTURE")

            ' The order of these Add calls fixes each table's index in Tables. In this order
            ' SIS_ERROR is at index 0 and SCHEMA is last, at index 26. A DataTable can belong to
            ' only one DataSet, and table names must be unique within this one. If either rule is
            ' broken, Add throws and the remaining builders are not called.
            menu_dt = eBSTR.cb_dtable_SIS_ERROR
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_LANGUAGE
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_LASTCODE
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_COSTUMER
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_COUNTRY
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_ES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_EUSE_TYPE
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_ITEM_COMERCIAL
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_ITEM_TYPE
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_PUBLISHERS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_PHONES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_SUBJECT
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_TYPE_BOOK
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_SETTINGS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_STATES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_STATES_NODES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_CODES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_USERS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_MENU
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_AUTHORS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_LEVEL_ACADEMIC
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_PERMISSIONS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_PROFILES
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_SESSIONS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_LOG_EVENTS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            menu_dt = eBSTR.cb_dtable_KEY_WORDS
            _Ds_eBook_TS.Tables.Add(menu_dt)

            ' cb_dtable_SCHEMA is Private, so callers outside the class get the T_E_BOOK column
            ' list only through this DataSet.
            menu_dt = eBSTR.cb_dtable_SCHEMA
            _Ds_eBook_TS.Tables.Add(menu_dt)

            ' This is reached only after all 27 tables have been added.
            Ds_eBook_TS = _Ds_eBook_TS
        Catch ex As Exception
            ' TargetSite.Name shows the method that threw, not which builder was running. For
            ' example, a duplicate table name reports the name of the collection's Add method
            ' rather than the table that caused it.
            MessageBox.Show(String.Format("{0}:{1}", ex.TargetSite.Name, ex.Message), "eBookStruct", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

        ' The result is either the complete 27-table DataSet or Nothing. No exception escapes to
        ' the caller.
        Return Ds_eBook_TS
    End Function
End Class
End Namespace
