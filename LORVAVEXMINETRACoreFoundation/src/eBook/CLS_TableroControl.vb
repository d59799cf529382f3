Imports System.IO
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Namespace eBook
''' <summary>
''' Loads one dashboard definition, a header row plus its level rows, from the book database and
''' turns it into a presentation table. getDashBoardPresentation runs a fixed chain: load the
''' configuration table, validate levels, run or regenerate the report procedure, lay out the
''' columns, create the accumulator dataset, then walk every configuration row in order. A
''' single-row accumulator carries sums, differences, products and quotients from one configuration
''' row to the next until a total row clears it. Shared members generate the report procedure, copy
''' dashboards, export them to Excel recursively and check names.
''' </summary>
Public Class CLS_TABLEROCONTROL

#Region "Class variables"
    ''' <summary>
    ''' Key for every query on the header, detail and help rows. It is set by both constructors and
    ''' replaced by Insert with the new identity; a value of 0 or less makes getConfTablero,
    ''' GetTableroDetalle and deletelogic skip their database work.
    ''' </summary>
    Private IDTABLERO As Integer
    ''' <summary>
    ''' Header row set; only row 0 is ever read, both by getConfTablero and by getAreaTrabajo.
    ''' </summary>
    Private dtTablero As DataTable
    ''' <summary>
    ''' Level rows of the dashboard. The getTabla* functions, ValidateData,
    ''' CreateConsolaPresentation, getAccountSegment and AddDetailRows split it with different
    ''' Select filters into level, department, data and formula subsets, always ordered by the level
    ''' column.
    ''' </summary>
    Private dtTableroDetalle As DataTable
    ''' <summary>
    ''' Help rows cached by GetAyudaTableros on first use; they are not reloaded while this instance
    ''' lives.
    ''' </summary>
    Private dtAyudaXTablero As DataTable
    ''' <summary>
    ''' Identifier read back from the header row or returned by Insert; exposed through Id and used
    ''' in the Excel file names.
    ''' </summary>
    Private iId As Integer
    Private sNOMBRE As String = String.Empty
    ''' <summary>
    ''' Holds a Boolean. Insert writes it, and update_AllowZeros writes it to memory and to the
    ''' database in one call.
    ''' </summary>
    Private sALLOWZEROS As Boolean
    Private sARCHIVOCONFIGURACION As String = String.Empty
    ''' <summary>
    ''' Integer work-area key. getConfTablero copies it into the CLS_WORKSPACE it creates, Insert
    ''' saves it in the area column, and SaveaCopy uses it as the start of a generated configuration
    ''' name.
    ''' </summary>
    Private sIDCOL As Integer
    Private sSTOREDPROCEDURE As String = String.Empty
    Private iMenu As Integer
    ''' <summary>
    ''' Defaults to "ACTIVO", so Insert writes that status unless a caller changes ESTATUS first.
    ''' </summary>
    Private sESTATUS As String = "ACTIVO"
    Private sTIPO As String = String.Empty
    Private sRUTAXLS As String = String.Empty
    Private sXLSFORMATEADO As String = String.Empty
    Private mbMostrarDivisaBP As Boolean = False
    'Consulta del contenido
    Private iBloqueDetalle As Integer
    Private iVistaDetalle As Integer
    Private sColumnaNumDoc As String = String.Empty
    Private sCertificacionBloqueDetalle As String = String.Empty
    Private sPivotDetail As String = String.Empty
    Private sCrystalReports As String = String.Empty
    Private mbMaximoDetalleERP As Boolean = False
    Private iIdReportERP As Integer
    ''' <summary>
    ''' Cached rows of the configuration table named by sARCHIVOCONFIGURACION. Each row drives one
    ''' step of CreateDashBoard, so row order is the order of the report.
    ''' </summary>
    Private dtConfigTable As DataTable
    ''' <summary>
    ''' Created only when getConfTablero finds a header row. CreateReportTemp, AddDetailRows,
    ''' SaveaCopy and generateExcel dereference it, so an instance built without loading data fails
    ''' in those paths.
    ''' </summary>
    Private oWorkSpace As CLS_WORKSPACE
    'Tables
    Private dtReportTemp As DataTable
    ''' <summary>
    ''' Output table. CreateConsolaPresentation builds its columns once per instance: five text
    ''' columns, two Double columns per data level and one expression column per formula.
    ''' CreateDashBoard refills its rows on each run.
    ''' </summary>
    Private dtConsolaPresDet As DataTable
    ''' <summary>
    ''' One Double column per data level, in level order. It is the schema template for every
    ''' segment table, and CreateDataSource copies it to become the accumulator.
    ''' </summary>
    Private dtStrucAcumulator As DataTable
    'DataSets
    Private dsReportTemp As DataSet
    ''' <summary>
    ''' Value snapshots keyed by variable name. VerifyValueSheet writes them, and getAccountSegment
    ''' and AddDetailRows check them first, so a later configuration row can reuse a value captured
    ''' by an earlier one.
    ''' </summary>
    Private dsVariables As DataSet
    ''' <summary>
    ''' Cache of computed segment rows keyed by segment, a separator and department.
    ''' getAccountSegment and AddDetailRows add entries but never overwrite one, so the first value
    ''' stored under a key is the one reused.
    ''' </summary>
    Private dsSaldosCalculados As DataSet
    ''' <summary>
    ''' Supplied by the three-argument getDashBoardPresentation or created empty; CreateDashBoard
    ''' replaces it with a copy of the finished presentation.
    ''' </summary>
    Private dtDataSource As DataTable
#End Region
    'Constructor
    Public Sub New(ByVal IDTABLERO As Integer)
        ' Stores only the key. Without a later data load dtTableroDetalle stays Nothing, so the
        ' getTabla* functions return Nothing and WorkSpace stays Nothing.
        Me.IDTABLERO = IDTABLERO
    End Sub
    'Constructor
    Public Sub New(ByVal IDTABLERO As Integer, ByVal bObtenDatos As Boolean)
        Me.IDTABLERO = IDTABLERO
        ' Loads the header first, which sets the scalar fields and the workspace, then the level
        ' rows. The named empty tables assigned here remain in place when the key is 0 or less; in
        ' that case getTabla* return empty clones instead of Nothing.
        If bObtenDatos Then
            Me.dtTablero = New DataTable(ECBENCXUSUARIO.TABLE_NAME)
            Me.getConfTablero()
            Me.dtTableroDetalle = New DataTable(DashboardStruct.TABLE_NAME)
            Me.GetTableroDetalle()

        End If

    End Sub
    '
    Public ReadOnly Property Id As Integer
        Get
            Return iId
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached configuration table or triggers the first load. The load yields Nothing
    ''' when the configuration name is blank or does not resolve to an existing table.
    ''' </summary>
    Public ReadOnly Property dtCONFIGURACION() As DataTable
        Get
            If Not Me.dtConfigTable Is Nothing Then
                Return Me.dtConfigTable
            Else
                Return Me.getConfigTable()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Changing this after the configuration table has been cached does not reload it, because
    ''' getConfigTable only queries while dtConfigTable is Nothing.
    ''' </summary>
    Public Property ARCHIVOCONFIGURACION() As String
        Get
            Return Me.sARCHIVOCONFIGURACION
        End Get
        Set(ByVal value As String)
            Me.sARCHIVOCONFIGURACION = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live detail table itself, unsorted and unfiltered; edits by a caller change what
    ''' the builder methods see.
    ''' </summary>
    Public ReadOnly Property GetNiveles() As DataTable
        Get
            Return Me.dtTableroDetalle
        End Get

    End Property
    ''' <summary>
    ''' Saved by Insert, used as the default copy name in SaveaCopy and as part of the Excel file
    ''' name in generateExcel.
    ''' </summary>
    Public Property NOMBRE As String
        Get
            Return sNOMBRE
        End Get
        Set(ByVal value As String)
            sNOMBRE = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the area column straight from header row 0 and returns 0 when the header was not
    ''' loaded or the column is null. CVEAREATRABAJO can differ from it after a caller sets that
    ''' property.
    ''' </summary>
    Public ReadOnly Property getAreaTrabajo As Integer
        Get
            If Me.dtTablero IsNot Nothing AndAlso Me.dtTablero.Rows.Count > 0 AndAlso Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_CVEAREATRABAJO)) Then
                Return CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_CVEAREATRABAJO))
            End If
            Return 0
        End Get

    End Property
    ''' <summary>
    ''' The setter changes only the field; the workspace keeps the area value it was created with in
    ''' getConfTablero.
    ''' </summary>
    Public Property CVEAREATRABAJO As Integer
        Get
            Return sIDCOL
        End Get
        Set(ByVal value As Integer)
            sIDCOL = value
        End Set
    End Property
    Public Property MENU() As Integer
        Get
            Return iMenu
        End Get
        Set(ByVal value As Integer)
            iMenu = value
        End Set
    End Property
    Public Property TIPO As String
        Get
            Return sTIPO
        End Get
        Set(ByVal value As String)
            sTIPO = value
        End Set
    End Property
    Public Property ESTATUS As String
        Get
            Return sESTATUS
        End Get
        Set(ByVal value As String)
            sESTATUS = value
        End Set
    End Property
    Public Property RUTAXLS As String
        Get
            Return sRUTAXLS
        End Get
        Set(ByVal value As String)
            sRUTAXLS = value
        End Set
    End Property
    Public Property XLSFORMATEADO As String
        Get
            Return sXLSFORMATEADO
        End Get
        Set(ByVal value As String)
            sXLSFORMATEADO = value
        End Set
    End Property

    Public Property CrystalReports() As String
        Get
            Return sCrystalReports
        End Get
        Set(ByVal value As String)
            sCrystalReports = value
        End Set
    End Property
    Public Property maximoDetalleCaroneERP() As Boolean
        Get
            Return mbMaximoDetalleERP
        End Get
        Set(ByVal value As Boolean)
            mbMaximoDetalleERP = value
        End Set
    End Property
    Public Property idReportCaroneERP() As Integer
        Get
            Return iIdReportERP
        End Get
        Set(ByVal value As Integer)
            iIdReportERP = value
        End Set
    End Property
    Public Property STOREDPROCEDURE() As String
        Get
            Return sSTOREDPROCEDURE
        End Get
        Set(ByVal value As String)
            sSTOREDPROCEDURE = value
        End Set
    End Property
    Public Property BLOQUEDETALLE() As Integer
        Get
            Return iBloqueDetalle
        End Get
        Set(ByVal value As Integer)
            iBloqueDetalle = value
        End Set
    End Property
    ''' <summary>
    ''' Read from the header by getConfTablero and written back by Insert.
    ''' </summary>
    Public Property VISTADETALLE() As Integer
        Get
            Return iVistaDetalle
        End Get

        Set(ByVal value As Integer)
            iVistaDetalle = value
        End Set
    End Property

    Public Property COLUMNANUMDOC() As String
        Get
            Return sColumnaNumDoc
        End Get
        Set(ByVal value As String)
            sColumnaNumDoc = value
        End Set
    End Property
    ''' <summary>
    ''' The setter changes memory only; update_AllowZeros is the member that also updates the stored
    ''' row.
    ''' </summary>
    Public Property ALLOWZEROS() As Boolean
        Get
            Return sALLOWZEROS
        End Get
        Set(ByVal value As Boolean)
            sALLOWZEROS = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until getConfTablero has read a header row.
    ''' </summary>
    ReadOnly Property WorkSpace() As CLS_WORKSPACE
        Get
            Return Me.oWorkSpace
        End Get
    End Property

    ''' <summary>
    ''' get tablero configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub getConfTablero()
        ' Copies every column of header row 0 into the fields, trimming the text values and
        ' skipping nullable numeric and Boolean columns that are DBNull, then creates the
        ' workspace for the area read. Rows after the first are ignored.
        Try
            ' A key of 0 or less leaves every field at its default with no message.
            If Me.IDTABLERO > 0 Then
                ' The query text is the SP_GET_X_ID prefix followed by the integer key, e.g. key
                ' 12 gives the prefix text then 12.
                Dim strsql As String = ECBENCXUSUARIO.SP_GET_X_ID & Me.IDTABLERO
                Me.dtTablero = SqlHelper.ExecuteDatatable(strsql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Not Me.dtTablero Is Nothing AndAlso Me.dtTablero.Rows.Count > 0 Then
                    ' Text columns go through ToString, and DBNull.ToString yields an empty
                    ' string, so null text columns become blank fields rather than failing.
                    Me.iId = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_IDTABLERO))
                    Me.sNOMBRE = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_NOMBRETABLERO).ToString.Trim
                    Me.sARCHIVOCONFIGURACION = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_NOMBREARCHIVOCONFIG).ToString.Trim
                    Me.sSTOREDPROCEDURE = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_SP).ToString.Trim
                    ' Guarded columns keep their previous value when null, e.g. a null area column
                    ' leaves sIDCOL at 0, and the workspace below is then built for area 0.
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_CVEAREATRABAJO)) Then
                        Me.sIDCOL = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_CVEAREATRABAJO))
                    End If
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_MENU)) Then
                        Me.iMenu = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_MENU))
                    End If
                    Me.sESTATUS = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_ESTATUS_CTRL).ToString.Trim
                    Me.sTIPO = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_TIPO_CTRL).ToString.Trim
                    Me.sRUTAXLS = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_RUTAARCHIVOXLS).ToString.Trim
                    Me.sXLSFORMATEADO = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_ARCHIVOEXCELFORMATEADO).ToString.Trim
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_MOSTRARDIVISAENBP)) Then
                        Me.mbMostrarDivisaBP = CBool(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_MOSTRARDIVISAENBP))
                    End If
                    'Datos de la consulta
                    'bloqueDetalle, vistaDetalle, campo columna num doc, pivot detail
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_BLOQUEDETALLE)) Then
                        Me.iBloqueDetalle = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_BLOQUEDETALLE))
                    End If
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_VISTADETALLE)) Then
                        Me.iVistaDetalle = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_VISTADETALLE))
                    End If
                    Me.sColumnaNumDoc = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_ColumnaNumDoc).ToString.Trim
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_ALLOWZEROS)) Then
                        Me.sALLOWZEROS = CBool(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_ALLOWZEROS))
                    End If
                    Me.sPivotDetail = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_PIVOTDETAIL).ToString.Trim
                    Me.sCrystalReports = Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_CrystalReports).ToString.Trim
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_maximoDetallerptCarronecaromERP)) Then
                        Me.mbMaximoDetalleERP = CBool(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_maximoDetallerptCarronecaromERP))
                    End If
                    If Not IsDBNull(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_idReportCaroneERP)) Then
                        Me.iIdReportERP = CInt(Me.dtTablero.Rows(0)(ECBENCXUSUARIO.FIELD_idReportCaroneERP))
                    End If
                    'crear workSpace
                    Me.oWorkSpace = New CLS_WORKSPACE(Me.sIDCOL)


                Else
                    ' No header row: the user is told and every field keeps its value, including a
                    ' Nothing workspace.
                    MessageBox.Show(CATbErrorLeerConfiguracion, CATbErrorDashBoard, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            ' Any failure is only shown to the user; the caller cannot tell from the return
            ' whether loading succeeded.
            MessageBox.Show(CATbErrorAlGetConf & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a header row built from the current field values and returns the new identity.
    ''' Callers must set NOMBRE and ARCHIVOCONFIGURACION, which must not be blank, and a non-blank
    ''' connection string must exist; otherwise a message is shown and 0 is returned. No level rows
    ''' are written here.
    ''' </summary>
    Public Function Insert() As Integer
        Dim iResult As Integer
        Try
            If Not [GLOBAL].CONFIG Is Nothing AndAlso Not [GLOBAL].CONFIG.CONN_STRING_BOOK.Trim = String.Empty Then
                If Me.sNOMBRE.Trim <> String.Empty AndAlso Me.sARCHIVOCONFIGURACION.Trim <> String.Empty Then
                    ' Parameters carry every value, and SCOPE_IDENTITY in the same batch returns
                    ' the identity created by this insert.
                    Dim cmd As New SqlCommand("INSERT INTO CONF20 (BDNombre20, BDNomRep20, Cvebloq20, Menu20, Estatus, RutaXls20, XlsFormateado20, crystalReports, BDMaximoDetalleCaroneERP, BDIdReportCaroneERP, BDProcedure20, BDBloqDet20, BDVistaDet20, ColNumDoc20, AllowZeros) " &
                        "VALUES (@Nombre, @Archivo, @Area, @Menu, @Estatus, @RutaXls, @XlsFormateado, @Crystal, @MaximoDetalle, @IdReport, @SP, @BloqDet, @VistaDet, @ColNumDoc, @AllowZeros); SELECT SCOPE_IDENTITY()")
                    cmd.Parameters.AddWithValue("@Nombre", Me.sNOMBRE.Trim)
                    cmd.Parameters.AddWithValue("@Archivo", Me.sARCHIVOCONFIGURACION.Trim)
                    ' The area column gets sIDCOL, i.e. whatever CVEAREATRABAJO holds at the time
                    ' of the call.
                    cmd.Parameters.AddWithValue("@Area", Me.sIDCOL)
                    cmd.Parameters.AddWithValue("@Menu", Me.iMenu)
                    cmd.Parameters.AddWithValue("@Estatus", Me.sESTATUS)
                    cmd.Parameters.AddWithValue("@RutaXls", Me.sRUTAXLS)
                    cmd.Parameters.AddWithValue("@XlsFormateado", Me.sXLSFORMATEADO)
                    cmd.Parameters.AddWithValue("@Crystal", Me.sCrystalReports)
                    cmd.Parameters.AddWithValue("@MaximoDetalle", Me.mbMaximoDetalleERP)
                    cmd.Parameters.AddWithValue("@IdReport", Me.iIdReportERP)
                    cmd.Parameters.AddWithValue("@SP", Me.sSTOREDPROCEDURE)
                    cmd.Parameters.AddWithValue("@BloqDet", Me.iBloqueDetalle)
                    cmd.Parameters.AddWithValue("@VistaDet", Me.iVistaDetalle)
                    cmd.Parameters.AddWithValue("@ColNumDoc", Me.sColumnaNumDoc)
                    cmd.Parameters.AddWithValue("@AllowZeros", Me.sALLOWZEROS)
                    ' SCOPE_IDENTITY comes back as a numeric object and CInt narrows it. For
                    ' example a new row 57 sets both IDTABLERO and iId to 57, so deletelogic and
                    ' update_AllowZeros then target row 57.
                    iResult = CInt(SqlHelper.ExecuteScalar(cmd, [GLOBAL].CONFIG.CONN_STRING_BOOK))
                    Me.IDTABLERO = iResult
                    Me.iId = iResult
                Else
                    MessageBox.Show("Seleccione un archivo de configuraciòn valido", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Compruebe la conexión a la base de datos", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' After an exception the Catch falls through to the end of the function, so the caller
            ' receives the Integer default 0, the same as for a failed validation.
            Return iResult
        Catch ex As Exception
            MessageBox.Show("Error al insertar" & ex.Message)
        End Try
    End Function

    'Obtiene la información de los niveles del tablero
    Private Sub GetTableroDetalle()
        ' Called only from the loading constructor. It replaces dtTableroDetalle with the query
        ' result and warns, without failing, when no level rows exist.
        Try
            If Me.IDTABLERO > 0 Then
                Dim sql As String = DashboardStruct.SP_GET & Me.IDTABLERO
                Me.dtTableroDetalle = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If Me.dtTableroDetalle Is Nothing OrElse Me.dtTableroDetalle.Rows.Count = 0 Then
                    MessageBox.Show(CATbErrorLeerConfiguracion, CATbErrorDashBoard, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(CATbErrorAlGetConf & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' traer niveles for a tablero
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getTablaNiveles() As DataTable

        ' Returns a detached copy of all level rows sorted by the level column: Clone copies only
        ' the schema and ImportRow copies each row, so changes to the result do not reach
        ' dtTableroDetalle. It returns Nothing when the detail table was never created.
        Dim dtResp As DataTable = Nothing
        Dim dtNewNiveles As DataTable
        Dim hasTableroNiveles As Boolean
        Try
            dtNewNiveles = New DataTable()
            If Me.dtTableroDetalle IsNot Nothing Then
                'Obtiene los niveles del tablero
                hasTableroNiveles = True
            End If

            If hasTableroNiveles Then
                dtNewNiveles = Me.dtTableroDetalle.Clone
                ' An empty filter selects every current row; the second argument is the sort.
                Dim drNiveles() As DataRow = Me.dtTableroDetalle.Select(String.Empty, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                For Each dr As DataRow In drNiveles
                    dtNewNiveles.ImportRow(dr)
                Next
                dtResp = dtNewNiveles
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function

    'Obtiene los departamentos
    Public Function getTablaDeptos() As DataTable
        ' Same copy-and-sort as getTablaNiveles, restricted by the Field_levelDeptos filter.
        ' CreateDashBoardBaseSP uses only the first row of this result.
        Dim dtResp As DataTable = Nothing
        Dim dtNewNiveles As DataTable
        Dim hasTableroNiveles As Boolean

        Try
            dtNewNiveles = New DataTable()
            If Me.dtTableroDetalle IsNot Nothing Then
                'Obtiene los niveles del tablero
                hasTableroNiveles = True
            End If

            If hasTableroNiveles Then
                dtNewNiveles = Me.dtTableroDetalle.Clone
                Dim drNiveles() As DataRow = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDeptos, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                For Each dr As DataRow In drNiveles
                    dtNewNiveles.ImportRow(dr)
                Next
                dtResp = dtNewNiveles
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp

    End Function
    'Obtiene los campos con información
    Public Function getTablaDatos() As DataTable
        ' Same copy-and-sort restricted by the Field_levelDatos filter. These rows define the
        ' numeric columns, and ValidateData refuses to build when none exist.
        Dim dtResp As DataTable = Nothing
        Dim dtNewNiveles As DataTable
        Dim hasTableroNiveles As Boolean
        Try
            dtNewNiveles = New DataTable()
            If Me.dtTableroDetalle IsNot Nothing Then
                'Obtiene los niveles del tablero
                hasTableroNiveles = True
            End If

            If hasTableroNiveles Then
                dtNewNiveles = Me.dtTableroDetalle.Clone
                Dim drNiveles() As DataRow = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDatos, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                For Each dr As DataRow In drNiveles
                    dtNewNiveles.ImportRow(dr)
                Next
                dtResp = dtNewNiveles
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp

    End Function

    'Obtiene las fórmulas que se calcularán
    Public Function getTablaFormulas() As DataTable
        ' Same copy-and-sort restricted by the Field_levelFormulas filter, the same filter
        ' CreateConsolaPresentation uses to add expression columns.
        Dim dtResp As DataTable = Nothing
        Dim dtNewNiveles As DataTable
        Dim hasTableroNiveles As Boolean

        Try
            dtNewNiveles = New DataTable()
            If Me.dtTableroDetalle IsNot Nothing Then
                'Obtiene los niveles del tablero
                hasTableroNiveles = True
            End If

            If hasTableroNiveles Then
                dtNewNiveles = Me.dtTableroDetalle.Clone
                Dim drNiveles() As DataRow = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelFormulas, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                For Each dr As DataRow In drNiveles
                    dtNewNiveles.ImportRow(dr)
                Next
                dtResp = dtNewNiveles
            End If

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp

    End Function

    ''' <summary>
    ''' Runs the command text held in DashboardStruct.Field_levelhep the first time and caches the
    ''' result. A query that yields Nothing leaves the cache empty, so the next call queries again.
    ''' </summary>
    Public Function GetAyudaTableros() As DataTable
        Dim dtResp As DataTable = Nothing
        Try
            Dim hasTableroNiveles As Boolean
            ' True when nothing is cached yet.
            hasTableroNiveles = Me.dtAyudaXTablero Is Nothing

            If hasTableroNiveles Then
                Me.dtAyudaXTablero = SqlHelper.ExecuteDatatable(DashboardStruct.Field_levelhep, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            End If
            dtResp = Me.dtAyudaXTablero
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function

    ''' <summary>
    ''' Runs one batch that removes help rows, then detail rows, then the header, in that order so
    ''' children go before the parent, each built from its statement prefix, the key and two suffix
    ''' constants. It returns True only when the batch reports more than zero affected rows.
    ''' </summary>
    Public Function deletelogic() As Boolean
        Dim strsql As String = String.Empty
        Dim irowsaffected As Integer = 0
        Try
            ' With no key the function reaches its end and returns the Boolean default False, as
            ' it does when zero rows are reported.
            If Me.IDTABLERO > 0 Then
                strsql = ""
                'Elimina la ayuda de los tableros
                strsql &= DashboardStruct.Field_SP_DELETE_BY_IDTAB & Me.IDTABLERO & CATcomillamail & CATfinstr
                'Elimina detalle del tablero
                strsql &= DashboardStruct.SP_DELETE_LOGIC & Me.IDTABLERO & CATcomillamail & CATfinstr
                'Elimina el tablero
                strsql &= ECBENCXUSUARIO.SP_DELETE_LOGIC & Me.IDTABLERO & CATcomillamail & CATfinstr
                strsql &= "  SELECT @@ROWCOUNT; "

                Try
                    ' A failing batch is reported under its own title and returns False before the
                    ' outer handler is reached.
                    irowsaffected = SqlHelper.ExecuteNonQuery(strsql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If irowsaffected > 0 Then
                        Return True
                    End If
                Catch ex As Exception
                    MessageBox.Show("error al eliminar el tablero:" & ex.Message, "Eliminar tablero")
                    Return False
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the field first and then updates the stored row, so the in-memory value changes even
    ''' when the update fails.
    ''' </summary>
    Public Sub update_AllowZeros(ByVal value As Boolean)
        Try
            Me.sALLOWZEROS = value
            ' IIf returns 1 or 0 as an Object that concatenates as text. For example True with key
            ' 12 produces the update prefix, then 1, then the where clause on the id column ending
            ' in =12.
            Dim sqlUpd As String = ECBENCXUSUARIO.FIELD_UPDATE_BY_ID & IIf(value, 1, 0) & " where " & ECBENCXUSUARIO.FIELD_IDTABLERO & " =" & Me.IDTABLERO
            SqlHelper.ExecuteScalar(sqlUpd, [GLOBAL].CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' get the configuration file
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getConfigTable() As DataTable

        ' Loads the configuration table at most once per instance and otherwise returns the cache.
        ' It returns Nothing when the configuration name is blank or resolves to no object.
        Dim dtResp As DataTable = Nothing
        Try
            Dim sql As String
            If Not Me.sARCHIVOCONFIGURACION.Trim = String.Empty AndAlso Me.dtConfigTable Is Nothing Then
                ' Only a name that resolves to an existing object reaches the SELECT, and it
                ' arrives as a quoted schema.object pair.
                Dim sTabla As String = ResolveTableName(Me.sARCHIVOCONFIGURACION.Trim)
                If sTabla <> String.Empty Then
                    sql = "select * from " & sTabla & ""
                    Me.dtConfigTable = SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                End If
            End If
            dtResp = Me.dtConfigTable
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function


    ''' <summary>
    ''' Asks the server for the schema and name of the object behind the given text and returns them
    ''' quoted with QUOTENAME, e.g. Ventas resolving in dbo gives [dbo].[Ventas]. OBJECT_ID yields
    ''' NULL for an unknown name, the concatenation becomes NULL, and an empty string is returned.
    ''' </summary>
    Private Shared Function ResolveTableName(ByVal sTabla As String) As String
        Using conn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Using cmd As New SqlCommand("SELECT QUOTENAME(OBJECT_SCHEMA_NAME(OBJECT_ID(@tabla))) + '.' + QUOTENAME(OBJECT_NAME(OBJECT_ID(@tabla)))", conn)
                cmd.Parameters.Add("@tabla", SqlDbType.NVarChar, 776).Value = sTabla
                ' Uses its own connection that the Using blocks close; an open or query failure
                ' propagates to getConfigTable's handler.
                conn.Open()
                Dim oResult As Object = cmd.ExecuteScalar()
                If oResult Is Nothing OrElse IsDBNull(oResult) Then
                    Return String.Empty
                End If
                Return CStr(oResult)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Nothing until CreateConsolaPresentation has run.
    ''' </summary>
    Public ReadOnly Property StructAcumulator As DataTable
        Get
            Return Me.dtStrucAcumulator
        End Get
    End Property

    ''' <summary>
    ''' Builds the presentation with empty variable and balance caches. The call order matters:
    ''' CreateConsolaPresentation must create dtStrucAcumulator before CreateDataSource copies it,
    ''' and CreateDashBoard needs the accumulator dataset and dtReportTemp prepared by the steps
    ''' before it.
    ''' </summary>
    Public Function getDashBoardPresentation() As DataTable
        Dim dtResp As DataTable = Nothing
        getConfigTable()
        If Me.dtConfigTable IsNot Nothing Then
            ' A failed validation returns Nothing without building anything.
            If Not Me.ValidateData() Then Return dtResp
            Me.CreateReportTemp()
            Me.CreateConsolaPresentation()
            Me.CreateDataSource()
            Me.CreateDashBoard()
            dtResp = Me.dtConsolaPresDet
        Else
            MessageBox.Show(ErrorConfFile, MsgTitleInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return dtResp
    End Function

    ''' <summary>
    ''' Same pipeline with caller-supplied caches. The DataSets are stored by reference, so the
    ''' variables and balances this run adds appear in the caller's own objects afterwards.
    ''' </summary>
    Public Function getDashBoardPresentation(ByVal Variables As DataSet, ByVal SaldosCalculados As DataSet, ByVal SourcePrincipal As DataTable) As DataTable
        Dim dtResp As DataTable = Nothing
        Me.dsVariables = Variables
        Me.dsSaldosCalculados = SaldosCalculados
        Me.dtDataSource = SourcePrincipal
        getConfigTable()
        If Not Me.dtConfigTable Is Nothing Then
            If Not ValidateData() Then Return dtResp
            CreateReportTemp()
            CreateConsolaPresentation()
            CreateDataSource()
            CreateDashBoard()
            dtResp = Me.dtConsolaPresDet
        Else
            MessageBox.Show(ErrorConfFile, MsgTitleInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Return dtResp
    End Function

    ''' <summary>
    ''' Returns True when the level table is missing altogether, and False after a message when it
    ''' has no rows or no row matching the data filter. For example three level rows with one data
    ''' row pass.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim drNiveles() As DataRow
        Try
            If Not Me.dtTableroDetalle Is Nothing Then
                If Me.dtTableroDetalle Is Nothing OrElse Not Me.dtTableroDetalle.Rows.Count > 0 Then
                    MessageBox.Show(msgErrorFileDeptl, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Exit Function leaves with the Boolean default, False.
                    Exit Function
                End If

                ' An empty filter string selects every current row.
                drNiveles = Me.dtTableroDetalle.Select(String.Empty)
                If drNiveles.Length = 0 Then
                    MessageBox.Show(msgErrorFileDeptl, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
                drNiveles = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDatos)
                If drNiveles.Length = 0 Then
                    MessageBox.Show(msgErrorFileDeptl, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

            End If
            Return True

        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' When a per-user table named by TAB_ENC, an underscore and the user's initials exists,
    ''' regenerates a per-user procedure and runs it; otherwise runs the configured procedure as
    ''' named. For example procedure spTab and initials ABC give spTab_ABC.
    ''' </summary>
    Private Sub CreateReportTemp()
        Try
            If ModFunciones.chkifTableExists(Me.oWorkSpace.Book.TAB_ENC & "_" & [GLOBAL].gUsuario.Iniciales) Then
                Dim intResult As Integer = CreateDashBoardBaseSP(Me.getTablaNiveles, Me.getTablaDeptos, Me.getTablaDatos, oWorkSpace.TableName, Me.sARCHIVOCONFIGURACION, Me.sSTOREDPROCEDURE & "_" & [GLOBAL].gUsuario.Iniciales)

                ' CreateDashBoardBaseSP returns 0 on success and -1 on any early exit; on -1
                ' dtReportTemp keeps its previous value.
                If intResult >= 0 Then
                    Me.dtReportTemp = GetTablefromStoredProcedure(Me.sSTOREDPROCEDURE & "_" & [GLOBAL].gUsuario.Iniciales)
                End If
            Else
                Me.dtReportTemp = GetTablefromStoredProcedure(Me.sSTOREDPROCEDURE.Trim)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the presentation and accumulator schemas only once per instance, so a second
    ''' presentation reuses the columns of the first. Empty caches are created only when the caller
    ''' supplied none.
    ''' </summary>
    Private Sub CreateConsolaPresentation()
        Dim drNiveles() As DataRow
        Dim i As Integer
        Dim dcFormula As DataColumn
        Dim j As Integer
        Try
            If Me.dtConsolaPresDet Is Nothing Then
                Me.dtConsolaPresDet = New DataTable("Presentation_Detalle")
                Me.dtStrucAcumulator = New DataTable("Presentation")
                If Me.dsVariables Is Nothing Then
                    Me.dsVariables = New DataSet("Variables")
                End If
                If Me.dsSaldosCalculados Is Nothing Then
                    Me.dsSaldosCalculados = New DataSet("saldosCalculados")
                End If
                If Me.dtDataSource Is Nothing Then
                    Me.dtDataSource = New DataTable("PrincipalSource")
                End If
                With Me.dtConsolaPresDet
                    .Columns.Add(REPORTE_TAB_ENC.Field_Cta, GetType(String))
                    .Columns.Add(REPORTE_TAB_ENC.Field_CodLayOut, GetType(String))
                    .Columns.Add(REPORTE_TAB_ENC.Field_ListaGrupos, GetType(String))
                    .Columns.Add(REPORTE_TAB_ENC.Field_descripL2, GetType(String))
                    .Columns.Add(REPORTE_TAB_ENC.Field_Lay_Out, GetType(String))
                    ' Each data level, in level order, adds a value column and a companion column
                    ' built from the same level name to the presentation, and one column to the
                    ' accumulator; addCurrentRowValues later fills the value and a ratio into that
                    ' pair.
                    drNiveles = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDatos, DashboardStruct.Field_level)
                    If drNiveles.Length > 0 Then
                        For i = 0 To drNiveles.Length - 1
                            Me.dtConsolaPresDet.Columns.Add(New DataColumn(drNiveles(i)("").ToString.Trim, GetType(Double)))
                            Me.dtConsolaPresDet.Columns.Add(New DataColumn(drNiveles(i)("").ToString.Trim & "", GetType(Double)))
                            Me.dtStrucAcumulator.Columns.Add(New DataColumn(drNiveles(i)("").ToString.Trim, GetType(Double)))
                        Next
                    End If
                    drNiveles = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelFormulas, DashboardStruct.Field_level)
                    If drNiveles.Length > 0 Then
                        For j = 0 To drNiveles.Length - 1
                            ' Formula rows with blank fields are skipped; each added column gets
                            ' DefaultValue 0 and an Expression, so its value is computed from the
                            ' other columns of the same row.
                            If drNiveles(j)("").ToString.Trim <> String.Empty AndAlso drNiveles(j)("").ToString.Trim <> String.Empty Then
                                dcFormula = New DataColumn()
                                dcFormula.DataType = System.Type.GetType("")
                                dcFormula.DefaultValue = 0
                                dcFormula.Caption = drNiveles(j)("").ToString.Trim
                                dcFormula.ColumnName = drNiveles(j)("").ToString.Trim
                                dcFormula.Expression = drNiveles(j)("").ToString.Trim
                                ' A formula that cannot be added, such as one with an invalid
                                ' expression or a duplicate name, is reported and skipped so the
                                ' remaining formulas are still added.
                                Try
                                    Me.dtConsolaPresDet.Columns.Add(dcFormula)
                                Catch ex As Exception
                                    MessageBox.Show("" & drNiveles(j)("").ToString.Trim & "", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End Try
                            End If
                        Next
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the configuration rows in order; each row's type column chooses one branch. The
    ''' branches show a heading, apply sum, subtract, multiply or divide to the accumulator with
    ''' optional display, expand detail rows, emit a row then accumulate, or emit and clear a total.
    ''' Because the accumulator carries over between rows, reordering configuration rows changes the
    ''' results.
    ''' </summary>
    Private Sub CreateDashBoard()
        Dim drTmp As DataRow
        Dim iTabla As Integer
        Dim dtDepto As DataTable
        Dim dtDatos As DataTable
        Dim sCuenta As String
        Dim bShowData As Boolean
        Try
            ' Rows are removed first so a repeated run does not append to the previous output;
            ' after Clear the count check only matters for the configuration guard.
            Me.dtConsolaPresDet.Clear()
            If Me.dtConsolaPresDet.Rows.Count = 0 AndAlso Not Me.dtConfigTable Is Nothing Then
                For Each dr As DataRow In Me.dtConfigTable.Rows
                    Dim bHasData As Boolean = True
                    If bHasData Then
                        ' The type text is trimmed and upper-cased before matching, so the case
                        ' used in the configuration column does not matter; only the first
                        ' matching Case runs.
                        Select Case UCase(dr("").ToString.Trim)
                            Case ""
                                iTabla = 1
                                ' Shown by default: the row is displayed when the show column is
                                ' missing, null or True. Arithmetic branches below invert this and
                                ' display only on an explicit True.
                                bShowData = Not Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) OrElse IsDBNull(dr(DashStruct.Field_ShowAccumulated)) OrElse dr(DashStruct.Field_ShowAccumulated) = True

                                If bShowData Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    ' The visible label falls back from the name column to the
                                    ' department column when the name is blank.
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = String.Empty
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = String.Empty
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    ' The layout marker is set only when a grouping text exists;
                                    ' without the grouping column both stay DBNull.
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                        ' Stores the current accumulator under the row's variable
                                        ' name without changing it, so a later row can refer to
                                        ' this running value.
                                        Me.VerifyValueSheet(Me.dsReportTemp.Tables(iTabla - 1), dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                    End If
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                bHasData = False
                            Case ""
                                iTabla = 1
                                ' Two lookups: the department pair gives the values to apply, and
                                ' the data-source pair gives the base that addCurrentRowValues
                                ' divides by for the companion column.
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                ' The accumulator is updated before display, but the displayed row
                                ' shows this segment's own values, not the running total.
                                Me.SumAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) AndAlso Not IsDBNull(dr(DashStruct.Field_ShowAccumulated)) AndAlso dr(DashStruct.Field_ShowAccumulated) = True Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                bHasData = False
                            Case ""
                                iTabla = 1
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                ' Same as the summing branch but subtracts the segment from the
                                ' accumulator.
                                Me.SubtractAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) AndAlso Not IsDBNull(dr(DashStruct.Field_ShowAccumulated)) AndAlso dr(DashStruct.Field_ShowAccumulated) = True Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                bHasData = False
                            Case ""
                                iTabla = 1
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                ' Same pattern with multiplication; on an empty accumulator
                                ' MultiplyAccumulator seeds zeros.
                                Me.MultiplyAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) AndAlso Not IsDBNull(dr(DashStruct.Field_ShowAccumulated)) AndAlso dr(DashStruct.Field_ShowAccumulated) = True Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                bHasData = False
                            Case ""
                                iTabla = 1
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                ' Same pattern with division; on an empty accumulator
                                ' DivideAccumulator seeds zeros.
                                Me.DivideAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) AndAlso Not IsDBNull(dr(DashStruct.Field_ShowAccumulated)) AndAlso dr(DashStruct.Field_ShowAccumulated) = True Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                bHasData = False
                            Case ""
                                iTabla = 1
                                ' Detail branch: AddDetailRows adds the rows itself and sums each
                                ' one into the accumulator, so no row is added here.
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                sCuenta = CStr(IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim))
                                Me.AddDetailRows(dr(DashStruct.Field_depto).ToString.Trim, sCuenta, dr(DashStruct.Field_Acumulador).ToString.Trim, dtDatos)
                                bHasData = False
                            Case ""
                                iTabla = 1
                                ' Always emitted regardless of the show column: the row shows the
                                ' segment values and the segment is then added to the accumulator.
                                drTmp = Me.dtConsolaPresDet.NewRow()
                                drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                    drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                End If
                                If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                    drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                End If
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                Me.SumAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                Me.dtConsolaPresDet.Rows.Add(drTmp)
                                bHasData = False
                            Case ""
                                iTabla = 1
                                ' Always emitted like the branch above, but the segment is
                                ' subtracted from the accumulator.
                                drTmp = Me.dtConsolaPresDet.NewRow()
                                drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                    drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                End If
                                If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                    drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                End If
                                dtDepto = Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim)
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                Me.addCurrentRowValues(drTmp, dtDepto, dtDatos)
                                Me.SubtractAccumulator(iTabla, dtDepto)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(dtDepto, dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                Me.dtConsolaPresDet.Rows.Add(drTmp)
                                bHasData = False
                            Case ""
                                iTabla = 1
                                ' Total branch: adds this segment, shows the accumulator itself,
                                ' then empties it. For example an accumulator at 100 for a level
                                ' and a segment of 20 display 120, and the next configuration row
                                ' starts from an empty accumulator.
                                Me.SumAccumulator(iTabla, Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim))
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(Me.dsReportTemp.Tables(iTabla - 1), dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                If Not Me.dtConfigTable.Columns.Contains(DashStruct.Field_ShowAccumulated) OrElse IsDBNull(dr(DashStruct.Field_ShowAccumulated)) OrElse dr(DashStruct.Field_ShowAccumulated) = True Then
                                    drTmp = Me.dtConsolaPresDet.NewRow()
                                    drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                    drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                    drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                    If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                        drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                    End If
                                    If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                        drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                    End If
                                    ' Ratios here are the accumulator over the data-source base,
                                    ' not segment over base.
                                    Me.addCurrentRowValues(drTmp, Me.dsReportTemp.Tables(iTabla - 1), dtDatos)
                                    Me.dtConsolaPresDet.Rows.Add(drTmp)
                                End If
                                ' Clearing removes the accumulator row, so the next SumAccumulator
                                ' seeds a new row from its values instead of adding to old ones.
                                Me.ClearAccumulator(iTabla)
                                bHasData = False
                            Case ""
                                iTabla = 1
                                drTmp = Me.dtConsolaPresDet.NewRow()
                                drTmp(REPORTE_TAB_ENC.Field_Cta) = IIf(dr(DashStruct.Field_Nombre).ToString.Trim <> String.Empty, dr(DashStruct.Field_Nombre).ToString.Trim, dr(DashStruct.Field_depto).ToString.Trim)
                                drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = dr(DashStruct.Field_depto).ToString.Trim
                                drTmp(REPORTE_TAB_ENC.Field_ListaGrupos) = dr(DashStruct.Field_Acumulador).ToString.Trim
                                If Me.dtConfigTable.Columns.Contains(DashStruct.Field_Agrupacion) Then
                                    drTmp(REPORTE_TAB_ENC.Field_descripL2) = dr(DashStruct.Field_Agrupacion).ToString.Trim
                                End If
                                If drTmp(REPORTE_TAB_ENC.Field_descripL2).ToString.Trim <> String.Empty Then
                                    drTmp(REPORTE_TAB_ENC.Field_Lay_Out) = ENC.ConstLayOut
                                End If
                                Me.SumAccumulator(iTabla, Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim))
                                dtDatos = Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                Me.addCurrentRowValues(drTmp, Me.dsReportTemp.Tables(iTabla - 1), dtDatos)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(Me.dsReportTemp.Tables(iTabla - 1), dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                ' Cleared before adding, then a spacer row with empty text columns
                                ' and null numeric columns follows the total.
                                Me.ClearAccumulator(iTabla)
                                Me.dtConsolaPresDet.Rows.Add(drTmp)
                                drTmp = Me.dtConsolaPresDet.NewRow()
                                drTmp(REPORTE_TAB_ENC.Field_Cta) = String.Empty
                                drTmp(REPORTE_TAB_ENC.Field_CodLayOut) = String.Empty
                                Me.dtConsolaPresDet.Rows.Add(drTmp)
                                bHasData = False
                            Case ""
                                iTabla = 1
                                Me.SumAccumulator(iTabla, Me.getAccountSegment(dr(DashStruct.Field_depto).ToString.Trim, dr(DashStruct.Field_Acumulador).ToString.Trim))
                                ' The return value is not kept, but the lookup still stores its
                                ' result in dsSaldosCalculados, which later lookups with the same
                                ' key reuse.
                                Me.getAccountSegment(dr(DashStruct.Field_dataSource).ToString.Trim, dr(DashStruct.Field_dataSourceAccumulator).ToString.Trim)
                                If Not IsDBNull(dr(DashStruct.Field_AccountSegment)) Then
                                    Me.VerifyValueSheet(Me.dsReportTemp.Tables(iTabla - 1), dr(DashStruct.Field_AccountSegment).ToString.Trim)
                                End If
                                Me.ClearAccumulator(iTabla)
                                bHasData = False
                        End Select
                    End If
                Next
                If Me.dtConsolaPresDet IsNot Nothing Then
                    ' Copy takes a snapshot, so later rebuilding of the presentation does not
                    ' change dtDataSource.
                    Me.dtDataSource = Me.dtConsolaPresDet.Copy()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A new DataSet on every call resets the accumulator for each presentation run. Its only table
    ''' is a copy of the accumulator structure; without that structure the dataset stays empty and
    ''' the accumulator methods do nothing.
    ''' </summary>
    Private Sub CreateDataSource()
        Try
            Me.dsReportTemp = New DataSet("")
            If Me.dtStrucAcumulator IsNot Nothing Then
                Dim dtAcumulador As DataTable = New DataTable("")
                dtAcumulador = Me.dtStrucAcumulator.Copy()
                Me.dsReportTemp.Tables.Add(dtAcumulador)
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the values under a variable name so getAccountSegment can answer that name later. The
    ''' first time the whole table is copied with its schema; afterwards the existing table's rows
    ''' are replaced. A blank name or an empty table leaves the variables unchanged.
    ''' </summary>
    Private Sub VerifyValueSheet(ByVal dtValores As DataTable, ByVal sVariable As String)
        Dim dtCopia As DataTable
        Try
            If sVariable.Trim <> String.Empty AndAlso dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 Then
                ' The string indexer of the table collection returns Nothing for an unknown name,
                ' which decides between adding a copy and refreshing in place.
                If Me.dsVariables.Tables(sVariable) Is Nothing Then
                    dtCopia = dtValores.Copy()
                    dtCopia.TableName = sVariable
                    Me.dsVariables.Tables.Add(dtCopia)
                Else
                    Me.dsVariables.Tables(sVariable).Rows.Clear()
                    For Each drValor As DataRow In dtValores.Rows
                        Me.dsVariables.Tables(sVariable).ImportRow(drValor)
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a one-row table with the accumulator schema for a segment and department. Lookup
    ''' order: a stored variable with the segment name, then a cached balance for segment plus
    ''' department, then a computed value. A blank segment returns an empty clone, which the
    ''' accumulator and display helpers treat as no data; a failure returns Nothing.
    ''' </summary>
    Private Function getAccountSegment(ByVal sSegmento As String, ByVal sDepto As String) As DataTable
        Dim dtSegmento As DataTable
        Dim arrSegmentos() As String
        Dim sFiltro As String = String.Empty
        Dim dc As DataColumn
        Dim drNiveles() As DataRow
        Dim i As Integer
        Dim sTipo As String
        Dim drNew As DataRow
        Dim dtResp As DataTable = Nothing
        Dim drDeptos() As DataRow
        Dim dtCopia As DataTable
        Try
            ' Escaping happens before the text is used as a cache key and inside filters, so cache
            ' keys hold the escaped form.
            sSegmento = Funciones.sqlEscape(sSegmento)
            sDepto = Funciones.sqlEscape(sDepto)
            ' The segment is split into parts; part i is matched with level row i in level order.
            arrSegmentos = Split(sSegmento, "")
            dtSegmento = Me.dtStrucAcumulator.Clone()
            If sSegmento <> String.Empty Then
                If Me.dsVariables.Tables(sSegmento) IsNot Nothing AndAlso Me.dsVariables.Tables(sSegmento).Rows.Count > 0 Then
                    dtSegmento.ImportRow(Me.dsVariables.Tables(sSegmento).Rows(0))
                    Return dtSegmento
                End If
                If Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto) IsNot Nothing AndAlso Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto).Rows.Count > 0 Then
                    dtSegmento.ImportRow(Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto).Rows(0))
                    Return dtSegmento
                End If
                ' Without a configured procedure the value is aggregated from the presentation
                ' rows already built, so only configuration rows processed earlier contribute.
                If Me.sSTOREDPROCEDURE = String.Empty Then
                    drNiveles = Me.dtTableroDetalle.Select(String.Empty, DashboardStruct.Field_level)
                    ' A segment with more parts than there are levels adds no row, leaving an
                    ' empty result.
                    If drNiveles.Length >= arrSegmentos.Length Then
                        For i = 0 To arrSegmentos.Length - 1
                            dc = Me.dtConsolaPresDet.Columns(drNiveles(i)("").ToString.Trim)
                            sTipo = dc.DataType.ToString.Trim
                            ' The filter form for each part is chosen by the data type name of the
                            ' matching presentation column.
                            If sTipo = "" Or sTipo = "" Then
                                sFiltro = sFiltro & drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim & ""
                            Else
                                sFiltro = sFiltro & drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim & ""
                            End If
                        Next
                        ' The department condition is added only for a non-blank department and
                        ' uses the first department-level row.
                        If sDepto.Trim <> String.Empty Then
                            drDeptos = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDeptos)
                            If drDeptos.Length > 0 Then
                                dc = Me.dtConsolaPresDet.Columns(drDeptos(0)("").ToString.Trim)
                                sTipo = dc.DataType.ToString.Trim
                                If sTipo = "" Or sTipo = "" Then
                                    sFiltro = sFiltro & drDeptos(0)("").ToString.Trim & "" & sDepto.Trim & ""
                                Else
                                    sFiltro = sFiltro & drDeptos(0)("").ToString.Trim & "" & sDepto.Trim & ""
                                End If
                            End If
                        End If
                        ' The last five characters of the assembled filter are dropped before use;
                        ' text appended in the loops above must keep that tail length in step.
                        sFiltro = Mid(sFiltro, 1, sFiltro.Length - 5)
                        drNew = dtSegmento.NewRow()
                        For Each dc In dtSegmento.Columns
                            Try
                                ' Each accumulator column gets an aggregate computed over the rows
                                ' that match the filter; a column that fails is reported and left
                                ' DBNull.
                                drNew(dc.ColumnName.Trim) = Me.dtConsolaPresDet.Compute("" & dc.ColumnName.Trim & "", sFiltro)
                            Catch ex As Exception
                                MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        Next
                        dtSegmento.Rows.Add(drNew)
                    End If
                Else
                    ' Procedure path: values come from the first dtReportTemp row matching the
                    ' segment and optional department. Two column names are excluded, nulls become
                    ' 0, and columns missing from the target are skipped; with no match or no
                    ' result set the row stays all DBNull.
                    drNew = dtSegmento.NewRow()
                    If Me.dtReportTemp IsNot Nothing Then
                        drNiveles = Me.dtReportTemp.Select("" & sSegmento & "" & IIf(sDepto.Trim <> String.Empty, "" & sDepto & "", String.Empty))
                        If drNiveles.Length > 0 Then
                            For Each dc In Me.dtReportTemp.Columns
                                If dc.ColumnName.ToUpper.Trim <> "" AndAlso dc.ColumnName.ToUpper.Trim <> "" Then
                                    Try
                                        drNew(dc.ColumnName.Trim) = IIf(Not IsDBNull(drNiveles(0)(dc.ColumnName.Trim)), drNiveles(0)(dc.ColumnName.Trim), 0)
                                    Catch ex As Exception
                                    End Try
                                End If
                            Next
                        End If
                    End If
                    dtSegmento.Rows.Add(drNew)
                End If
                ' Caches the result under segment plus department only when no entry exists. For
                ' example a second configuration row asking for the same segment and department
                ' reuses the first result.
                If Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto) Is Nothing Then
                    dtCopia = New DataTable()
                    dtCopia = dtSegmento.Copy()
                    dtCopia.TableName = sSegmento & "" & sDepto
                    Me.dsSaldosCalculados.Tables.Add(dtCopia)
                End If
            End If
            dtResp = dtSegmento
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function

    ''' <summary>
    ''' Adds the first row of the values into row 0 of accumulator table iTabla - 1, column by
    ''' column. An empty accumulator is seeded from the values with DBNull turned into 0. For
    ''' example an accumulator of 50 and values of 20 give 70.
    ''' </summary>
    Private Sub SumAccumulator(ByVal iTabla As Integer, ByVal dtValores As DataTable)
        Dim dc As DataColumn
        Dim drNew As DataRow
        Try
            ' Requires at least one value row and an existing accumulator table; iTabla 1 needs at
            ' least one table in the dataset.
            If dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 AndAlso Not Me.dsReportTemp.Tables.Count < iTabla Then
                If Me.dsReportTemp.Tables(iTabla - 1).Rows.Count > 0 Then
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            ' Errors on a single column, such as a name missing from the values,
                            ' are ignored so the other columns are still added.
                            Me.dsReportTemp.Tables(iTabla - 1).Rows(0)(dc.ColumnName.Trim) += dtValores.Rows(0)(dc.ColumnName.Trim)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    drNew = Me.dsReportTemp.Tables(iTabla - 1).NewRow()
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            drNew(dc.ColumnName.Trim) = IIf(Not IsDBNull(dtValores.Rows(0)(dc.ColumnName.Trim)), dtValores.Rows(0)(dc.ColumnName.Trim), 0)
                        Catch ex As Exception
                        End Try
                    Next
                    Me.dsReportTemp.Tables(iTabla - 1).Rows.Add(drNew)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies each value column of the first values row into the presentation row, turning DBNull
    ''' or NaN into 0, and writes value divided by the matching base value into the companion
    ''' column. For example a value of 250 over a base of 1000 stores 0.25; a base of 0, null or
    ''' non-numeric stores 0.
    ''' </summary>
    Private Sub addCurrentRowValues(ByVal drRow As DataRow, ByVal dtValores As DataTable, ByVal dtBase As DataTable)
        Dim dc As DataColumn
        Try
            If dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 AndAlso drRow IsNot Nothing Then
                For Each dc In dtValores.Columns
                    Try
                        ' CDbl on text that is not numeric throws, and the handler below then
                        ' writes 0 to both columns.
                        drRow(dc.ColumnName.Trim) = IIf(Not IsDBNull(dtValores.Rows(0)(dc.ColumnName.Trim)) AndAlso Not Double.IsNaN(CDbl(dtValores.Rows(0)(dc.ColumnName.Trim))), dtValores.Rows(0)(dc.ColumnName.Trim), 0)
                        If Not IsDBNull(dtValores.Rows(0)(dc.ColumnName.Trim)) AndAlso IsNumeric(dtValores.Rows(0)(dc.ColumnName.Trim)) AndAlso dtBase IsNot Nothing AndAlso dtBase.Rows.Count > 0 AndAlso Not IsDBNull(dtBase.Rows(0)(dc.ColumnName.Trim)) AndAlso IsNumeric(dtBase.Rows(0)(dc.ColumnName.Trim)) AndAlso CDbl(dtBase.Rows(0)(dc.ColumnName.Trim)) <> 0 Then
                            drRow(dc.ColumnName.Trim & "") = dtValores.Rows(0)(dc.ColumnName.Trim) / dtBase.Rows(0)(dc.ColumnName.Trim)
                        Else
                            drRow(dc.ColumnName.Trim & "") = 0
                        End If
                    Catch ex As Exception
                        drRow(dc.ColumnName.Trim) = 0
                        drRow(dc.ColumnName.Trim & "") = 0
                    End Try
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Expands a segment into presentation rows. When it has exactly one part per level it is a
    ''' single item: a stored variable or cached balance gives one row labeled with sCuenta.
    ''' Otherwise a grouped query on the workspace table returns one row per child, each shown,
    ''' summed into the accumulator and cached. A blank segment does nothing.
    ''' </summary>
    Private Sub AddDetailRows(ByVal sSegmento As String, ByVal sCuenta As String, ByVal sDepto As String, ByVal dtBase As DataTable)
        Dim drNiveles() As DataRow
        Dim dtSegmento As DataTable
        Dim arrSegmentos() As String
        Dim dtEstructura As DataTable
        Dim drNew As DataRow
        Dim sFiltro As String = String.Empty
        Dim i As Integer
        Dim sCampos As String
        Dim drDeptos() As DataRow
        Dim dc As DataColumn
        Dim sTipo As String = String.Empty
        sCampos = String.Empty
        Dim sAgrupacion As String
        Dim j As Integer
        Dim dtFila As DataTable
        Dim dtCopia As DataTable
        Dim sSQL As String = String.Empty
        Try
            If sSegmento.Trim <> String.Empty Then
                arrSegmentos = Split(Funciones.sqlEscape(sSegmento), "")
                dtSegmento = Me.dtStrucAcumulator.Clone()
                ' Filter forms here follow the workspace table's column types, not the
                ' presentation columns used in getAccountSegment.
                dtEstructura = Me.oWorkSpace.getTableStruct()
                drNiveles = Me.dtTableroDetalle.Select(String.Empty, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                ' More parts than levels adds nothing.
                If drNiveles.Length >= arrSegmentos.Length Then
                    ' Only a fully specified segment may use the variable or balance caches; a
                    ' partial one always queries.
                    If drNiveles.Length = arrSegmentos.Length Then
                        If Me.dsVariables.Tables(sSegmento) IsNot Nothing AndAlso Me.dsVariables.Tables(sSegmento).Rows.Count > 0 Then
                            dtSegmento.ImportRow(Me.dsVariables.Tables(sSegmento).Rows(0))
                            drNew = Me.dtConsolaPresDet.NewRow()
                            drNew(REPORTE_TAB_ENC.Field_Cta) = sCuenta
                            drNew(REPORTE_TAB_ENC.Field_CodLayOut) = sSegmento
                            drNew(REPORTE_TAB_ENC.Field_ListaGrupos) = sDepto
                            Me.addCurrentRowValues(drNew, dtSegmento, dtBase)
                            Me.dtConsolaPresDet.Rows.Add(drNew)
                            Exit Sub
                        End If
                        If Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto) IsNot Nothing AndAlso Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto).Rows.Count > 0 Then
                            dtSegmento.ImportRow(Me.dsSaldosCalculados.Tables(sSegmento & "" & sDepto).Rows(0))
                            drNew = Me.dtConsolaPresDet.NewRow()
                            drNew(REPORTE_TAB_ENC.Field_Cta) = sCuenta
                            drNew(REPORTE_TAB_ENC.Field_CodLayOut) = sSegmento
                            drNew(REPORTE_TAB_ENC.Field_ListaGrupos) = sDepto
                            Me.addCurrentRowValues(drNew, dtSegmento, dtBase)
                            Me.dtConsolaPresDet.Rows.Add(drNew)
                            Exit Sub
                        End If
                    End If
                    ' Conditions are joined only after the first; IIf picks the form without a
                    ' leading joiner while the filter is still empty.
                    For i = 0 To arrSegmentos.Length - 1
                        dc = dtEstructura.Columns(drNiveles(i)("").ToString.Trim)
                        sTipo = dc.DataType.ToString.Trim
                        If sTipo = "" Or sTipo = "" Then
                            sFiltro = sFiltro & IIf(sFiltro.Trim <> String.Empty, "" & drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim & "", drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim & "")
                        Else
                            sFiltro = sFiltro & IIf(sFiltro.Trim <> String.Empty, "" & drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim, drNiveles(i)("").ToString.Trim & "" & arrSegmentos(i).Trim)
                        End If
                    Next
                    If sDepto.Trim <> String.Empty Then
                        drDeptos = Me.dtTableroDetalle.Select(DashboardStruct.Field_levelDeptos)
                        If drDeptos.Length > 0 Then
                            dc = dtEstructura.Columns(drDeptos(0)("").ToString.Trim)
                            sTipo = dc.DataType.ToString.Trim
                            If sTipo = "" Or sTipo = "" Then
                                sFiltro = sFiltro & IIf(sFiltro.Trim <> String.Empty, "" & drDeptos(0)("").ToString.Trim & "" & Funciones.sqlEscape(sDepto.Trim) & "", drDeptos(0)("").ToString.Trim & "" & Funciones.sqlEscape(sDepto.Trim) & "")
                            Else
                                sFiltro = sFiltro & IIf(sFiltro.Trim <> String.Empty, "" & drDeptos(0)("").ToString.Trim & "" & Funciones.sqlEscape(sDepto.Trim), drDeptos(0)("").ToString.Trim & "" & Funciones.sqlEscape(sDepto.Trim))
                            End If
                        End If
                    End If
                    ' The select list starts from the deepest level's field or fields, so the
                    ' query returns one row per item at that level.
                    If drNiveles(drNiveles.Length - 1)("").ToString.Trim <> String.Empty Then
                        sCampos = sCampos & drNiveles(drNiveles.Length - 1)("").ToString.Trim & "" & drNiveles(drNiveles.Length - 1)("").ToString.Trim & ""
                    Else
                        sCampos = sCampos & drNiveles(drNiveles.Length - 1)("").ToString.Trim & ""
                    End If
                    sAgrupacion = String.Empty
                    ' All level columns in level order form the grouping list.
                    For j = 0 To drNiveles.Length - 1
                        sAgrupacion = sAgrupacion & IIf(sAgrupacion.Trim = String.Empty, drNiveles(j)("").ToString.Trim, "" & drNiveles(j)("").ToString.Trim)
                    Next
                    If sAgrupacion.Trim <> String.Empty Then
                        sCampos = sCampos & "" & sAgrupacion & ""
                    End If
                    ' Every accumulator column name is appended so each result row can be imported
                    ' into the accumulator schema.
                    For Each dc In dtSegmento.Columns
                        sCampos = sCampos & IIf(sCampos.Trim <> String.Empty, "" & dc.ColumnName, dc.ColumnName)
                    Next
                    ' The command combines the select list, the workspace table name and the
                    ' filter, and runs on the book connection.
                    sSQL = "" & sCampos & "" & Me.oWorkSpace.TableName & "" & sFiltro
                    dtSegmento = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If dtSegmento IsNot Nothing AndAlso dtSegmento.Rows.Count > 0 Then
                        For Each drDato As DataRow In dtSegmento.Rows
                            ' Each result row is moved into a one-row table with the accumulator
                            ' schema, the shape addCurrentRowValues and SumAccumulator expect.
                            dtFila = Me.dtStrucAcumulator.Clone()
                            dtFila.ImportRow(drDato)
                            drNew = Me.dtConsolaPresDet.NewRow()
                            drNew(REPORTE_TAB_ENC.Field_Cta) = drDato("").ToString.Trim
                            drNew(REPORTE_TAB_ENC.Field_CodLayOut) = drDato("").ToString.Trim
                            drNew(REPORTE_TAB_ENC.Field_ListaGrupos) = sDepto
                            Me.addCurrentRowValues(drNew, dtFila, dtBase)
                            Me.dtConsolaPresDet.Rows.Add(drNew)
                            ' Summing each child keeps the next total branch consistent with the
                            ' detail rows just shown.
                            Me.SumAccumulator(1, dtFila)
                            ' Each child is cached under its own code plus the department, unless
                            ' an entry already exists.
                            If Me.dsSaldosCalculados.Tables(drDato("").ToString.Trim & "" & sDepto) Is Nothing Then
                                dtCopia = dtFila.Copy()
                                dtCopia.TableName = drDato("").ToString.Trim & "" & sDepto
                                Me.dsSaldosCalculados.Tables.Add(dtCopia)
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Subtracts the first row of the values from row 0 of the accumulator. An empty accumulator is
    ''' seeded with the negated values, e.g. values of 30 give -30, and a later 10 then gives -40.
    ''' </summary>
    Private Sub SubtractAccumulator(ByVal iTabla As Integer, ByVal dtValores As DataTable)
        Dim dc As DataColumn
        Dim drNew As DataRow
        Try
            If dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 AndAlso Not Me.dsReportTemp.Tables.Count < iTabla Then
                If Me.dsReportTemp.Tables(iTabla - 1).Rows.Count > 0 Then
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            Me.dsReportTemp.Tables(iTabla - 1).Rows(0)(dc.ColumnName.Trim) -= dtValores.Rows(0)(dc.ColumnName.Trim)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    drNew = Me.dsReportTemp.Tables(iTabla - 1).NewRow()
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            drNew(dc.ColumnName.Trim) = dtValores.Rows(0)(dc.ColumnName.Trim) * -1
                        Catch ex As Exception
                        End Try
                    Next
                    Me.dsReportTemp.Tables(iTabla - 1).Rows.Add(drNew)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies row 0 of the accumulator by the values column by column. An empty accumulator is
    ''' seeded with zeros instead of the values, so products keep giving 0 until the accumulator is
    ''' cleared.
    ''' </summary>
    Private Sub MultiplyAccumulator(ByVal iTabla As Integer, ByVal dtValores As DataTable)
        Dim dc As DataColumn
        Dim drNew As DataRow
        Try
            If dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 AndAlso Not Me.dsReportTemp.Tables.Count < iTabla Then
                If Me.dsReportTemp.Tables(iTabla - 1).Rows.Count > 0 Then
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            Me.dsReportTemp.Tables(iTabla - 1).Rows(0)(dc.ColumnName.Trim) *= dtValores.Rows(0)(dc.ColumnName.Trim)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    drNew = Me.dsReportTemp.Tables(iTabla - 1).NewRow()
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            drNew(dc.ColumnName.Trim) = 0
                        Catch ex As Exception
                        End Try
                    Next
                    Me.dsReportTemp.Tables(iTabla - 1).Rows.Add(drNew)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Divides row 0 of the accumulator by the values column by column. An empty accumulator is
    ''' seeded with zeros. With Double columns a zero divisor yields Infinity or NaN instead of an
    ''' exception, and addCurrentRowValues shows NaN as 0.
    ''' </summary>
    Private Sub DivideAccumulator(ByVal iTabla As Integer, ByVal dtValores As DataTable)
        Dim dc As DataColumn
        Dim drNew As DataRow
        Try
            If dtValores IsNot Nothing AndAlso dtValores.Rows.Count > 0 AndAlso Not Me.dsReportTemp.Tables.Count < iTabla Then
                If Me.dsReportTemp.Tables(iTabla - 1).Rows.Count > 0 Then
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            Me.dsReportTemp.Tables(iTabla - 1).Rows(0)(dc.ColumnName.Trim) /= dtValores.Rows(0)(dc.ColumnName.Trim)
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    drNew = Me.dsReportTemp.Tables(iTabla - 1).NewRow()
                    For Each dc In Me.dsReportTemp.Tables(iTabla - 1).Columns
                        Try
                            drNew(dc.ColumnName.Trim) = 0
                        Catch ex As Exception
                        End Try
                    Next
                    Me.dsReportTemp.Tables(iTabla - 1).Rows.Add(drNew)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the rows but keeps the columns, so the next arithmetic call seeds a new row; an
    ''' index past the table count is ignored.
    ''' </summary>
    Private Sub ClearAccumulator(ByVal iTabla As Integer)
        Try
            If iTabla <= Me.dsReportTemp.Tables.Count AndAlso Me.dsReportTemp.Tables(iTabla - 1) IsNot Nothing Then
                Me.dsReportTemp.Tables(iTabla - 1).Clear()
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name.Trim & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies this dashboard under a new name. The user first chooses whether to keep the current
    ''' configuration table; otherwise a random suffix proposes a new configuration name. After
    ''' confirmation a batch returns the new id, a procedure named SPBASENAME plus that id is
    ''' generated from this dashboard's levels, and a follow-up command must affect exactly one row.
    ''' </summary>
    Public Sub SaveaCopy()
        Dim sSQL As String
        Dim sArchivoConfig As String = String.Empty
        Dim frmCopia As frmCopiarTablero = Nothing
        Dim dtResultado As DataTable
        Dim bMismoArchivo As Boolean
        Dim iNuevoId As Integer
        Dim iResultado As Integer
        Dim i As Integer
        Dim iAleatorio As Integer
        Dim sNombre As String = String.Empty
        iNuevoId = 0
        bMismoArchivo = False
        Try
            frmCopia = New frmCopiarTablero()
            If MessageBox.Show("", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                bMismoArchivo = True
            End If
            If Not bMismoArchivo Then
                ' Seeded with the current millisecond, a value from 0 to 999.
                Dim rnd As New System.Random(Now.Millisecond)
                For i = 1 To 3
                    ' Three digits are appended by text concatenation; leading zeros vanish. For
                    ' example digits 0, 4, 7 give 00 as 0, then 04 as 4, then 47, so the suffix
                    ' ranges from 0 to 999.
                    iAleatorio = CInt(CStr(iAleatorio) & CStr(rnd.Next(0, 10)))
                Next
            End If
            ' The proposed configuration name is cut to 19 characters and the dashboard name to
            ' 49; when reusing the configuration it is shown read-only.
            frmCopia.txtArchivoConfiguracion.Text = CStr(IIf(Not bMismoArchivo, ModFunciones.sqlEscape(Mid("" & Me.sIDCOL & iAleatorio, 1, 19)), ModFunciones.sqlEscape(Mid(Me.sARCHIVOCONFIGURACION, 1, 19))))
            frmCopia.txtArchivoConfiguracion.ReadOnly = bMismoArchivo
            frmCopia.txtNombreTablero.Text = ModFunciones.sqlEscape(Mid(Me.sNOMBRE & "_" & iAleatorio, 1, 49))
            frmCopia.ShowDialog()
            ' Proceeds only when the form reports SELECCIONOK; otherwise the form is disposed with
            ' nothing written.
            If frmCopia.SELECCIONOK Then
                sArchivoConfig = ModFunciones.sqlEscape(frmCopia.txtArchivoConfiguracion.Text.Trim)
                sNombre = ModFunciones.sqlEscape(frmCopia.txtNombreTablero.Text.Trim)
                sSQL = "" & sNombre & "" & sArchivoConfig & "" & Me.IDTABLERO & "" & Me.IDTABLERO & ""
                ' An extra clause is appended only when a new configuration is chosen and its name
                ' differs from the current one ignoring case.
                sSQL = sSQL & IIf(Not bMismoArchivo AndAlso sArchivoConfig.Trim.ToUpper <> Me.sARCHIVOCONFIGURACION.Trim.ToUpper, "" & sArchivoConfig & "" & Me.sARCHIVOCONFIGURACION & "", String.Empty)
                sSQL &= ""
                sSQL &= ""
                sSQL = sSQL & "" & sArchivoConfig & "" & sArchivoConfig & "" & sArchivoConfig & "" & sArchivoConfig & ""
                sSQL &= ""
                dtResultado = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                ' The new id must be present, non-null and greater than 0; anything else shows a
                ' message and stops.
                If dtResultado IsNot Nothing AndAlso dtResultado.Rows.Count > 0 AndAlso dtResultado.Columns.Contains("") AndAlso Not IsDBNull(dtResultado.Rows(0)("")) AndAlso dtResultado.Rows(0)("") > 0 Then
                    iNuevoId = CInt(dtResultado.Rows(0)(""))
                    ' The procedure for the copy uses this instance's levels, department and data
                    ' rows and workspace table with the copy's configuration name, so the level
                    ' rows must have been loaded.
                    iResultado = CreateDashBoardBaseSP(getTablaNiveles(), getTablaDeptos(), getTablaDatos(), Me.oWorkSpace.TableName, sArchivoConfig, SPBASENAME() & iNuevoId)
                    If iResultado = 0 Then
                        sSQL = "" & SPBASENAME() & iNuevoId & "" & iNuevoId & ""
                        iResultado = SqlHelper.ExecuteNonQuery(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                        If Not iResultado = 1 Then
                            MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            ' Exit Sub inside the Try still runs Finally, which disposes the form.
                            Exit Sub
                        End If
                    Else
                        MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    MessageBox.Show("")
                Else
                    MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
            frmCopia.Dispose()
            ' Setting the reference to Nothing keeps Finally from disposing the form a second
            ' time.
            frmCopia = Nothing
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If frmCopia IsNot Nothing Then frmCopia.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Runs a stored procedure by name with no parameters and returns its first result set. On
    ''' failure it shows the message and returns Nothing. Finally closes and disposes the
    ''' connection, command and adapter on both paths.
    ''' </summary>
    Public Shared Function GetTablefromStoredProcedure(ByVal StoredProcedure As String) As DataTable
        Dim cmd As SqlCommand
        Dim conn As SqlConnection = Nothing
        cmd = Nothing
        Dim da As SqlDataAdapter = Nothing
        Dim dt As DataTable = New DataTable()
        Dim dtResp As DataTable = Nothing
        Try
            conn = New SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            conn.Open()
            cmd = New SqlCommand()
            cmd.Connection = conn
            ' Allows the procedure up to 999 seconds.
            cmd.CommandTimeout = 999
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = StoredProcedure
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MessageBox.Show("" & ex.Message)
        Finally
            If conn IsNot Nothing Then conn.Close()
            If cmd IsNot Nothing Then cmd.Dispose()
            If da IsNot Nothing Then da.Dispose()
            dt.Dispose()
            If conn IsNot Nothing Then conn.Dispose()
        End Try
        Return dtResp
    End Function

    ''' <summary>
    ''' Runs one fixed query on the book connection; on failure the message is shown and Nothing is
    ''' returned.
    ''' </summary>
    Public Shared Function getAllTablerosandFolders() As DataTable
        Dim dtTableros As DataTable
        Dim dtResp As DataTable = Nothing
        Try
            dtTableros = SqlHelper.ExecuteDatatable("", [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Return dtTableros
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function

    ''' <summary>
    ''' Generates and executes the text of a report procedure. Column lists come from the data rows,
    ''' a filter from the first department row and one grouped insert per level depth from the level
    ''' rows. It returns 0 once the text has executed and -1 when an input table is missing, no data
    ''' or level rows exist, or an error occurs.
    ''' </summary>
    Public Shared Function CreateDashBoardBaseSP(ByVal dtNiveles As DataTable, ByVal dtDepartamento As DataTable, ByVal dtDatos As DataTable, ByVal WSTable As String, ByVal ConfigTable As String, ByVal SPName As String) As Integer
        Dim sSQL As String
        Dim i As Integer
        Dim drRows() As DataRow
        Dim sCampos As String = String.Empty
        Dim sSumas As String = String.Empty
        Dim sSelectSumas As String = String.Empty
        Dim sFiltroDetalle As String = String.Empty
        Dim sFiltroAcumulado As String = String.Empty
        Dim sSelectAcumulado As String = String.Empty
        Dim sSelectDetalle As String = String.Empty
        Dim sNiveles As String = String.Empty
        Dim sInsertAcumulado As String = String.Empty
        Dim sInsertDetalle As String = String.Empty
        Dim sExiste As String
        Dim oExiste As Object
        Dim sCreate As String
        ' Assigning to the function name sets the default result, so every Exit Function returns
        ' -1.
        CreateDashBoardBaseSP = -1
        Try
            If dtNiveles IsNot Nothing AndAlso dtDepartamento IsNot Nothing AndAlso dtDatos IsNot Nothing Then
                drRows = dtDatos.Select(String.Empty, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                If drRows.Length > 0 Then
                    For Each dr As DataRow In drRows
                        ' Three parallel lists grow in level order; IIf chooses the form without a
                        ' separator for the first item.
                        sCampos = sCampos & IIf(sCampos.Trim = String.Empty, "" & dr("").ToString.Trim & "", "" & dr("").ToString.Trim & "")
                        sSumas = sSumas & IIf(sSumas.Trim = String.Empty, "" & dr("").ToString.Trim & "", "" & dr("").ToString.Trim & "")
                        sSelectSumas = sSelectSumas & IIf(sSelectSumas.Trim = String.Empty, "" & dr("").ToString.Trim & "", "" & dr("").ToString.Trim & "")
                    Next
                Else
                    MessageBox.Show("")
                    Exit Function
                End If
                ' Only the first department row is used. With none, both filters stay empty and
                ' the simpler insert form below is used.
                drRows = dtDepartamento.Select(String.Empty, String.Empty, DataViewRowState.CurrentRows)
                If drRows.Length > 0 Then
                    sFiltroDetalle = sFiltroDetalle & "" & drRows(0)("").ToString.Trim & ""
                    sFiltroAcumulado = sFiltroAcumulado & "" & drRows(0)("").ToString.Trim & ""
                End If
                drRows = dtNiveles.Select(String.Empty, DashboardStruct.Field_level, DataViewRowState.CurrentRows)
                If drRows.Length > 0 Then
                    sSelectAcumulado = "" & sSumas & "" & sSelectSumas & "" & WSTable & ""
                    sSelectDetalle = "" & sSumas & "" & sSelectSumas & "" & WSTable & ""
                    For i = 0 To drRows.Length - 1
                        ' The level list grows each pass, so statement i covers levels 1 to i + 1.
                        ' For example three levels give depth 1, 2 and 3 statements with lists of
                        ' one, two and three columns.
                        sNiveles = sNiveles & IIf(i = 0, "" & drRows(i)("").ToString.Trim & "" & CStr(i + 1), "" & drRows(i)("").ToString.Trim & "" & CStr(i + 1))
                        ' With a department filter each depth gets an unfiltered and a filtered
                        ' select; without one it gets a single select.
                        If sFiltroDetalle <> String.Empty Then
                            sInsertAcumulado = sInsertAcumulado & "" & CStr(i + 1) & ""
                            sInsertAcumulado &= ""
                            sInsertAcumulado &= ""
                            sInsertAcumulado = sInsertAcumulado & sSelectAcumulado & sNiveles & ""
                            sInsertAcumulado &= ""
                            sInsertAcumulado = sInsertAcumulado & sSelectAcumulado & sNiveles & sFiltroAcumulado & ""
                            sInsertAcumulado &= ""
                            sInsertAcumulado &= ""
                            sInsertDetalle = sInsertDetalle & "" & CStr(i + 1) & ""
                            sInsertDetalle &= ""
                            sInsertDetalle &= ""
                            sInsertDetalle = sInsertDetalle & sSelectDetalle & sNiveles & ""
                            sInsertDetalle &= ""
                            sInsertDetalle = sInsertDetalle & sSelectDetalle & sNiveles & sFiltroDetalle & ""
                            sInsertDetalle &= ""
                            sInsertDetalle &= ""
                        Else
                            sInsertAcumulado = sInsertAcumulado & "" & CStr(i + 1) & ""
                            sInsertAcumulado = sInsertAcumulado & sSelectAcumulado & sNiveles & ""
                            sInsertAcumulado &= ""
                            sInsertDetalle = sInsertDetalle & "" & CStr(i + 1) & ""
                            sInsertDetalle = sInsertDetalle & sSelectDetalle & sNiveles & ""
                            sInsertDetalle &= ""
                        End If
                    Next
                Else
                    MessageBox.Show("", MsgTitleInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If
                sExiste = "" & SPName & ""
                sExiste &= ""
                ' The existence query must return exactly 1 for the first header form; any other
                ' result, including Nothing, selects the second.
                oExiste = SqlHelper.ExecuteScalar(sExiste, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If oExiste IsNot Nothing AndAlso IsNumeric(oExiste) AndAlso oExiste = 1 Then
                    sCreate = String.Format("", SPName, "")
                Else
                    sCreate = "" & SPName & ""
                End If
                ' Fixed text is assembled around the pieces built above in this order: the header,
                ' the column list, the configuration table name, the detail inserts, then the
                ' accumulated inserts. The current time from Now is written into the text.
                sSQL = ""
                sSQL = sSQL & "" & Now & ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= sCreate
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= sCampos
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL = sSQL & "" & ConfigTable & ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= sInsertDetalle
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= sInsertAcumulado
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                sSQL &= ""
                ' The execution result is not checked; only an exception prevents the 0 return.
                SqlHelper.ExecuteNonQuery(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return 0
            End If
            MessageBox.Show("", MsgTitleInfo, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Fixed prefix that SaveaCopy joins with a new dashboard id to name its procedure.
    ''' </summary>
    Public Shared Function SPBASENAME() As String
        Return ""
    End Function

    ''' <summary>
    ''' Starts the recursive export with an empty visited list; New Integer(-1) {} is a zero-length
    ''' array.
    ''' </summary>
    Public Shared Function generateExcelFile(ByVal idTablero As Integer) As Boolean
        Dim bResp As Boolean
        Dim arrTableros As Integer() = New Integer(-1) {}
        bResp = generateExcel(idTablero, arrTableros)
        Return bResp
    End Function

    ''' <summary>
    ''' Builds one dashboard's presentation from scratch, drops the four helper text columns,
    ''' renames the label column and saves the table in a per-user folder under the startup path.
    ''' The id is recorded in the ByRef list shared through the recursion, so dashboards depending
    ''' on the same configuration are exported once each and cycles end. It returns True after the
    ''' first save succeeds, otherwise False.
    ''' </summary>
    Private Shared Function generateExcel(ByVal idTablero As Integer, ByRef arrTableros As Integer()) As Boolean
        Dim dtPresentacion As DataTable
        Dim oTablero As CLS_TABLEROCONTROL
        Dim sRuta As String
        Dim dtPrompts As DataTable
        Dim drPrompt As DataRow
        Dim i As Integer
        Dim dtDependientes As DataTable
        Dim bExiste As Boolean = False
        Dim sSQL As String
        Try
            oTablero = New CLS_TABLEROCONTROL(idTablero, True)
            dtPresentacion = oTablero.getDashBoardPresentation()
            If dtPresentacion IsNot Nothing Then
                If dtPresentacion.Columns.Contains(REPORTE_TAB_ENC.Field_Cta) Then
                    dtPresentacion.Columns(REPORTE_TAB_ENC.Field_Cta).ColumnName = ""
                End If
                If dtPresentacion.Columns.Contains(REPORTE_TAB_ENC.Field_CodLayOut) Then
                    dtPresentacion.Columns.Remove(dtPresentacion.Columns(REPORTE_TAB_ENC.Field_CodLayOut))
                End If
                If dtPresentacion.Columns.Contains(REPORTE_TAB_ENC.Field_ListaGrupos) Then
                    dtPresentacion.Columns.Remove(dtPresentacion.Columns(REPORTE_TAB_ENC.Field_ListaGrupos))
                End If
                If dtPresentacion.Columns.Contains(REPORTE_TAB_ENC.Field_descripL2) Then
                    dtPresentacion.Columns.Remove(dtPresentacion.Columns(REPORTE_TAB_ENC.Field_descripL2))
                End If
                If dtPresentacion.Columns.Contains(REPORTE_TAB_ENC.Field_Lay_Out) Then
                    dtPresentacion.Columns.Remove(dtPresentacion.Columns(REPORTE_TAB_ENC.Field_Lay_Out))
                End If
                ' The folder is created when it does not exist, so the first export for a user
                ' works.
                sRuta = Funciones.mod_path_(Application.StartupPath & "" & [GLOBAL].gUsuario.Login & "")
                If Not Directory.Exists(sRuta) Then
                    Directory.CreateDirectory(sRuta)
                End If
                If LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtPresentacion, sRuta & oTablero.Id & "_" & oTablero.NOMBRE) >= 0 Then
                    ' ReDim Preserve grows the array by one; for example an empty array becomes
                    ' length 1 and the id goes into slot 0.
                    ReDim Preserve arrTableros(arrTableros.Length)
                    arrTableros(arrTableros.Length - 1) = idTablero
                    If oTablero.WorkSpace.objSessWS.ActualPrompts IsNot Nothing AndAlso oTablero.WorkSpace.objSessWS.ActualPrompts.Trim <> String.Empty Then
                        ' The prompt copy puts three info lines into column 0, the label column
                        ' added first in CreateConsolaPresentation, above all presentation rows.
                        dtPrompts = dtPresentacion.Clone()
                        drPrompt = dtPrompts.NewRow()
                        drPrompt(0) = "" & oTablero.WorkSpace.objSessWS.AditionalInfo1
                        dtPrompts.Rows.Add(drPrompt)
                        drPrompt = dtPrompts.NewRow()
                        drPrompt(0) = "" & oTablero.WorkSpace.objSessWS.AditionalInfo2
                        dtPrompts.Rows.Add(drPrompt)
                        drPrompt = dtPrompts.NewRow()
                        drPrompt(0) = "" & oTablero.WorkSpace.objSessWS.AditionalInfo3
                        dtPrompts.Rows.Add(drPrompt)
                        For Each drFila As DataRow In dtPresentacion.Rows
                            dtPrompts.ImportRow(drFila)
                        Next
                        ' The second file name starts with the first four characters of the
                        ' current prompts.
                        LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.Save2ExcelFile(dtPrompts, sRuta & Mid(oTablero.WorkSpace.objSessWS.ActualPrompts, 1, 4).Trim & "_" & oTablero.Id & "_" & oTablero.NOMBRE)
                    End If
                    sSQL = "" & Funciones.sqlEscape(oTablero.ARCHIVOCONFIGURACION.Trim) & ""
                    dtDependientes = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If dtDependientes IsNot Nothing AndAlso dtDependientes.Rows.Count > 0 Then
                        For Each drDependiente As DataRow In dtDependientes.Rows
                            bExiste = False
                            For i = 0 To arrTableros.Length - 1
                                ' Each dependent id is compared against every id already exported.
                                If arrTableros(i) = drDependiente(ECBENCXUSUARIO.FIELD_IDTABLERO) Then
                                    bExiste = True
                                End If
                            Next
                            If Not bExiste Then
                                ' Results of dependent exports do not change this call's return
                                ' value.
                                CLS_TABLEROCONTROL.generateExcel(CInt(drDependiente(ECBENCXUSUARIO.FIELD_IDTABLERO)), arrTableros)
                            End If
                        Next
                    End If
                    Return True
                End If
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' True when the count query returns 0, so the name is free. A failure shows a message and
    ''' returns the Boolean default, False.
    ''' </summary>
    Public Shared Function validateDashBoardName(ByVal DashBoardName As String) As Boolean
        Dim sSQL As String
        Dim iTotal As Integer
        Try
            sSQL = "" & Funciones.sqlEscape(DashBoardName.Trim) & ""
            iTotal = CInt(SqlHelper.ExecuteScalar(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK))
            If iTotal <> 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Same rule for configuration names: the escaped name appears three times in the query,
    ''' trimmed only the first time, and any non-zero count means it is taken.
    ''' </summary>
    Public Shared Function validateDashBoardConfigFileName(ByVal DashBoardConfigFileName As String) As Boolean
        Dim sSQL As String
        Dim iTotal As Integer
        Try
            sSQL = "" & Funciones.sqlEscape(DashBoardConfigFileName.Trim) & "" & Funciones.sqlEscape(DashBoardConfigFileName) & "" & Funciones.sqlEscape(DashBoardConfigFileName) & ""
            iTotal = CInt(SqlHelper.ExecuteScalar(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK))
            If iTotal <> 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows the query finds for the escaped, trimmed configuration name, or Nothing
    ''' after showing an error.
    ''' </summary>
    Public Shared Function FindbyConfigFile(ByVal ConfigFile As String) As DataTable
        Dim sSQL As String
        Dim dtResp As DataTable = Nothing
        Try
            sSQL = "" & Funciones.sqlEscape(ConfigFile.Trim) & ""
            dtResp = SqlHelper.ExecuteDatatable(sSQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show("" & ex.TargetSite.Name & ":" & ex.Message, CATbErrortitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtResp
    End Function
End Class
End Namespace
