' Builds an in-memory descriptor table for the columns of an eBook record, with one
' DatabaseSchemaRow per column. Each row gives the column's name, a type name as text, a default
' value, whether nulls are allowed, whether it is the identity column, and an initialization
' string. The single private function belongs to the partial CLS_EBOOKSTRUCT class, so only
' members of that class can call it. Each call returns a fresh table and shares no state with
' other calls. Rows are appended in a fixed sequence, so a row's index in Rows matches the order
' in which its block appears here. Failures are shown in a message box rather than thrown to the
' caller.
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors
Imports LORVAVEX.EVRERA.Data.GeneralTables
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Namespace eBook
Partial Public Class CLS_EBOOKSTRUCT

#Region "Exports And Openers"

#Region "Tablas de conversiones"
    ''' <summary>
    ''' Returns a new DatabaseSchemaDataTable named Database_Schema that holds 37 column
    ''' descriptors. Every block repeats four steps: create a row from the table, cast it to
    ''' DatabaseSchemaRow, set its six properties, then add it. To add a column, copy a block and
    ''' place it where its position in Rows should be. If anything throws, the Catch shows the
    ''' message and the function ends without reaching its Return, so callers receive Nothing and
    ''' must check for it before reading Rows.
    ''' </summary>
    Private Function Tablas_Database_Schema() As DatabaseSchemaDataTable
        ' A new instance is created on every call, so a caller may change the returned table
        ' without affecting the result of later calls.
        Dim tempDTAdosDbSchema As New DatabaseSchemaDataTable
        Try
            With tempDTAdosDbSchema
                ' TableName is the only member set through the With block; rows are built through
                ' temp_tableDbSchema instead. The name identifies the table if it is later placed
                ' in a DataSet, which requires distinct table names.
                .TableName = "Database_Schema"
                ' One variable is reused for every descriptor. It is reassigned by NewRow at the
                ' start of each block, so no row's properties are touched after that row has been
                ' added.
                Dim newRowDbSchema As DatabaseSchemaRow
                ' This is the same object as tempDTAdosDbSchema, only typed as a plain DataTable,
                ' so NewRow and Rows.Add act directly on the table that is returned.
                Dim temp_tableDbSchema As DataTable = tempDTAdosDbSchema
                ' NewRow creates a detached row that has the table's columns; the row is not in
                ' Rows until Rows.Add runs. The CType needs the table to hand back
                ' DatabaseSchemaRow instances, otherwise an InvalidCastException goes to the Catch
                ' and the whole table is lost.
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Id_eBook"
                ' SQLTypeName is a free string. Across this function it takes only the values
                ' Long, Text, Double, DateTime and Memo, and nothing here checks it against a
                ' list.
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                ' AllowNull is False only here and for Fk_Id_Cliente below; all 35 other entries
                ' allow nulls.
                newRowDbSchema.AllowNull = False
                ' Id_eBook is the only entry with IsIdentity set to True.
                newRowDbSchema.IsIdentity = True
                newRowDbSchema.InitializeQuery = String.Empty
                ' This Add makes Id_eBook row 0. Each later Add appends at the end, so
                ' Fk_Id_Cliente becomes row 1, and so on down to FechaEstimadaEntrada at row 36.
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Fk_Id_Cliente"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = False
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Sigla_Cliente"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                ' This is the first entry that allows nulls. From here to the end, AllowNull is
                ' True for every row.
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FK_IdEntidad"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Sigla_Site"
                ' Sigla_Site is stored with the type name Double while Sigla_Cliente above is
                ' Text. The strings are copied as written, so consumers see exactly these values.
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                ' The name unknown_Index is stored exactly as written, and any lookup by FieldName
                ' must use this spelling and case.
                newRowDbSchema.FieldName = "unknown_Index"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Consecutivo"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaSolicitud"
                ' The DateTime entries are FechaSolicitud, FechaCreo, FechaMod, FechaGeneracion,
                ' FechaEntrada and FechaEstimadaEntrada, six in all.
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)


                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Fk_Id_Profesional"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "Estado"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                ' Estado is the only entry whose InitializeQuery is I. This column holds five
                ' distinct strings (empty, I, =, NULL and = NULL), and all of them are copied
                ' verbatim without being interpreted here.
                newRowDbSchema.InitializeQuery = "I"
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaCreo"
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "UsuarioCreo"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaMod"
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty

                ' The Add for FechaMod sits after a blank line, while the NewRow for
                ' UsuarioModifico follows at once. The order of steps is still create, fill, add,
                ' with no row left unadded.
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)

                newRowDbSchema.FieldName = "UsuarioModifico"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)
                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)

                ' IdSecuencia, typed Double, and IdSequencia further down, typed Long, are two
                ' separate entries with different type names. A lookup must use the exact spelling
                ' to get the intended one.
                newRowDbSchema.FieldName = "IdSecuencia"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                ' IdDivision keeps Long even though the neighbouring Id entries alternate between
                ' Double and Long. The type for each column is set block by block, never derived
                ' from the name.
                newRowDbSchema.FieldName = "IdDivision"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "IdIntervalo"
                newRowDbSchema.SQLTypeName = "Double"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "IdSequencia"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "NombreSolicitante"
                ' Memo is used only here and for MotivoDevolucion; the other string-like entries
                ' use Text.
                newRowDbSchema.SQLTypeName = "Memo"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "DocumentoSolicitante"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "IdCiclo"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "NumeroEntalpiaCentral"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "MotivoDevolucion"
                newRowDbSchema.SQLTypeName = "Memo"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "TelefonoSolicitante"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                ' From TelefonoSolicitante onward, InitializeQuery is = for most entries. Only
                ' idTipoDocumentoSolicitante keeps an empty string, and the last three date
                ' entries use NULL or = NULL instead.
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "CorreoElectronicoSolicitante"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "DomicilioSolicitante"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "idTipoDocumentoSolicitante"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                ' This is the only entry after TelefonoSolicitante whose InitializeQuery is empty,
                ' so code that groups columns by that string will treat it like the earlier
                ' entries.
                newRowDbSchema.InitializeQuery = String.Empty
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "idMotivoSolicitud"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "idTipologiaConstruccion"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "idSistemaTransmision"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "DictaminadorGSTr"
                newRowDbSchema.SQLTypeName = "Long"
                ' DictaminadorGSTr, cmbfkIdCliente and cmbfkIdSite are the only three entries with
                ' a non-empty DefaultValue. That value is the string 0, and it stays a string here
                ' whatever SQLTypeName says.
                newRowDbSchema.DefaultValue = "0"
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "cmbfkIdCliente"
                ' cmbfkIdCliente is a separate descriptor from Fk_Id_Cliente at row 1. It differs
                ' in nullability, default and InitializeQuery, so changing one entry does not
                ' change the other.
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = "0"
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "cmbfkIdSite"
                newRowDbSchema.SQLTypeName = "Long"
                newRowDbSchema.DefaultValue = "0"
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                ' ReqAnsi is the last Text entry. The three entries after it are all DateTime.
                newRowDbSchema.FieldName = "ReqAnsi"
                newRowDbSchema.SQLTypeName = "Text"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "="
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaGeneracion"
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                ' FechaGeneracion uses NULL, while the two entries after it use = NULL. The exact
                ' string is stored, so code that compares InitializeQuery must handle each form
                ' separately.
                newRowDbSchema.InitializeQuery = "NULL"
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaEntrada"
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                newRowDbSchema.InitializeQuery = "= NULL"
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

                newRowDbSchema = CType(temp_tableDbSchema.NewRow(), DatabaseSchemaRow)
                newRowDbSchema.FieldName = "FechaEstimadaEntrada"
                newRowDbSchema.SQLTypeName = "DateTime"
                newRowDbSchema.DefaultValue = String.Empty
                newRowDbSchema.AllowNull = True
                newRowDbSchema.IsIdentity = False
                ' FechaEstimadaEntrada shares every property with FechaEntrada above except its
                ' name.
                newRowDbSchema.InitializeQuery = "= NULL"
                ' This is the last of the 37 rows, at index 36. Once the With block closes, the
                ' table is fully populated.
                temp_tableDbSchema.Rows.Add(newRowDbSchema)

            End With
            ' This line is reached only when every descriptor was created and added without an
            ' exception, and it is the function's only Return.
            Return tempDTAdosDbSchema
        Catch ex As Exception
            ' The exception is shown to the user and then swallowed. Control leaves the function
            ' without a value, so the caller gets Nothing rather than the partly filled table, and
            ' the exception never reaches the caller.
            Windows.Forms.MessageBox.Show("Error Tablas_Database_Schema! " & ex.Message)
        End Try
    End Function

#End Region

#End Region


End Class
End Namespace
