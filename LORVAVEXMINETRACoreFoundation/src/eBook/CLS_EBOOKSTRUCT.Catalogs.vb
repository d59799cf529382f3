Imports LORVAVEX.EVRERA.Data.GeneralTables

Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT
    ''' <summary>
    ''' Each wrapper below returns the same two-column schema through cb_dtable_CATALOG; only the
    ''' T_E_ table name differs. A new catalog table needs only one more wrapper with its name.
    ''' </summary>
    Private Function cb_dtable_SIS_ERROR() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_SIS_ERROR")
    End Function

    Private Function cb_dtable_LANGUAGE() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_LANGUAGE")
    End Function

    Private Function cb_dtable_LASTCODE() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_LASTCODE")
    End Function

    Private Function cb_dtable_COSTUMER() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_COSTUMER")
    End Function

    Private Function cb_dtable_COUNTRY() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_COUNTRY")
    End Function

    Private Function cb_dtable_ES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_ES")
    End Function

    Private Function cb_dtable_EUSE_TYPE() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_EUSE_TYPE")
    End Function

    Private Function cb_dtable_ITEM_COMERCIAL() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_ITEM_COMERCIAL")
    End Function

    Private Function cb_dtable_ITEM_TYPE() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_ITEM_TYPE")
    End Function

    Private Function cb_dtable_PUBLISHERS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_PUBLISHERS")
    End Function

    Private Function cb_dtable_PHONES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_PHONES")
    End Function

    Private Function cb_dtable_SUBJECT() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_SUBJECT")
    End Function

    Private Function cb_dtable_TYPE_BOOK() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_TYPE_BOOK")
    End Function

    Private Function cb_dtable_SETTINGS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_SETTINGS")
    End Function

    Private Function cb_dtable_STATES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_STATES")
    End Function

    Private Function cb_dtable_STATES_NODES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_STATES_NODES")
    End Function

    Private Function cb_dtable_CODES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_CODES")
    End Function

    Private Function cb_dtable_USERS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_USERS")
    End Function

    Private Function cb_dtable_MENU() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_MENU")
    End Function

    Private Function cb_dtable_AUTHORS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_AUTHORS")
    End Function

    Private Function cb_dtable_LEVEL_ACADEMIC() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_LEVEL_ACADEMIC")
    End Function

    Private Function cb_dtable_PERMISSIONS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_PERMISSIONS")
    End Function

    Private Function cb_dtable_PROFILES() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_PROFILES")
    End Function

    Private Function cb_dtable_SESSIONS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_SESSIONS")
    End Function

    Private Function cb_dtable_LOG_EVENTS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_LOG_EVENTS")
    End Function

    Private Function cb_dtable_KEY_WORDS() As DatabaseSchemaDataTable
        Return cb_dtable_CATALOG("T_E_KEY_WORDS")
    End Function

    ''' <summary>
    ''' Tabla de catálogo T_E_* con clave y descripción, como cb_dtable_SCHEMA: columnas que aceptan
    ''' nulos, sin valor por omisión ni identidad.
    ''' </summary>
    Private Function cb_dtable_CATALOG(ByVal TableName As String) As DatabaseSchemaDataTable
        ' A new table is built on every call, so a caller that changes the returned schema does
        ' not affect later calls.
        Dim dta_schema As New DatabaseSchemaDataTable
        ' The name is used as given, with no check for an empty or repeated name.
        dta_schema.TableName = TableName
        ' Rows are added in the array's order. For example, cb_dtable_LANGUAGE() returns
        ' "T_E_LANGUAGE" with CODE first and DESCRIPTION second, and each is NVARCHAR(255).
        For Each Field As String In {"CODE", "DESCRIPTION"}
            ' NewRow gives a row with the table's columns, but the row is not part of the table
            ' until Rows.Add below.
            Dim _r_ As DatabaseSchemaRow = dta_schema.NewRow
            _r_.FieldName = Field
            ' Both columns get the same type and length, so CODE is no narrower than DESCRIPTION.
            _r_.SQLTypeName = "NVARCHAR(255)"
            ' These two values are String.Empty and not Nothing, so every property of the row is
            ' set before it is added.
            _r_.DefaultValue = String.Empty
            _r_.AllowNull = True
            _r_.IsIdentity = False
            _r_.InitializeQuery = String.Empty
            ' Without this Add, the row built above would be dropped and the schema would lack
            ' that column.
            dta_schema.Rows.Add(_r_)
        Next
        ' The result always holds exactly two rows, CODE and DESCRIPTION, whatever TableName is.
        Return dta_schema
    End Function
End Class
End Namespace
