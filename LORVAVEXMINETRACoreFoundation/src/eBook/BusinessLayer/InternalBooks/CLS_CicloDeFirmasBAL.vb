' Business layer for signature-cycle records and the read-only subsets and reports built from
' them. CRUD and help-table calls pass straight to one shared data-access object, whose connection
' string the ConnectionString property sets. The subset builders (createCicloSubSet, CicloSubSet
' and its four wrappers) each call a report builder (ReporteBaseFirmas or ReporteFirmas). The
' report builder fills a SQL resource template with table names resolved at runtime and columns
' taken from the book's template fields, upserts the report by name, and returns its id. That id
' becomes the subset's SourceId with SourceType 3. The class also registers a system entry with
' four permissions, reads the current user's permissions on it, and supplies the fixed field
' layout for this internal book.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportQuestionInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.eCicloDeFirmasReporte
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks


Namespace eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' Internal book that inherits CLS_InternalBook and implements IInternalBook. All persistence
    ''' of the cycle records themselves goes through the single oDAL instance.
    ''' </summary>
    Public Class CLS_CicloDeFirmasBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' The IInternalBook properties further down return their own strings and do not read these
        ''' three constants.
        ''' </summary>
        Public Const m_BookName As String = "iCicloDeFirmas"
        Public Const m_BookDescription As String = "Configuracion de Ciclo de Firmas."
        Public Const m_Version As String = "4.4.6.7"

        ''' <summary>
        ''' Created with the instance and used by every CRUD, help-table and procedure call. Its
        ''' connection string must be set through ConnectionString before any of those calls.
        ''' </summary>
        Private oDAL As New CLS_CicloDeFirmasDAL
        ''' <summary>
        ''' Replaced by a new builder on every GetConsultaOrdenPaso call, so text never builds up
        ''' across calls.
        ''' </summary>
        Private sbConsultaOrdenPaso As System.Text.StringBuilder

        ''' <summary>
        ''' FixedHeaderTable returns a literal True and does not read this constant.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#Region " Properties "
        ''' <summary>
        ''' Pure pass-through to the data-access object, so reading it returns whatever was last set
        ''' there.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return oDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                oDAL.ConnectionString = Value
            End Set
        End Property
#End Region

#Region " CRUD "

        ''' <summary>
        ''' Maps one row, for example a row of the table returned by the parameterless overload, to
        ''' an entity.
        ''' </summary>
        Public Function GetEntityObject(ByVal Row As System.Data.DataRow) As CLS_CicloDeFirmasInfo
            Return oDAL.GetEntityObject(Row)
        End Function

        ''' <summary>
        '''   List all of the CicloDeFirmas objects from the dataBase
        ''' </summary>
        ''' <returns>DataTable </returns>
        Public Function GetEntityObject() As DataTable
            Return oDAL.GetEntityObject()
        End Function

        ''' <summary>
        '''   Gets an object with the information returned by the data layer component
        ''' </summary>
        ''' <param name="Id">Primary key of CLS_CicloDeFirmasInfo the table</param>
        ''' <returns>Returns a entity with CicloDeFirmas information</returns>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_CicloDeFirmasInfo
            ' Lookup by primary key. GetCicloByBookId uses it to turn a matched id into a full
            ' entity.
            Return oDAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Lookup by code string instead of by numeric key.
        ''' </summary>
        Public Function GetEntityObject(ByVal Code As String) As CLS_CicloDeFirmasInfo
            Return oDAL.GetEntityObject(Code)
        End Function

        ''' <summary>
        '''   Insert or Update a CicloDeFirmas in the dataBase
        ''' </summary>
        ''' <returns>Integer</returns>
        Public Function Save(ByVal CicloDeFirmasInfo As CLS_CicloDeFirmasInfo) As Integer
            ' Id 0 marks a new record: it is inserted and the id the data layer returns is passed
            ' back. Any other Id is updated in place and returned unchanged. For example, Id 0
            ' leads to Insert, which may return 17, while Id 5 leads to Update and returns 5.
            If Not CicloDeFirmasInfo Is Nothing AndAlso CicloDeFirmasInfo.Id = 0 Then
                Return oDAL.Insert(CicloDeFirmasInfo)
            Else
                oDAL.Update(CicloDeFirmasInfo)
                Return CicloDeFirmasInfo.Id
            End If
        End Function

        Public Function SaveAndCreateSubset(ByVal CicloInfo As CLS_CicloDeFirmasInfo) As Integer
            ' The id is written back before the subset is built, so createCicloSubSet stores the
            ' real id in IdCicloDeFirmas and in the report SQL. If the order were swapped, a new
            ' cycle's subset and report would carry 0.
            CicloInfo.Id = Me.Save(CicloInfo)
            Me.createCicloSubSet(CicloInfo)
            Return CicloInfo.Id
        End Function

        ''' <summary>
        ''' Deletes a specific Entity on the dataBase
        ''' </summary>
        ''' <returns>Integer</returns>
        Public Function Delete(ByVal Id As Integer) As Integer
            ' Removes the record by key and returns the data layer's integer result. Subsets and
            ' reports built for the cycle are not touched here.
            Return oDAL.Delete(Id)
        End Function

        Public Function GetCicloByBookId(ByVal BookId As Integer) As CLS_CicloDeFirmasInfo
            ' Loads every cycle row and searches in memory rather than querying by book.
            Dim CiclosTable As DataTable = Me.GetEntityObject()

            If Not CiclosTable Is Nothing And CiclosTable.Rows.Count > 0 Then
                ' Takes the id column of the first row whose book column equals BookId. With no
                ' match, FirstOrDefault yields Nothing, which becomes 0 in the Integer. The same
                ' column key is used as the FieldName of the creator base field in
                ' GetTemplateFieldStruct.
                Dim CicloId As Integer = (From o As DataRow In CiclosTable.Rows Where o(p.a(1344427195)) = BookId Select o(p.a(1344420457))).FirstOrDefault
                ' Only a positive id triggers the second lookup. Otherwise the method falls
                ' through to Nothing.
                If CicloId > 0 Then
                    Return Me.GetEntityObject(CicloId)
                End If
            End If

            Return Nothing
        End Function

        Public Function GetCiclosByBookId(ByVal BookId As Integer) As DataTable
            ' Returns the rows for a book as a table from the data layer, rather than a single
            ' entity.
            Return oDAL.getEntityObjectByBookId(BookId)
        End Function

#End Region
        'Create A Subset to view the Ciclo
        Public Function createCicloSubSet(ByVal CicloInfo As CLS_CicloDeFirmasInfo) As Boolean
            ' The subset code is derived from the cycle name with one substring removed. A new
            ' subset is built only when no subset with that code exists yet. An existing one is
            ' left as it is and its report is not rebuilt. Both paths return True.
            Dim TmpsubsetInfo As CLS_SubsetInfo
            Dim subSetBAL As New CLS_SubSet
            ' The same name-stripping is applied wherever a code or report name is built from
            ' Nombre. This lets later calls find the same subset or report again by name.
            Dim _subsetCode As String = String.Format(p.a(1344479318), CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty))

            ' This lookup by code decides between creating a subset and leaving the existing one
            ' alone.
            TmpsubsetInfo = subSetBAL.GetSubSetConfiguration(_subsetCode)
            If TmpsubsetInfo Is Nothing Then
                TmpsubsetInfo = New CLS_SubsetInfo
                With TmpsubsetInfo
                    .AllowDelete = False
                    .AllowEdit = False
                    .AllowEditOnGrid = False
                    .AllowNew = False
                    .IdCicloDeFirmas = CicloInfo.Id
                    .Code = _subsetCode
                    .DisplayEmailButton = True
                    .DisplayExcelButton = True
                    .DisplayPreviewButton = True
                    .ReadOnly = True
                    ' Builds or updates the base report first. The returned report id becomes the
                    ' subset's data source.
                    .SourceId = ReporteBaseFirmas(CicloInfo)
                    .SourceType = 3     'SOURCEID es un reporte
                    ' The title is formatted from the unstripped cycle name, unlike the code.
                    .Title = String.Format(p.a(1344479290), CicloInfo.Nombre)
                End With
                subSetBAL.Save(TmpsubsetInfo)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Builds the overview report for a cycle. It makes one column fragment per base template
        ''' field, substitutes the fragments and three resolved table names plus the cycle id into a
        ''' resource template, then saves the report under a name derived from the cycle. It returns
        ''' the report id.
        ''' </summary>
        Public Function ReporteBaseFirmas(ByVal CicloInfo As CLS_CicloDeFirmasInfo) As Integer
            Dim _reportId As Integer = 0
            Dim reportInfo As CLS_ReportInfo
            Dim _reportSQL As String
            ' Table alias placed into every column fragment below.
            Dim auxTableAlias As String = p.a(1344479246)
            Dim maestraDAL As New CLS_MAESTRA
            ' Table names are resolved at runtime, by book id or by a fixed key, so the SQL points
            ' at the physical tables of the current database.
            Dim CicloEnumeratorTable As String = maestraDAL.GetHeaderTableName(CicloInfo.BookId)
            Dim PasosFirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344479262))
            Dim HistorialFirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344479719))
            Dim bookBAL As New CLS_Book
            Dim bookInfo As CLS_BookInfo = bookBAL.GetBook(CicloInfo.BookId)
            Dim templateBAL As New CLS_Template(bookInfo.TemplateId)
            ' Only the base fields of the book's template feed the column list here. ReporteFirmas
            ' adds mandatory fields as well.
            Dim templateFields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getBaseFields(templateBAL.Fields)
            Dim sqlCastConsulta As New System.Text.StringBuilder


            'Crea la consulta
            If templateFields IsNot Nothing Then
                ' One formatted fragment per field, appended with no trimming afterwards. The
                ' format string must therefore produce a complete fragment on its own.
                For Each Field As CLS_Template_Fields In templateFields
                    sqlCastConsulta.AppendFormat(p.a(1344479694), auxTableAlias, Field.FieldName)
                Next
            Else
                ' Fallback when the field collection is Nothing: a single fragment built from the
                ' alias alone.
                sqlCastConsulta.AppendFormat(p.a(1344479710), auxTableAlias)
            End If


            ' Each Replace swaps one placeholder token for a value. A token that is absent from
            ' the template leaves the text unchanged.
            _reportSQL = My.Resources.SqlReporteConfiguracionCicloFirmas1
            _reportSQL = _reportSQL.Replace(p.a(1344479654), sqlCastConsulta.ToString)
            _reportSQL = _reportSQL.Replace(p.a(1344479664), CicloEnumeratorTable)
            _reportSQL = _reportSQL.Replace(p.a(1344479629), PasosFirmasTable)
            _reportSQL = _reportSQL.Replace(p.a(1344479595), HistorialFirmasTable)
            ' The Integer id converts implicitly to text for String.Replace. For example, Id 12
            ' becomes "12".
            _reportSQL = _reportSQL.Replace(p.a(1344479602), CicloInfo.Id)

            ' The report name is built with the same name-stripping as the subset code, so a later
            ' call finds and updates this report.
            Dim _reportName As String = String.Format(p.a(1344479565), CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty))
            Dim reportBAL As CLS_ReportBAL = New CLS_ReportBAL
            reportInfo = reportBAL.GetReport(_reportName)

            ' Reusing a stored report makes Save update it rather than add a duplicate. A missing
            ' report, or one with a non-positive id, starts a new object.
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then
                reportInfo = New CLS_ReportInfo
            End If

            With reportInfo
                .Name = _reportName
                .Description = String.Format(p.a(1344479570), CicloInfo.Nombre)
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = _reportSQL
                ' The value Save returns is taken first. If the object holds a positive Id
                ' afterwards, as an existing report does, that Id is returned instead.
                _reportId = reportBAL.Save(reportInfo, Nothing)
                If .Id > 0 Then
                    _reportId = .Id
                Else
                    _reportId = _reportId 'Codigo añadido para que realizara el job de subsets
                End If
            End With

            Return _reportId
        End Function

        ''' <summary>
        ''' Shortcut for the incorporation variant with VariableSub left at its default of 0.
        ''' </summary>
        Public Function CicloSubSetGen(ByVal CicloInfo As CLS_CicloDeFirmasInfo) As Integer
            Dim subSetId As Integer = Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.MaestraEnIncorporacion)
            Return subSetId
        End Function

        'Obtiene todas las firmas 
        Public Function HistorialFirmasSubSet(ByVal CicloInfo As CLS_CicloDeFirmasInfo, Optional ByVal VariableSub As Integer = 0) As Integer
            ' A positive VariableSub is passed on. Zero or a negative value falls back to the
            ' default, so -3 ends up as 0 in the SQL.
            Dim subSetId As Integer = If(VariableSub > 0, Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasAnteriores, VariableSub), Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasAnteriores))
            Return subSetId
        End Function

        'Obtiene las firmas Rechazadas
        Public Function CicloSubSetR(ByVal CicloInfo As CLS_CicloDeFirmasInfo, Optional ByVal VariableSub As Integer = 0) As Integer
            ' Same VariableSub rule as HistorialFirmasSubSet, with the rejected-signatures type.
            Dim subSetId As Integer = If(VariableSub > 0, Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasRechazadas, VariableSub), Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasRechazadas))
            Return subSetId
        End Function

        'Obtiene las firmas pendientes
        Public Function CicloSubSetxR(ByVal CicloInfo As CLS_CicloDeFirmasInfo, Optional ByVal VariableSub As Integer = 0) As Integer
            ' Same VariableSub rule, with the pending-signatures type.
            Dim subSetId As Integer = If(VariableSub > 0, Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasPendientes, VariableSub), Me.CicloSubSet(CicloInfo, eCicloDeFirmasReporte.FirmasPendientes))

            Return subSetId
        End Function

        'General: para poder determinar el tipo de firma que realizara
        Public Function CicloSubSet(ByVal CicloInfo As CLS_CicloDeFirmasInfo, ByVal TipoFirma As Integer, Optional ByVal VariableSub As Integer = 0) As Integer
            Dim subSetId As Integer = 0
            Dim TmpsubsetInfo As CLS_SubsetInfo
            Dim subSetBAL As New CLS_SubSet
            Dim _subsetCode As String = String.Empty
            Dim subsetTitle As String = String.Empty

            ' Each of the four report types sets its own code prefix and title text. Any other
            ' TipoFirma value leaves both as String.Empty.
            Select Case TipoFirma
                Case eCicloDeFirmasReporte.MaestraEnIncorporacion
                    _subsetCode = p.a(1344479541) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                    subsetTitle = p.a(1344479488)
                Case eCicloDeFirmasReporte.FirmasRechazadas
                    _subsetCode = p.a(1344479504) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                    subsetTitle = p.a(1344479983)
                Case eCicloDeFirmasReporte.FirmasPendientes
                    _subsetCode = p.a(1344479996) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                    subsetTitle = p.a(1344479944)
                Case eCicloDeFirmasReporte.FirmasAnteriores
                    _subsetCode = p.a(1344479967) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                    subsetTitle = p.a(1344479915)
            End Select

            ' Looking up by code first means a second call for the same cycle and type updates the
            ' same subset.
            TmpsubsetInfo = subSetBAL.GetSubSetConfiguration(_subsetCode)
            If TmpsubsetInfo Is Nothing Then
                TmpsubsetInfo = New CLS_SubsetInfo
            End If
            With TmpsubsetInfo
                .AllowDelete = False
                .AllowEdit = False
                .AllowEditOnGrid = False
                .AllowNew = False
                .IdCicloDeFirmas = CicloInfo.Id
                .Code = _subsetCode
                .DisplayEmailButton = True
                .DisplayExcelButton = True
                .DisplayPreviewButton = True
                .ReadOnly = True
                .MultiSelect = True 'Establece el multiselect
                ' Uses the same VariableSub rule as the wrappers. The report id that ReporteFirmas
                ' returns becomes SourceId.
                .SourceId = If(VariableSub > 0, Me.ReporteFirmas(CicloInfo, TipoFirma, VariableSub), Me.ReporteFirmas(CicloInfo, TipoFirma)) 'Se obtine el reporte para el subset 
                .SourceType = 3     'SOURCEID es un reporte
                ' Title is a fixed prefix, the type's title, a separator and the stripped cycle
                ' name.
                .Title = p.a(1344479931) & subsetTitle & p.a(1344479925) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
            End With
            ' Same id preference as in ReporteBaseFirmas: the object's positive Id overrides
            ' Save's return value.
            subSetId = subSetBAL.Save(TmpsubsetInfo)
            If TmpsubsetInfo.Id > 0 Then
                subSetId = TmpsubsetInfo.Id
            End If

            Return subSetId
        End Function

        'Elegir el tipo de Firma y obtener el tipo de reporte Multiselect
        Public Function ReporteFirmas(ByVal CicloInfo As CLS_CicloDeFirmasInfo, ByVal TipoFirma As Integer, Optional ByVal VariableSub As Integer = 0) As Integer
            Dim _reportId As Integer = 0
            Dim _repSQL As String
            Dim reportInfo As CLS_ReportInfo
            Dim _reportName As String = String.Empty

            ' The name prefix depends on the type, so each cycle has up to four separate reports.
            Select Case TipoFirma
                Case eCicloDeFirmasReporte.MaestraEnIncorporacion
                    _reportName = p.a(1344479872) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                Case eCicloDeFirmasReporte.FirmasRechazadas
                    _reportName = p.a(1344479889) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                Case eCicloDeFirmasReporte.FirmasPendientes
                    _reportName = p.a(1344479847) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
                Case eCicloDeFirmasReporte.FirmasAnteriores
                    _reportName = p.a(1344479818) & CicloInfo.Nombre.Replace(p.a(1344479266), String.Empty)
            End Select

            'Creacion del reporte 
            Dim reportBAL As CLS_ReportBAL = New CLS_ReportBAL
            'Obtiene el reporte para editar el mismo posteriormente
            reportInfo = reportBAL.GetReport(_reportName)

            ' An existing report is reused so that Save overwrites its SQL.
            If reportInfo Is Nothing OrElse reportInfo.Id <= 0 Then
                reportInfo = New CLS_ReportInfo
            End If

            Dim maestraDAL As New CLS_MAESTRA
            Dim CicloEnumeratorTable As String = maestraDAL.GetHeaderTableName(CicloInfo.BookId)
            ' One table name is resolved by key, turned into its book id, and that id is resolved
            ' back through the id overload to give MaestraTable.
            Dim FirmasRechazadasTable As String = maestraDAL.GetHeaderTableName(p.a(1344479836))
            Dim FirmasRechazadasTableId As Integer = maestraDAL.GetBookIdbyTableName(FirmasRechazadasTable)

            Dim MaestraTable As String = maestraDAL.GetHeaderTableName(FirmasRechazadasTableId)
            Dim PasosFirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344479262))
            Dim HistorialFirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344479719))
            Dim StatusFirmaTable As String = maestraDAL.GetHeaderTableName(p.a(1344479802))
            ' Despite its name this holds a table name resolved like the others, and it fills its
            ' own placeholder.
            Dim StatusFirmaTableId As String = maestraDAL.GetHeaderTableName(p.a(1344479747))
            Dim AuxiliarTable1 As String = maestraDAL.GetHeaderTableName(p.a(1344480238))
            Dim AuxiliarTable2 As String = maestraDAL.GetHeaderTableName(p.a(1344480245))
            Dim CicloDeFirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344480210))

            Dim AnexosTable As String = maestraDAL.GetHeaderTableName(p.a(1344480167))
            ' Header and detail table names are resolved for the same key, and both fill separate
            ' placeholders.
            Dim AnexosTableDetalle As String = maestraDAL.GetDetailTableName(p.a(1344480167))
            Dim FirmasTable As String = maestraDAL.GetHeaderTableName(p.a(1344480136))
            Dim FirmasTableDetalle As String = maestraDAL.GetDetailTableName(p.a(1344480136))

            Dim CicloFirmaTypeTable As String = maestraDAL.GetHeaderTableName(p.a(1344480144))


            Dim bookBAL As New CLS_Book
            Dim bookInfo As CLS_BookInfo = bookBAL.GetBook(CicloInfo.BookId)
            Dim templateBAL As New CLS_Template(bookInfo.TemplateId)
            ' Starts as all template fields sorted by TabIndex. The mandatory list and the
            ' base-field list are computed from the same template.
            Dim templateFields As CLS_Template_Field_Collection = CLS_Template_Field_Collection.SortFieldsByTabIndex(CLS_Template_Field_Collection.getTemplateFields(templateBAL.Id))
            Dim templateFieldsMandatory As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getMadatoryFields(CLS_Template_Field_Collection.getTemplateFields(templateBAL.Id))
            Dim templateBaseField As CLS_Template_Field_Collection = CLS_Template_Field_Collection.getBaseFields(templateBAL.Fields)

            ' When the template has base fields, they replace the sorted list completely. Sort
            ' order is then whatever getBaseFields produced.
            If templateBaseField IsNot Nothing AndAlso templateBaseField.Count > 0 Then
                templateFields = templateBaseField
            End If

            'Se agregan los campos que son obligatorios, pero que no estan dentro de la plantilla base
            If templateFieldsMandatory IsNot Nothing AndAlso templateFieldsMandatory.Count > 0 Then
                For Each Field As CLS_Template_Fields In templateFieldsMandatory
                    ' Merge by FieldName, which keeps the result free of duplicates. For example,
                    ' base fields A and B plus mandatory fields B and C give A, B, C.
                    If Not templateFields.Contains(Field.FieldName) Then
                        templateFields.Add(Field)
                    End If
                Next
            End If

            Dim sqlCastColumnsFields As String = String.Empty
            If templateFields IsNot Nothing Then
                For Each Field As CLS_Template_Fields In templateFields
                    ' Only fields whose SectionType equals this value produce a column. The same
                    ' value is used as the Letter of several fields in GetTemplateFieldStruct.
                    If Field.SectionType = p.a(1344410572) Then         'Campos encabezado
                        ' Each fragment is formatted from the field's name and its description,
                        ' and the fragments are appended one after another.
                        sqlCastColumnsFields &= String.Format(p.a(1344480120), Field.FieldName, Field.Description)
                    End If
                Next
            End If

            ' The test is a substring search over the whole column text, so any fragment that
            ' contains this text counts as present. The fragment is added at the front. The key is
            ' the same id column read in GetCicloByBookId.
            If Not sqlCastColumnsFields.Contains(p.a(1344420457)) Then      'Si no existe este campo se agrega, es requerido por las consultas
                sqlCastColumnsFields = p.a(1344480066) & sqlCastColumnsFields
            End If

            '1. Se quita cualquier coma al final de la cadena
            sqlCastColumnsFields = sqlCastColumnsFields.Substring(0, sqlCastColumnsFields.Length - 2)

            _repSQL = String.Empty

            ' A TipoFirma outside the four cases leaves the SQL empty, and every Replace below
            ' then has no effect.
            Select Case TipoFirma
                Case eCicloDeFirmasReporte.MaestraEnIncorporacion
                    _repSQL = My.Resources.SqlReporteSolicitaIncorporacion
                Case eCicloDeFirmasReporte.FirmasRechazadas
                    _repSQL = My.Resources.SqlReporteSolicitaModificacion
                Case eCicloDeFirmasReporte.FirmasAnteriores
                    _repSQL = My.Resources.SqlReporteSolicitaHistorial
                Case eCicloDeFirmasReporte.FirmasPendientes
                    _repSQL = My.Resources.SqlReporteSolicitaFirmas
            End Select

            ' The first four tokens are the same ones ReporteBaseFirmas replaces, so both
            ' templates share those placeholders.
            _repSQL = _repSQL.Replace(p.a(1344479654), sqlCastColumnsFields)
            _repSQL = _repSQL.Replace(p.a(1344479664), CicloEnumeratorTable)
            _repSQL = _repSQL.Replace(p.a(1344479629), PasosFirmasTable)
            _repSQL = _repSQL.Replace(p.a(1344479595), HistorialFirmasTable)
            _repSQL = _repSQL.Replace(p.a(1344480042), StatusFirmaTable)
            _repSQL = _repSQL.Replace(p.a(1344480051), CicloInfo.Id)
            ' The enum is cast to Integer so that its numeric value, not its name, goes into the
            ' SQL.
            _repSQL = _repSQL.Replace(p.a(1344480012), CInt(CicloInfo.TipodeCiclo))
            _repSQL = _repSQL.Replace(p.a(1344480029), StatusFirmaTableId)
            _repSQL = _repSQL.Replace(p.a(1344486629), AuxiliarTable1)
            ' VariableSub fills two different placeholders. With the default, the digit 0 is
            ' written into both.
            _repSQL = _repSQL.Replace(p.a(1344486604), VariableSub)
            _repSQL = _repSQL.Replace(p.a(1344486608), VariableSub)
            _repSQL = _repSQL.Replace(p.a(1344486563), AuxiliarTable2)
            _repSQL = _repSQL.Replace(p.a(1344486536), AnexosTable)
            _repSQL = _repSQL.Replace(p.a(1344486546), AnexosTableDetalle)
            _repSQL = _repSQL.Replace(p.a(1344486523), MaestraTable)
            _repSQL = _repSQL.Replace(p.a(1344486477), CicloInfo.BookId)
            _repSQL = _repSQL.Replace(p.a(1344486495), CicloDeFirmasTable)
            _repSQL = _repSQL.Replace(p.a(1344486432), FirmasTable)
            _repSQL = _repSQL.Replace(p.a(1344486409), FirmasTableDetalle)
            _repSQL = _repSQL.Replace(p.a(1344486421), CicloFirmaTypeTable)

            ' Now is read once, so all four timestamp substitutions below describe the same
            ' instant. Month through second use the same number format and milliseconds are left
            ' unformatted.
            Dim _ahora As DateTime = Now
            _repSQL = _repSQL.Replace(p.a(1344486911), String.Format(p.a(1344486863), _ahora.Year, _ahora.Month.ToString(p.a(1344471497)), _ahora.Day.ToString(p.a(1344471497)), _ahora.Hour.ToString(p.a(1344471497)), _ahora.Minute.ToString(p.a(1344471497)), _ahora.Second.ToString(p.a(1344471497)), _ahora.Millisecond))
            _repSQL = _repSQL.Replace(p.a(1344486816), String.Format(p.a(1344486845), _ahora.Year, _ahora.Month.ToString(p.a(1344471497)), _ahora.Day.ToString(p.a(1344471497)), _ahora.Hour.ToString(p.a(1344471497)), _ahora.Minute.ToString(p.a(1344471497)), _ahora.Second.ToString(p.a(1344471497)), _ahora.Millisecond))
            _repSQL = _repSQL.Replace(p.a(1344486802), String.Format(p.a(1344486755), _ahora.Year, _ahora.Month.ToString(p.a(1344471497)), _ahora.Day.ToString(p.a(1344471497)), _ahora.Hour.ToString(p.a(1344471497)), _ahora.Minute.ToString(p.a(1344471497)), _ahora.Second.ToString(p.a(1344471497)), _ahora.Millisecond))
            _repSQL = _repSQL.Replace(p.a(1344486725), String.Format(p.a(1344486740), _ahora.Year, _ahora.Month.ToString(p.a(1344471497)), _ahora.Day.ToString(p.a(1344471497)), _ahora.Hour.ToString(p.a(1344471497)), _ahora.Minute.ToString(p.a(1344471497)), _ahora.Second.ToString(p.a(1344471497)), _ahora.Millisecond))

            ' Name, description, type and SQL are set on the object before either save path runs.
            With reportInfo
                .Name = _reportName
                .Description = String.Format(p.a(1344479570), CicloInfo.Nombre)
                .ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos
                .SQLStatement = _repSQL
            End With

            ' The incorporation report is always saved and has no filter questions.
            If TipoFirma = eCicloDeFirmasReporte.MaestraEnIncorporacion Then
                _reportId = reportBAL.Save(reportInfo, Nothing)
            Else
                Dim _reportQuestionList As New List(Of CLS_ReportQuestionInfo)
                ' A single filter question, read-only and bound to the Subset environment
                ' variable, is attached to every other report type.
                Dim _reporQuestion As New CLS_ReportQuestionInfo

                With _reporQuestion
                    .FilterName = p.a(1344486664)
                    .FilterPrompt = p.a(1344486681)
                    .FieldType = p.a(1344424361)
                    .CompareOperator = p.a(1344424432)
                    .EnvironmentVariable = LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects.CLS_EnvironmentVariables.eVariable.Subset
                    .SoloLectura = True
                End With

                _reportQuestionList.Add(_reporQuestion)

                ' The report is written only when ActualizarPorChk is set. Otherwise nothing is
                ' saved and the id the object already carries is returned.
                If reportInfo.ActualizarPorChk Then
                    _reportId = reportBAL.Save(reportInfo, _reportQuestionList)
                Else
                    _reportId = reportInfo.Id
                End If
            End If

            ' A positive Id already on the object wins over Save's return value, matching the
            ' other builders.
            If reportInfo.Id > 0 Then
                _reportId = reportInfo.Id
            End If

            Return _reportId
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            ' Help-table queries are pass-throughs to the data layer.
            Return oDAL.GetSimpleHelpTable()
        End Function

        Public Function GetProcessHelpTable() As DataTable
            Return oDAL.GetProcessHelpTable()
        End Function

        Public Function GetProcessHelpTableById(ByVal CicloId) As DataTable
            ' The id is an untyped parameter and is passed on to the data layer unchanged.
            Return oDAL.GetProcessHelpById(CicloId)
        End Function

        ''' <summary>
        ''' Passes the query text straight to the data layer and returns its integer result.
        ''' </summary>
        Public Function ExecuteProcedureTerminalCF(ByVal query As String) As Integer
            Dim _Integer As Integer
            _Integer = oDAL.ExecuteProcedureTerminalCF(query)
            Return _Integer
        End Function

        ''' <summary>
        ''' Finds the system entry by a fixed code and creates it if it is missing. It then requests
        ''' Admin, Add, Edit and Remove permissions for that system id. The permission calls run on
        ''' every invocation, not only when the entry is new. Any failure is written to the console
        ''' and rethrown as a plain Exception that carries only the formatted message.
        ''' </summary>
        Public Function VerificaPermisivoCicloFirmas() As Boolean

            Try
                Dim systemBAL As New ABCP.BusinessLayer.CLS_System

                Dim systemInfo As ABCP.EntityObjects.CLS_SystemInfo = systemBAL.GetEntityObject(p.a(1344487145))
                Dim b_Agregado As Integer = 0

                If systemInfo Is Nothing OrElse systemInfo.Id <= 0 Then
                    systemInfo = New ABCP.EntityObjects.CLS_SystemInfo
                    With systemInfo
                        .Code = p.a(1344487145)
                        .Description = p.a(1344487166)
                    End With
                    ' The id returned by Save, or the existing Id, decides whether permissions are
                    ' created.
                    b_Agregado = systemBAL.Save(systemInfo)
                Else
                    b_Agregado = systemInfo.Id
                End If
                ' A non-positive id, such as one from a failed save, skips permission creation,
                ' yet the method still returns True.
                If b_Agregado > 0 Then
                    Dim Permission As New ABCP.BusinessLayer.CLS_Permission
                    Permission.CreateSystemPermission(b_Agregado, CLS_SystemPermission.ePermission.Admin, p.a(1344487106), True)
                    Permission.CreateSystemPermission(b_Agregado, CLS_SystemPermission.ePermission.Add, p.a(1344487076), True)
                    Permission.CreateSystemPermission(b_Agregado, CLS_SystemPermission.ePermission.Edit, p.a(1344487044), True)
                    Permission.CreateSystemPermission(b_Agregado, CLS_SystemPermission.ePermission.Remove, p.a(1344487014), True)

                End If
                Return True

            Catch ex As Exception
                Dim _Mensaje As String = String.Format(p.a(1344486976), ex.Message)
                Console.WriteLine(_Mensaje)
                Throw New Exception(_Mensaje)
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when the system entry with the shared code does not exist, so
        ''' VerificaPermisivoCicloFirmas must have run first. Otherwise it fetches the permissions
        ''' for the current global user's ID, position and group. Errors are logged and rethrown in
        ''' the same way.
        ''' </summary>
        Public Function GetUserPermissionsOverCicloFirma() As PROCNASA.Classes.CLS_PERMISOS
            Dim _Permisos As PROCNASA.Classes.CLS_PERMISOS = Nothing
            Try
                Dim systemBAL As New ABCP.BusinessLayer.CLS_System
                Dim systemInfo As ABCP.EntityObjects.CLS_SystemInfo = systemBAL.GetEntityObject(p.a(1344487145))

                If Not systemInfo Is Nothing AndAlso systemInfo.Id > 0 Then
                    _Permisos = PROCNASA.Classes.CLS_PERMISOS.GetAllPerms_(systemInfo.Id, PROCNASA.GLOBAL.gUsuario.ID, PROCNASA.GLOBAL.gUsuario.Puesto, PROCNASA.GLOBAL.gUsuario.GroupId)
                End If
            Catch ex As Exception
                Dim _Mensaje As String = String.Format(p.a(1344486914), ex.Message)
                Console.WriteLine(_Mensaje)
                Throw New Exception(_Mensaje)
            End Try
            Return _Permisos
        End Function

#Region "Implementation of "

        ''' <summary>
        ''' This key is the same one ReporteFirmas uses to resolve the signature-cycle header table.
        ''' </summary>
        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return p.a(1344480210)
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return p.a(1344487363)
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return p.a(1344487355)
            End Get
        End Property

        ''' <summary>
        ''' Always True, which marks the header table as fixed.
        ''' </summary>
        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        '------------------ # Objetos de campos obligatorios en la plantilla 
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim _colField As New CLS_Template_Field_Collection

            '-------- Base Fields--------------
            Dim _fld As New CLS_Template_Fields
            ' Folio base field: mandatory, at the top, TabIndex 0.
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.BaseFolio
                .Coord_X = 5
                .Coord_Y = 5
                .Description = p.a(1344423765)
                .FieldName = p.a(1344423765)
                .FieldType = p.a(1344423740)
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False

                .SectionType = "E"c
                .TabIndex = 0
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.BaseSolicitud
                .Coord_X = 5
                .Coord_Y = 25
                .Description = p.a(1344423688)
                .FieldName = p.a(1344423688)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .isMandatory = True
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                ' Description field: the only optional base field, multi-line, 500 long and 400
                ' wide. It takes the extra vertical space before the next field at Y 105.
                .BaseField = CLS_Template_Fields.eBaseFields.BaseDescripcion
                .Coord_X = 5
                .Coord_Y = 45
                .Description = p.a(1344428044)
                .FieldName = p.a(1344428044)
                .FieldType = p.a(1344424361)
                .MultiLine = True
                .isMandatory = False
                .Letter = String.Empty
                .Length = 500
                .Read_Only = False
                .SectionType = "E"c
                .Width = 400
                .TabIndex = 10
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                ' Creator base field. Its FieldName is the column that GetCicloByBookId matches
                ' against the book id, and its description text differs from its name.
                .BaseField = CLS_Template_Fields.eBaseFields.BaseCreadoPor
                .Coord_X = 5
                .Coord_Y = 105
                .Description = p.a(1344476150)
                .FieldName = p.a(1344427195)
                .FieldType = p.a(1344421894)
                .isMandatory = True
                .Letter = p.a(1344421907)
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 15
            End With
            _colField.Add(_fld)

            '-------- Paso Firmas--------------
            _fld = New CLS_Template_Fields
            With _fld
                ' First field of the signature-step group and the only mandatory one in it. Its
                ' Letter uses the same value that ReporteFirmas compares with SectionType.
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 125
                .Description = p.a(1344487349)
                .FieldName = p.a(1344487322)
                .FieldType = p.a(1344421894)
                .isMandatory = True
                .Letter = p.a(1344410572)
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 35
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 145
                .Description = p.a(1344487272)
                .FieldName = p.a(1344487280)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = p.a(1344410572)
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 165
                .Description = p.a(1344487259)
                .FieldName = p.a(1344487200)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = p.a(1344410572)
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 45
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 185
                .Description = p.a(1344487176)
                .FieldName = p.a(1344487189)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 50
            End With
            _colField.Add(_fld)

            '--- Status de la firma ----
            _fld = New CLS_Template_Fields
            ' First of six signature-status fields, all optional and 10 or 50 long.
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 205
                .Description = p.a(1344485616)
                .FieldName = p.a(1344485569)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 55
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 225
                .Description = p.a(1344485591)
                .FieldName = p.a(1344485591)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 60
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 245
                .Description = p.a(1344485540)
                .FieldName = p.a(1344485540)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 65
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 265
                .Description = p.a(1344485519)
                .FieldName = p.a(1344485519)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 70
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 285
                .Description = p.a(1344485525)
                .FieldName = p.a(1344485525)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 75
            End With
            _colField.Add(_fld)

            _fld = New CLS_Template_Fields
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 305
                .Description = p.a(1344485499)
                .FieldName = p.a(1344485499)
                .FieldType = p.a(1344438349)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 80
            End With
            _colField.Add(_fld)

            '--- Tipo de Ciclo de firmas ----
            _fld = New CLS_Template_Fields
            ' Cycle-type field, optional and 10 long.
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 325
                .Description = p.a(1344485442)
                .FieldName = p.a(1344485442)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 10
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 85
            End With
            _colField.Add(_fld)

            '--- Status status de la firma Rechazada por ---
            _fld = New CLS_Template_Fields
            ' Rejection field: the longest text field in the layout, at 400.
            With _fld
                .BaseField = CLS_Template_Fields.eBaseFields.NoSeleccionado
                .Coord_X = 5
                .Coord_Y = 345
                .Description = p.a(1344485418)
                .FieldName = p.a(1344485418)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Letter = String.Empty
                .Length = 400
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 90
            End With
            _colField.Add(_fld)

            Return _colField
        End Function
#End Region

#Region "Consulta para ordenar de manera adecuada los pasos de las firmas incorporación - captura "

        ''' <summary>
        ''' Rebuilds the shared builder from four fixed lines. AppendLine ends each line, including
        ''' the last, with Environment.NewLine, and the joined text is returned.
        ''' </summary>
        Public Function GetConsultaOrdenPaso() As String
            sbConsultaOrdenPaso = New System.Text.StringBuilder
            sbConsultaOrdenPaso.AppendLine(p.a(1344485384))
            sbConsultaOrdenPaso.AppendLine(p.a(1344485839))
            sbConsultaOrdenPaso.AppendLine(p.a(1344485775))
            sbConsultaOrdenPaso.AppendLine(p.a(1344485701))

            Return sbConsultaOrdenPaso.ToString


        End Function

#End Region

    End Class

End Namespace
