Imports LORVAVEX.EVRERA, LORVAVEX.EVRERA.BusinessLayer
Imports System.IO, LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA.DataAccess, LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports System.Windows.Forms
Namespace eBook.BusinessLayer
''' <summary>
''' Wraps one loaded configuration record and turns it into a flat presentation table. It splits the
''' record's column configurations into level, department, data and formula columns. Then it walks
''' the record's ordered operation list, keeping a single-row running total in _acumulator. Rows are
''' written into _res as each operation prints. GetInitialPresentation must run before
''' GetDrillDownTable, because the drill-down clones the schemas of _res and _acumulator.
''' </summary>
Public Class CLS_DashBoard
    ''' <summary>
    ''' Loaded from the record's Estatus code in LoadByEF20 ("A" gives Active, "C" gives Deleted)
    ''' and written back with the same codes by FindBy.
    ''' </summary>
    Public Enum eStatus
        Active
        Deleted
    End Enum
    ''' <summary>
    ''' Loaded from the record's ForRep20 code in LoadByEF20 ("M" gives Menu, "D" gives DashBoard)
    ''' and written back the same way by FindBy.
    ''' </summary>
    Public Enum eMenuType
        Menu
        DashBoard
    End Enum

    ''' <summary>
    ''' Leaves ConfigurationRecord as Nothing, so ColumnsConfiguration stays Nothing and
    ''' GetInitialPresentation returns Nothing; FindBy also builds one of these as its baseline of
    ''' default property values.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Builds the record from an Id and loads it; whatever the CLS_EFCONF20 constructor does with
    ''' an Id that has no match is decided there, not here.
    ''' </summary>
    Public Sub New(Id As Integer)
        LoadByEF20(New CLS_EFCONF20(Id))
    End Sub

    ''' <summary>
    ''' A Nothing argument is ignored by LoadByEF20, so the instance keeps its defaults, exactly
    ''' like the parameterless constructor.
    ''' </summary>
    Public Sub New(DashBoard As CLS_EFCONF20)
        LoadByEF20(DashBoard)
    End Sub


    Public Property Id() As Integer

    Public Property Name() As String = String.Empty
    ''' <summary>
    ''' Unlike the other text properties it has no initializer, so it stays Nothing until LoadByEF20
    ''' assigns it.
    ''' </summary>
    Public Property Prompt() As String


    Public Property ConfigurationTable() As String = String.Empty
    Public Property ParentId() As Integer
    Public Property Status() As eStatus
    Public Property MenuType() As eMenuType

    ''' <summary>
    ''' The value lives in CVELBLOQ20_ and, when a record is loaded, is pushed into the record's
    ''' Cvebloq20 too, so a later change follows the record. The cached WorkSpace object is not
    ''' rebuilt when this id changes.
    ''' </summary>
    Public Property WorkSpaceId() As Integer
        Get
            Return CVELBLOQ20_
        End Get
        Set(value As Integer)
            CVELBLOQ20_ = value
            If Not Me.ConfigurationRecord Is Nothing Then
                Me.ConfigurationRecord.Cvebloq20 = value
            End If
        End Set
    End Property
    Public Property ExcelPath() As String = String.Empty
    Public Property FormattedXlsFullPath() As String = String.Empty
    Public Property CrystalReport() As String = String.Empty
    Public Property maximoDetalleCaroneERP() As Boolean = False
    Public Property idReportCaroneERP() As Integer = 0

    ''' <summary>
    ''' Read by DownloadFormattedExcelFile to decide whether a stored attachment takes priority over
    ''' FormattedXlsFullPath.
    ''' </summary>
    Public Property FormattedXlsIsPublished() As Boolean


    Public Property StoredProcedureName() As String = String.Empty


    ''' <summary>
    ''' GetDrillDownTable looks up a document id only when this is greater than zero.
    ''' </summary>
    Public Property DetailsBookId() As Integer


    Public Property DetailViewId() As Integer


    ''' <summary>
    ''' Matched case-insensitively against the workspace table schema in GetDrillDownTable; if it is
    ''' not found there, the drill-down at full depth returns Nothing.
    ''' </summary>
    Public Property DocumentIdColumnName As String = String.Empty


    Public Property AllowZeros As Boolean


    ''' <summary>
    ''' Lazily queried once, filtered by DashBoardId = Id, and only when a record has been loaded;
    ''' the result is cached in _configuraciones. Assigning a new list does not reset the Level,
    ''' Department, Data and Formula lists, which cache their own copies on first read.
    ''' </summary>
    Public Property ColumnsConfiguration As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _configuraciones Is Nothing AndAlso Not Me.ConfigurationRecord Is Nothing Then
                Dim filter As New CLS_DashBoard_ColumnConfiguration
                filter.DashBoardId = Id
                _configuraciones = CLS_DashBoard_ColumnConfiguration.FindBy(filter)
            End If
            Return _configuraciones
        End Get
        Set(value As List(Of CLS_DashBoard_ColumnConfiguration))
            _configuraciones = value
        End Set
    End Property


    ''' <summary>
    ''' Keeps the level columns in the same order as ColumnsConfiguration. That order matters:
    ''' SumTablestoAccumulator_IF and GetDrillDownTable pair the n-th comma-separated level value
    ''' with the n-th entry here. Returns Nothing when ColumnsConfiguration is Nothing.
    ''' </summary>
    Public ReadOnly Property LevelColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _lc Is Nothing Then
                If Not Me.ColumnsConfiguration Is Nothing Then
                    _lc = New List(Of CLS_DashBoard_ColumnConfiguration)
                    For Each c As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If Not c Is Nothing AndAlso c.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Level Then
                            _lc.Add(c)
                        End If
                    Next
                End If
            End If
            Return _lc
        End Get
    End Property

    ''' <summary>
    ''' Only the first entry of this list is ever used to build a department condition in the
    ''' queries of this class.
    ''' </summary>
    Public ReadOnly Property DepartmentColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _dc Is Nothing Then
                If Not Me.ColumnsConfiguration Is Nothing Then
                    _dc = New List(Of CLS_DashBoard_ColumnConfiguration)
                    For Each c As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If Not c Is Nothing AndAlso c.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Department Then
                            _dc.Add(c)
                        End If
                    Next
                End If
            End If
            Return _dc
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other filtered lists, an empty ColumnsConfiguration yields Nothing here rather
    ''' than an empty list. Each entry becomes a Double column in _acumulator and a value plus "%"
    ''' pair in _res.
    ''' </summary>
    Public ReadOnly Property DataColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _datac Is Nothing Then
                If Not Me.ColumnsConfiguration Is Nothing AndAlso Me.ColumnsConfiguration.Count > 0 Then
                    _datac = New List(Of CLS_DashBoard_ColumnConfiguration)
                    For Each c As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If Not c Is Nothing AndAlso c.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Data Then
                            _datac.Add(c)
                        End If
                    Next
                End If
            End If
            Return _datac
        End Get
    End Property
    ''' <summary>
    ''' Each entry's DescriptionColumn is used as a DataColumn expression in ConfigureDataTable_, so
    ''' the formulas are computed by the DataTable itself.
    ''' </summary>
    Public ReadOnly Property FormulaColumns As List(Of CLS_DashBoard_ColumnConfiguration)
        Get
            If _formulac Is Nothing Then
                If Not Me.ColumnsConfiguration Is Nothing Then
                    _formulac = New List(Of CLS_DashBoard_ColumnConfiguration)
                    For Each c As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If Not c Is Nothing AndAlso c.ColumnType = CLS_DashBoard_ColumnConfiguration.eConfigurationType.Formula Then
                            _formulac.Add(c)
                        End If
                    Next
                End If
            End If
            Return _formulac
        End Get
    End Property

    ''' <summary>
    ''' Built lazily only when WorkSpaceId is positive; otherwise Nothing. SumTablestoAccumulator_IF
    ''' and GetDrillDownTable read WorkSpace.TableName, so they need a positive id or an assigned
    ''' WorkSpace.
    ''' </summary>
    Public Property WorkSpace() As CLS_WorkSpace
        Get
            If _WorkSpace Is Nothing AndAlso Me.WorkSpaceId > 0 Then
                _WorkSpace = New CLS_WorkSpace(Me.WorkSpaceId)

            End If
            Return _WorkSpace
        End Get
        Set(value As CLS_WorkSpace)
            _WorkSpace = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the running-total table; ConfigureDataTable_ replaces it with a new instance on
    ''' every GetInitialPresentation call, so references held by callers go stale.
    ''' </summary>
    Public Property Acumulator() As DataTable
        Get
            Return _acumulator
        End Get
        Set(value As DataTable)
            _acumulator = value
        End Set
    End Property
#Region "Private Properties"
    ''' <summary>
    ''' Set only by LoadByEF20; its presence gates ColumnsConfiguration and GetInitialPresentation.
    ''' </summary>
    Private ConfigurationRecord As CLS_EFCONF20
    ''' <summary>
    ''' Ordered operation list loaded by GetInitialPresentation; PopulateResultTable processes it
    ''' strictly in this order.
    ''' </summary>
    Private _levelOpConfig As List(Of CLS_DashBoardOperationConfig)
    ''' <summary>
    ''' Result table rebuilt by ConfigureDataTable_ and filled by PopulateResultTable;
    ''' GetInitialPresentation returns this same instance and GetDrillDownTable clones its schema.
    ''' </summary>
    Private _res As DataTable
    Private CVELBLOQ20_ As Integer
    Private _configuraciones As List(Of CLS_DashBoard_ColumnConfiguration)
    Private _lc, _dc, _datac, _formulac As List(Of CLS_DashBoard_ColumnConfiguration)
    Private _WorkSpace As CLS_WorkSpace
    ''' <summary>
    ''' Holds at most one row of running totals, one Double column per data column; an empty table
    ''' means no total has been started since the last clear.
    ''' </summary>
    Private _acumulator As DataTable
#End Region
#Region "Private Methods"

    ''' <summary>
    ''' Copies every mapped field from the record. ConfigurationRecord is assigned first so that the
    ''' WorkSpaceId setter writes through to it. An unknown ForRep20 or Estatus code leaves MenuType
    ''' or Status at its current value (Menu and Active on a new instance).
    ''' </summary>
    Private Sub LoadByEF20(EF20 As CLS_EFCONF20)
        Try

            If (EF20 IsNot Nothing) Then
                Me.ConfigurationRecord = EF20
                With DirectCast(Me, CLS_DashBoard)
                    .AllowZeros = EF20.AllowZeros
                    .ConfigurationTable = EF20.NomRep20
                    .DetailsBookId = EF20.BloqDet20
                    .DetailViewId = EF20.VistaDet20
                    .DocumentIdColumnName = EF20.ColNumDoc20
                    .ExcelPath = EF20.RutaXls20
                    .FormattedXlsFullPath = EF20.XlsFormateado20
                    .FormattedXlsIsPublished = EF20.AttachFormateado20

                    .Id = EF20.Id
                    Select Case EF20.ForRep20.Trim.ToUpper
                        Case "M"
                            .MenuType = CLS_DashBoard.eMenuType.Menu
                        Case "D"
                            .MenuType = CLS_DashBoard.eMenuType.DashBoard
                    End Select

                    .Name = EF20.Nombre20
                    .ParentId = EF20.Menu20

                    ' Comparison is trimmed and upper-cased, so " a" is treated as "A".
                    Select Case EF20.Estatus.Trim.ToUpper
                        Case "A"
                            .Status = CLS_DashBoard.eStatus.Active
                        Case "C"
                            .Status = CLS_DashBoard.eStatus.Deleted
                    End Select
                    .StoredProcedureName = EF20.Procedure20
                    .WorkSpaceId = EF20.Cvebloq20
                    Me.Prompt = EF20.Prompt20
                    .CrystalReport = EF20.crystalReports
                    .maximoDetalleCaroneERP = EF20.maximoDetalleCaroneERP
                    .idReportCaroneERP = EF20.idReportCaroneERP
                End With

            End If


        Catch ex As Exception
            ' Only the message text survives the rewrap, and the new exception has no inner
            ' exception; callers see a single "LoadByEF20:" prefix.
            Dim smsg As String = "LoadByEF20:" & ex.Message
            Console.WriteLine(smsg)
            Throw New Exception(smsg)
        End Try
    End Sub
#End Region
    ''' <summary>
    '''  Regresa la tabla con los datos de la presentacion
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInitialPresentation() As DataTable
        ' Returns Nothing when no record is loaded. Otherwise it loads the operations, builds
        ' fresh _res and _acumulator schemas, and fetches the per-level sums. It then fills _res
        ' and returns it.
        GetInitialPresentation = Nothing
        Dim ch As String
        Try
            If Not Me.ConfigurationRecord Is Nothing Then
                Me._levelOpConfig = Me.ConfigurationRecord.GetOperationConfig
                ' Must run before PopulateResultTable, because it recreates _res and _acumulator;
                ' it also starts a new empty running total, discarding any from a previous call.
                Me.ConfigureDataTable_()
                Dim ag As List(Of CLS_CONF_NIVEL) = Nothing
                ' Every non-null column configuration is converted and passed on; when there are
                ' no configurations, Nothing is passed instead of an empty list.
                If Not ColumnsConfiguration Is Nothing AndAlso ColumnsConfiguration.Count > 0 Then
                    ag = New List(Of CLS_CONF_NIVEL)
                    For Each cd As CLS_DashBoard_ColumnConfiguration In ColumnsConfiguration
                        If Not cd Is Nothing Then
                            ag.Add(cd.Convert2DataObject)
                        End If
                    Next
                End If
                Dim dst As DataTable = Me.ConfigurationRecord.LoadSummatoriesFromStoredProcedure(ag)
                ' The summatories table is later copied column by column into rows that use the
                ' accumulator schema; dropping Anexo here means the Anexo text in the result comes
                ' only from each operation's own Anexo value.
                If dst.Columns.Contains("Anexo") Then
                    dst.Columns.Remove("Anexo")
                End If
                PopulateResultTable(dst)
                Return _res
            End If
        Catch ex As Exception
            ch = "GetInitialPresentation" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Function


    ''' <summary>
    ''' Builds nine fixed text columns, then for each data column a Double value column and a Double
    ''' "%" column in _res, and the same-named Double column in _acumulator. For example, data
    ''' columns Ventas and Costo give _res Ventas, Ventas%, Costo and Costo%, while _acumulator gets
    ''' Ventas and Costo.
    ''' </summary>
    Private Sub ConfigureDataTable_()
        Dim Column As DataColumn
        Dim colupdate As CLS_DashBoard_ColumnConfiguration
        Dim ch As String
        Try
            _res = New DataTable("DashBoardPresentation")
            With _res
                .Columns.Add("Encabezado", GetType(String)) 'El encabezado del reporte, es el concatenado de los niveles maschadores
                .Columns.Add("NombreNivelDetail", GetType(String))
                .Columns.Add("Departamento", GetType(String))
                .Columns.Add("Anexo", GetType(String))
                .Columns.Add("Nr", GetType(String))
                .Columns.Add("CampoCrystal1", GetType(String))
                .Columns.Add("CampoCrystal2", GetType(String))
                .Columns.Add("CampoCrystal3", GetType(String))
                .Columns.Add("cuentaContable", GetType(String))

            End With


            ' A new instance each call, so totals never carry over between presentations.
            _acumulator = New DataTable("Acumulator")


            If Not DataColumns Is Nothing AndAlso DataColumns.Count > 0 Then

                For Each colupdate In Me.DataColumns
                    If Not colupdate Is Nothing Then
                        _res.Columns.Add(New DataColumn(colupdate.ColumnName, GetType(Double)))
                        _res.Columns.Add(New DataColumn(colupdate.ColumnName + "%", GetType(Double)))
                        _acumulator.Columns.Add(New DataColumn(colupdate.ColumnName, GetType(Double)))
                    End If
                Next
            End If
            ' Formula columns are added after the data columns so that their expressions can
            ' reference those columns; an expression naming a column that is not yet present fails
            ' when the column is added.
            If Not FormulaColumns Is Nothing AndAlso FormulaColumns.Count > 0 Then
                For Each formula As CLS_DashBoard_ColumnConfiguration In Me.FormulaColumns
                    ' A formula is skipped, not rejected, when either its name or its expression
                    ' is empty.
                    If Not formula Is Nothing AndAlso Not String.IsNullOrEmpty(formula.ColumnName) AndAlso Not String.IsNullOrEmpty(formula.DescriptionColumn) Then
                        Column = New DataColumn(formula.ColumnName, GetType(Double), formula.DescriptionColumn)
                        Column.DefaultValue = 0
                        Try
                            _res.Columns.Add(Column)
                        Catch ed As Exception
                            ' Any add failure, such as a duplicate name or an invalid expression,
                            ' is reported with the expression text and then rewrapped again by the
                            ' outer catch.
                            Throw New Exception("No se pudo configurar la columna de formula " & formula.DescriptionColumn)
                        End Try
                    End If
                Next
            End If

        Catch ex As Exception
            ch = "ConfigureDataTable_" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub

    ''' <summary>
    ''' Each operation's Oper1 code picks one action on the running total and decides whether a row
    ''' is written. Snapshots of the total are kept in _lv, keyed by the operation's nVar, so that a
    ''' later operation whose CNivelD equals that key reads the snapshot through GetSummation
    ''' instead of the summatories table.
    ''' </summary>
    Private Sub PopulateResultTable(SummatoriesTable As DataTable)

        Dim ch As String
        Try
            Dim _cl As CLS_DashBoardOperationConfig
            Dim topRowcount As Integer
            ' Removes only rows; the schema built by ConfigureDataTable_ stays.
            _res.Clear()
            If Not _levelOpConfig Is Nothing Then
                Dim _lv As New DataSet("LevelTables")
                Dim _dept As New DataSet("DepTables")
                For Each _plc As CLS_DashBoardOperationConfig In _levelOpConfig
                    _cl = _plc
                    topRowcount += 1
                    Dim exe1 As Boolean = True

                    If exe1 Then
                        ' R writes a label row. HD, RS, MD and DV add, subtract, multiply or
                        ' divide the total. C expands detail rows, M and D print then add or
                        ' subtract, BC and PA print the total then clear it, and AT adds then
                        ' clears. An unknown code does nothing for that operation.
                        Select Case _plc.Oper1.Trim.ToUpper
                            Case "R"
                                ' Label row: no numeric values are copied, so the value and "%"
                                ' columns stay DBNull; a snapshot is still stored when nVar is
                                ' positive.
                                If _cl.Print_Row Then
                                    Dim nr As DataRow = _res.NewRow()
                                    ' Encabezado falls back to CNivelD when the operation has no
                                    ' heading text; the same rule is used for every printed row
                                    ' below.
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = String.Empty
                                    nr("Departamento") = String.Empty
                                    nr("Anexo") = _cl.Anexo.Trim
                                    ' Nr is set to the marker "Anexo" only when the Anexo text is
                                    ' not blank; otherwise Nr stays DBNull.
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If
                                    ' The positive nVar is passed where a String is expected, so
                                    ' its text becomes the snapshot's table name. For example,
                                    ' nVar 3 stores the total as table "3", and a later operation
                                    ' with CNivelD "3" reads that table back.
                                    If _cl.nVar > 0 Then
                                        Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                    End If
                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim
                                    _res.Rows.Add(nr)
                                End If
                                exe1 = False
                            ' lvTable holds this operation's own level sums and lvR100 holds the
                            ' sums named by C100 and D100, which serve as the percentage base. The
                            ' total is updated before the snapshot, but the printed row shows the
                            ' operation's own sums, not the running total.
                            Case "HD"
                                'Se van a sumar las cuentas en grupo para el nivel y el departamento 
                                Dim lvTable As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim lvR100 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                AddRowinSummation(lvTable)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                If _cl.Print_Row Then
                                    Dim nr As DataRow = _res.NewRow()
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                    nr("Departamento") = _cl.Departamento.Trim
                                    nr("Anexo") = _cl.Anexo.Trim
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If


                                    AddRow2ResultTable(nr, lvTable, lvR100)
                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim
                                    _res.Rows.Add(nr)
                                End If
                                exe1 = False
                            ' Same flow as HD, except that the level sums are subtracted from the
                            ' running total.
                            Case "RS"
                                Dim LvTable As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim lvR100 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)

                                SubsTabletoResultTable(LvTable)

                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If

                                If _cl.Print_Row Then
                                    Dim nr As DataRow = _res.NewRow()
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                    nr("Departamento") = _cl.Departamento.Trim
                                    nr("Anexo") = _cl.Anexo.Trim
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If

                                    AddRow2ResultTable(nr, LvTable, lvR100)

                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim
                                    _res.Rows.Add(nr)
                                End If
                                exe1 = False
                            ' Same flow as HD, except that the total is multiplied column by
                            ' column; an empty total is seeded with zeros, not with the level
                            ' sums.
                            Case "MD"
                                Dim LvTable As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim lvR100 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)

                                MultplyTableWithResultTable(LvTable)

                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If

                                If _cl.Print_Row Then
                                    Dim nr As DataRow = _res.NewRow()
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                    nr("Departamento") = _cl.Departamento.Trim
                                    nr("Anexo") = _cl.Anexo.Trim
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If

                                    AddRow2ResultTable(nr, LvTable, lvR100)

                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim

                                    _res.Rows.Add(nr)
                                End If
                                exe1 = False
                            ' Same flow as HD, except that the total is divided column by column;
                            ' a zero divisor sets that column to 0.
                            Case "DV"
                                Dim LvTable As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim lvR100 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)

                                DevidingTableWithResultTable(LvTable)

                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If

                                If _cl.Print_Row Then
                                    Dim nr As DataRow = _res.NewRow()
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                    nr("Departamento") = _cl.Departamento.Trim
                                    nr("Anexo") = _cl.Anexo.Trim
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If

                                    AddRow2ResultTable(nr, LvTable, lvR100)

                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim

                                    _res.Rows.Add(nr)
                                End If
                                exe1 = False
                            ' Only the percentage base is fetched here. SumTablestoAccumulator_IF
                            ' writes its own rows into _res and adds each one into the running
                            ' total, regardless of Print_Row, and no snapshot is stored.
                            Case "C"
                                Dim lvr100 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                Dim enc As String = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                SumTablestoAccumulator_IF(_cl.CNivelD.Trim, enc, _cl.Departamento.Trim, lvr100,
                                                          _lv, _dept)
                                exe1 = False
                            ' Always prints, ignoring Print_Row. The row shows the level sums
                            ' before they are added to the total, and the four CampoCrystal and
                            ' cuentaContable columns are left empty.
                            Case "M"
                                Dim nr As DataRow = _res.NewRow()
                                nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                nr("Departamento") = _cl.Departamento.Trim
                                nr("Anexo") = _cl.Anexo.Trim
                                If nr("Anexo").ToString.Trim <> String.Empty Then
                                    nr("Nr") = "Anexo"
                                End If
                                Dim lvt As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim DTR1 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                AddRow2ResultTable(nr, lvt, DTR1)
                                AddRowinSummation(lvt)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                _res.Rows.Add(nr)
                                exe1 = False
                            ' Always prints, like M, but subtracts the level sums from the total
                            ' after the row is filled.
                            Case "D"
                                Dim nr As DataRow = _res.NewRow()
                                nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                nr("Departamento") = _cl.Departamento.Trim
                                nr("Anexo") = _cl.Anexo.Trim
                                If nr("Anexo").ToString.Trim <> String.Empty Then
                                    nr("Nr") = "Anexo"
                                End If
                                Dim lvt As DataTable = GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable)
                                Dim DTR1 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                AddRow2ResultTable(nr, lvt, DTR1)
                                SubsTabletoResultTable(lvt)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                _res.Rows.Add(nr)
                                exe1 = False
                            ' Adds the level sums, stores the snapshot, prints the running total
                            ' with percentages against the C100 and D100 sums, and then clears the
                            ' total. The next adding operation therefore starts a fresh total from
                            ' its own values.
                            Case "BC"
                                AddRowinSummation(GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable))
                                Dim DTR1 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                If _cl.Print_Row Then

                                    Dim nr As DataRow = _res.NewRow()
                                    nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                    nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                    nr("Departamento") = _cl.Departamento.Trim
                                    nr("Anexo") = _cl.Anexo.Trim
                                    If nr("Anexo").ToString.Trim <> String.Empty Then
                                        nr("Nr") = "Anexo"
                                    End If

                                    ' The running total, not this operation's own sums, supplies
                                    ' the printed values.
                                    AddRow2ResultTable(nr, _acumulator, DTR1)

                                    nr("CampoCrystal1") = _cl.CampoCrystal1.ToString.Trim
                                    nr("CampoCrystal2") = _cl.CampoCrystal2.ToString.Trim
                                    nr("CampoCrystal3") = _cl.CampoCrystal3.ToString.Trim
                                    nr("cuentaContable") = _cl.CuentaContable.ToString.Trim

                                    _res.Rows.Add(nr)
                                End If
                                ClearAcumulator()
                                exe1 = False
                            ' Always prints the running total after adding this operation's sums.
                            ' The snapshot is taken before the clear, and an extra row with empty
                            ' Encabezado and NombreNivelDetail follows as a separator.
                            Case "PA"
                                Dim nr As DataRow = _res.NewRow()
                                nr("Encabezado") = IIf(_cl.Encabezado.Trim <> String.Empty, _cl.Encabezado.Trim, _cl.CNivelD.Trim)
                                nr("NombreNivelDetail") = _cl.CNivelD.Trim
                                nr("Departamento") = _cl.Departamento.Trim
                                nr("Anexo") = _cl.Anexo.Trim
                                If nr("Anexo").ToString.Trim <> String.Empty Then
                                    nr("Nr") = "Anexo"
                                End If
                                AddRowinSummation(GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable))
                                Dim DTR1 As DataTable = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                AddRow2ResultTable(nr, _acumulator, DTR1)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                ClearAcumulator()
                                _res.Rows.Add(nr)
                                nr = _res.NewRow()
                                nr("Encabezado") = String.Empty
                                nr("NombreNivelDetail") = String.Empty
                                _res.Rows.Add(nr)
                                exe1 = False
                            ' Adds to the total and stores the snapshot, but writes no row before
                            ' clearing. The only lasting effect is the snapshot in _lv.
                            Case "AT"
                                AddRowinSummation(GetSummation(_cl.CNivelD.Trim, _cl.Departamento.Trim, _lv, _dept, SummatoriesTable))
                                Dim t As DataTable
                                t = GetSummation(_cl.C100.Trim, _cl.D100.Trim, _lv, _dept, SummatoriesTable)
                                If _cl.nVar > 0 Then
                                    Me.SumTabletoAccumulator(_acumulator, _cl.nVar, _lv)
                                End If
                                ClearAcumulator()
                                exe1 = False
                        End Select
                    End If
                    _cl = Nothing
                Next
            End If
        Catch ex As Exception
            ch = "PopulateResultTable" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try

    End Sub

    ''' <summary>
    ''' Stores a copy of the running total in the DataSet under the name TopN; a second store under
    ''' the same name replaces the earlier rows. Nothing is stored when TopN is blank or the total
    ''' has no rows (for example right after a clear), so an older snapshot with that name stays as
    ''' it was.
    ''' </summary>
    Private Sub SumTabletoAccumulator(pltSetAcum As DataTable, TopN As String, LevestableSet As DataSet)
        Dim ch As String
        Try

            If TopN.Trim <> String.Empty AndAlso pltSetAcum IsNot Nothing AndAlso pltSetAcum.Rows.Count > 0 Then
                If Not LevestableSet.Tables.Contains(TopN) Then
                    ' On first use, Copy brings both schema and rows, so the snapshot table has
                    ' the accumulator's columns.
                    Dim nt As DataTable = pltSetAcum.Copy
                    nt.TableName = TopN
                    LevestableSet.Tables.Add(nt)
                Else
                    LevestableSet.Tables(TopN).Rows.Clear()
                    For Each r As DataRow In pltSetAcum.Rows
                        LevestableSet.Tables(TopN).ImportRow(r)
                    Next
                End If
            End If

        Catch ex As Exception
            ch = "SumTabletoAccumulator" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub
    ''' <summary>
    '''  Función que regresa la suma de las columnas a partir de la tabla de datos obtenida del stored procedure
    ''' </summary>
    ''' <param name="Nivel"></param>
    ''' <param name="Departamento"></param>
    ''' <param name="S1"></param>
    ''' <param name="S2"></param>
    ''' <param name="SumasTotal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSummation(ByVal Nivel As String, ByVal Departamento As String, ByVal S1 As DataSet, ByVal S2 As DataSet, SumasTotal As DataTable) As DataTable

        ' Always yields a table with the accumulator schema. It has no rows when Nivel is empty,
        ' so the add, subtract and print helpers skip it. Otherwise it has exactly one row, taken
        ' from a snapshot when one exists, or else from the summatories table.
        GetSummation = Nothing
        Dim ch As String
        Try
            ' Both values go through sqlEscape before they are used as the snapshot name and
            ' inside the Select filter, so a snapshot is found only under its escaped name.
            Nivel = sqlEscape(Nivel)
            Departamento = sqlEscape(Departamento)
            Dim Various() As String = Split(Nivel, ",")
            Dim r() As DataRow
            Dim scols As DataTable = _acumulator.Clone()
            If Not Nivel = String.Empty Then
                ' A snapshot stored by SumTabletoAccumulator wins over the stored-procedure sums;
                ' only its first row is used.
                If S1.Tables(Nivel) IsNot Nothing AndAlso S1.Tables(Nivel).Rows.Count > 0 Then
                    scols.ImportRow(S1.Tables(Nivel).Rows(0))
                    Return scols
                Else
                    'Si no encuentra las cuentas ni los valores de los acumuladores para las cuentas
                    'carga ceros a cada columna que esta en _acumulator
                    Dim nr As DataRow = scols.NewRow()
                    If Not SumasTotal Is Nothing Then
                        ' The filter is NombreNivel only, or NombreNivel plus Departamento when a
                        ' department is given. For example Nivel VENTAS with no department gives
                        ' "NombreNivel ='VENTAS'"; with duplicates, only the first matching row is
                        ' read.
                        r = SumasTotal.Select("NombreNivel ='" & Nivel & "'" & IIf(Departamento.Trim <> String.Empty, " and Departamento = '" & Departamento & "'", String.Empty))
                        If r.Length > 0 Then
                            For Each Col As DataColumn In SumasTotal.Columns
                                ' Every other summatories column is copied by name. Columns the
                                ' accumulator schema lacks make the assignment fail, and those
                                ' failures are swallowed, so only the data columns end up filled;
                                ' DBNull is turned into 0.
                                If Col.ColumnName.ToUpper.Trim <> "NIVEL" AndAlso Col.ColumnName.ToUpper.Trim <> "NOMBRENIVEL" Then
                                    Try
                                        nr(Col.ColumnName.Trim) = IIf(Not IsDBNull(r(0)(Col.ColumnName.Trim)), r(0)(Col.ColumnName.Trim), 0)
                                    Catch exr As Exception
                                    End Try

                                End If
                            Next
                        End If
                    End If
                    ' When nothing matches, the row is added with every column still DBNull. The
                    ' add and subtract helpers then leave an existing total unchanged for those
                    ' columns, and AddRow2ResultTable prints 0.
                    scols.Rows.Add(nr)
                End If
            End If
            GetSummation = scols

        Catch ex As Exception
            ch = "GetSummation" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try

    End Function
    ''' <summary>
    '''  Suma el contenido de la segunda tabla a la tabla _acumulator 
    ''' </summary>
    ''' <param name="SummationTable"></param>
    ''' <remarks></remarks>
    Private Sub AddRowinSummation(ByVal SummationTable As DataTable)
        ' Adds row 0 of the given table into row 0 of the running total, matching columns by name.
        ' For example a total Ventas of 100 plus 40 becomes 140. With an empty total, the first
        ' row is seeded from the given values, with DBNull turned into 0.
        Dim ch As String
        Try

            If Not SummationTable Is Nothing AndAlso SummationTable.Rows.Count > 0 AndAlso _acumulator IsNot Nothing Then
                If _acumulator.Rows.Count > 0 Then
                    For Each col As DataColumn In _acumulator.Columns
                        Try
                            ' A DBNull or missing source value makes this addition fail; the
                            ' failure is swallowed and that column keeps its previous total.
                            _acumulator.Rows(0)(col.ColumnName.Trim) += SummationTable.Rows(0)(col.ColumnName.Trim)
                        Catch ex As Exception

                        End Try
                    Next
                Else
                    Dim nr As DataRow = _acumulator.NewRow()
                    For Each col As DataColumn In _acumulator.Columns
                        Try
                            nr(col.ColumnName.Trim) = IIf(Not IsDBNull(SummationTable.Rows(0)(col.ColumnName.Trim)), SummationTable.Rows(0)(col.ColumnName.Trim), 0)
                        Catch ex As Exception

                        End Try
                    Next
                    _acumulator.Rows.Add(nr)
                End If
            End If
        Catch ex As Exception
            ch = "AddRowinSummation" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub

    ''' <summary>
    ''' Subtracts row 0 of the given table from the running total column by column. With an empty
    ''' total it seeds the negated values, so 40 becomes -40; a DBNull source leaves that seeded
    ''' column DBNull.
    ''' </summary>
    Private Sub SubsTabletoResultTable(table2Sub As DataTable)
        Dim ch As String
        Try
            If table2Sub IsNot Nothing AndAlso table2Sub.Rows.Count > 0 AndAlso Not _acumulator Is Nothing Then
                If _acumulator.Rows.Count > 0 Then
                    For Each col2Sub As DataColumn In _acumulator.Columns
                        Try
                            _acumulator.Rows(0)(col2Sub.ColumnName.Trim) -= table2Sub.Rows(0)(col2Sub.ColumnName.Trim)
                        Catch ex As Exception


                        End Try

                    Next
                Else
                    Dim newrow As DataRow = _acumulator.NewRow()
                    For Each col2Sub As DataColumn In _acumulator.Columns
                        Try
                            newrow(col2Sub.ColumnName.Trim) = table2Sub.Rows(0)(col2Sub.ColumnName.Trim) * -1
                        Catch ex As Exception


                        End Try

                    Next
                    _acumulator.Rows.Add(newrow)
                End If
            End If
        Catch ex As Exception
            ch = "SubsTabletoResultTable" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub
    ''' <summary>
    ''' Multiplies the running total column by column by row 0 of the given table. An empty total is
    ''' seeded with zeros, so multiplying before anything was added yields 0 in every column.
    ''' </summary>
    Private Sub MultplyTableWithResultTable(table2Multply As DataTable)

        Dim ch As String
        Try

            If table2Multply IsNot Nothing AndAlso table2Multply.Rows.Count > 0 AndAlso Not _acumulator Is Nothing Then
                If _acumulator.Rows.Count > 0 Then
                    For Each col2Multply As DataColumn In _acumulator.Columns
                        Try
                            _acumulator.Rows(0)(col2Multply.ColumnName.Trim) *= table2Multply.Rows(0)(col2Multply.ColumnName.Trim)
                        Catch ex As Exception

                        End Try
                    Next
                Else
                    Dim newrow As DataRow = _acumulator.NewRow()
                    For Each col2Multply As DataColumn In _acumulator.Columns
                        Try
                            newrow(col2Multply.ColumnName.Trim) = 0
                        Catch ex As Exception


                        End Try

                    Next
                    _acumulator.Rows.Add(newrow)
                End If


            End If

        Catch ex As Exception
            ch = "MultplyTableWithResultTable" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub
    ''' <summary>
    ''' Divides the running total column by column; for example 150 divided by 3 gives 50. A zero
    ''' divisor sets the column to 0 instead, and an empty total is seeded with zeros.
    ''' </summary>
    Private Sub DevidingTableWithResultTable(table2divide As DataTable)

        Dim ch As String
        Try

            If table2divide IsNot Nothing AndAlso table2divide.Rows.Count > 0 AndAlso Not _acumulator Is Nothing Then
                If _acumulator.Rows.Count > 0 Then
                    For Each col2div As DataColumn In _acumulator.Columns
                        Try
                            ' A DBNull divisor makes this comparison fail; the swallowed failure
                            ' leaves that column of the total unchanged.
                            If table2divide.Rows(0)(col2div.ColumnName.Trim) = 0 Then
                                _acumulator.Rows(0)(col2div.ColumnName.Trim) = 0 'Previene la división entre cero error
                            Else
                                _acumulator.Rows(0)(col2div.ColumnName.Trim) /= table2divide.Rows(0)(col2div.ColumnName.Trim)
                            End If
                        Catch ex As Exception

                        End Try


                    Next
                Else
                    Dim newrow As DataRow = _acumulator.NewRow()
                    For Each col2div As DataColumn In _acumulator.Columns
                        Try
                            newrow(col2div.ColumnName.Trim) = 0
                        Catch ex As Exception


                        End Try

                    Next
                    _acumulator.Rows.Add(newrow)
                End If
            End If

        Catch ex As Exception
            ch = "DevidingTableWithResultTable" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub
    ''' <summary>
    ''' Nivel holds comma-separated values matched in order against LevelColumns. A full-depth Nivel
    ''' with a stored snapshot prints one row from it and stops. Otherwise the workspace table is
    ''' queried for the given levels and one row is printed per returned record, and each record is
    ''' also added into the running total.
    ''' </summary>
    Private Sub SumTablestoAccumulator_IF(ByVal Nivel As String,
                                       ByVal encabezado As String,
                                         ByVal Departamento As String,
                                         ByVal Summationtable As DataTable, LevestableSet As DataSet, DepttableSet As DataSet)


        Dim sqlwhere As String = String.Empty
        Dim n As Integer
        Dim nr As DataRow
        Dim sqlcolumsStr As String
        Dim column As DataColumn
        Dim t As String = String.Empty
        sqlcolumsStr = String.Empty
        Dim gb As String
        Dim c As Integer
        Dim t1 As DataTable
        Dim r2p As DataRow
        Dim query As String = String.Empty
        Dim ch As String
        Dim saldoTotal As DataTable
        Dim NivelArray() As String
        Dim schema As DataTable
        Try

            'Evalua que el nivel en el campo Programa tenga contenido
            If Nivel.Trim <> String.Empty Then
                NivelArray = Split(Nivel, ",")
                saldoTotal = _acumulator.Clone()
                ' The schema is used only to decide whether each level or department value is
                ' written quoted or bare in the WHERE text.
                schema = Functions.getTableSchema(WorkSpace.TableName)
                If Not LevelColumns Is Nothing AndAlso LevelColumns.Count > 0 Then
                    ' More values than level columns makes the method do nothing.
                    If LevelColumns.Count >= NivelArray.Length Then

                        If LevelColumns.Count = NivelArray.Length Then
                            If LevestableSet.Tables(Nivel) IsNot Nothing AndAlso LevestableSet.Tables(Nivel).Rows.Count > 0 Then
                                saldoTotal.ImportRow(LevestableSet.Tables(Nivel).Rows(0))
                                nr = _res.NewRow()
                                nr("Encabezado") = encabezado
                                nr("NombreNivelDetail") = Nivel
                                nr("Departamento") = Departamento
                                AddRow2ResultTable(nr, saldoTotal, Summationtable)
                                _res.Rows.Add(nr)
                                Exit Sub
                            End If
                        End If

                        ' Only the first NivelArray.Length level columns get conditions. Int32 and
                        ' Decimal columns compare bare, all others are quoted. For example, levels
                        ' Cta (text) and SubCta with Nivel "100" give Cta='100'.
                        For n = 0 To NivelArray.Length - 1
                            'Evaluamos el tipo de dato
                            column = schema.Columns(LevelColumns(n).ColumnName.Trim)
                            t = column.DataType.ToString.Trim
                            If Not (t = "System.Int32" Or t = "System.Decimal") Then
                                sqlwhere &= IIf(sqlwhere.Trim <> String.Empty, " AND " & LevelColumns(n).ColumnName.Trim & "='" & NivelArray(n).Trim & "'", LevelColumns(n).ColumnName.Trim & "='" & NivelArray(n).Trim & "'")
                            Else
                                sqlwhere &= IIf(sqlwhere.Trim <> String.Empty, " AND " & LevelColumns(n).ColumnName.Trim & "=" & NivelArray(n).Trim, LevelColumns(n).ColumnName.Trim & "=" & NivelArray(n).Trim)
                            End If
                        Next

                        ' The department condition uses only the first department column and is
                        ' added only when a department value is given.
                        If Departamento.Trim <> String.Empty Then
                            If Not DepartmentColumns Is Nothing AndAlso DepartmentColumns.Count > 0 Then
                                column = schema.Columns(DepartmentColumns(0).ColumnName.Trim)
                                t = column.DataType.ToString.Trim
                                If Not (t = "System.Int32" Or t = "System.Decimal") Then
                                    sqlwhere &= IIf(sqlwhere.Trim <> String.Empty, " AND " & DepartmentColumns(0).ColumnName.Trim & "='" & Departamento.Trim & "'", DepartmentColumns(0).ColumnName.Trim & "='" & Departamento.Trim & "'")
                                Else
                                    sqlwhere &= IIf(sqlwhere.Trim <> String.Empty, " AND " & DepartmentColumns(0).ColumnName.Trim & "=" & Departamento.Trim, DepartmentColumns(0).ColumnName.Trim & "=" & Departamento.Trim)
                                End If
                            End If
                        End If

                        ' The select list starts with the deepest level column, written as
                        ' ColumnName=DescriptionColumn when a description is configured. It is
                        ' followed by all level columns and then every accumulator column. For
                        ' example SubCta with description Nombre and data columns Ventas and Costo
                        ' gives "SubCta=Nombre,Cta,SubCta,Ventas,Costo".
                        If LevelColumns(LevelColumns.Count - 1).DescriptionColumn.Trim <> String.Empty Then
                            sqlcolumsStr = sqlcolumsStr & LevelColumns(LevelColumns.Count - 1).ColumnName.Trim & "=" & LevelColumns(LevelColumns.Count - 1).DescriptionColumn.Trim & ","
                        Else
                            sqlcolumsStr = sqlcolumsStr & LevelColumns(LevelColumns.Count - 1).ColumnName.Trim & ","
                        End If
                        gb = String.Empty
                        For c = 0 To LevelColumns.Count - 1
                            gb &= IIf(gb.Trim = String.Empty, LevelColumns(c).ColumnName.Trim, "," & LevelColumns(c).ColumnName.Trim)
                        Next

                        If gb.Trim <> String.Empty Then
                            sqlcolumsStr = sqlcolumsStr & gb
                        End If

                        For Each column In saldoTotal.Columns
                            sqlcolumsStr &= IIf(sqlcolumsStr.Trim <> String.Empty, "," & column.ColumnName, column.ColumnName)
                        Next
                        query = "Select " & sqlcolumsStr & " From " & WorkSpace.TableName & " WHERE " & sqlwhere
                        saldoTotal = SQLDisconectedSchema.ExecuteDatatable(query, CONFIG.SystemConnectionString)
                        ' Each returned row must carry CNivelD and Descripcion columns, which
                        ' become Encabezado and NombreNivelDetail; the percentages use the
                        ' Summationtable passed in.
                        If Not saldoTotal Is Nothing AndAlso saldoTotal.Rows.Count > 0 Then 'SE ENCONTRARON CUENTAS PARA EL NIVEL DEL MOVIMIENTO DETALLE

                            For Each r2p In saldoTotal.Rows
                                ' Importing into a clone of the accumulator keeps only the columns
                                ' whose names match, so the printed values and the amounts added
                                ' to the total are limited to the data columns.
                                t1 = _acumulator.Clone()
                                t1.ImportRow(r2p)
                                nr = _res.NewRow()

                                nr("Encabezado") = r2p("CNivelD").ToString.Trim
                                nr("NombreNivelDetail") = r2p("Descripcion").ToString.Trim
                                nr("Departamento") = Departamento
                                AddRow2ResultTable(nr, t1, Summationtable)
                                _res.Rows.Add(nr)
                                AddRowinSummation(t1)
                            Next
                        End If

                    End If
                End If
            End If

        Catch ex As Exception
            ch = "SumTablestoAccumulator_IF" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try


    End Sub
    ''' <summary>
    ''' Removes rows but keeps the columns, so the next add, subtract, multiply or divide seeds a
    ''' fresh first row.
    ''' </summary>
    Private Sub ClearAcumulator()


        Dim ch As String
        Try
            If _acumulator IsNot Nothing Then
                _acumulator.Clear()
            End If
        Catch ex As Exception
            ch = "-Accumulator SubsRowsSummation2Acumulator" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)

        End Try
    End Sub
    ''' <summary>
    '''  Agrega una fila al DataTable de resultados 
    ''' </summary>
    ''' <param name="NewR"></param>
    ''' <param name="tsource"></param>
    ''' <param name="tTotal"></param>
    ''' <remarks></remarks>
    Private Sub AddRow2ResultTable(ByVal NewR As DataRow, ByVal tsource As DataTable, ByVal tTotal As DataTable)

        Dim ch As String
        Try

            If Not tsource Is Nothing AndAlso tsource.Rows.Count > 0 AndAlso Not NewR Is Nothing Then
                For Each r As DataColumn In tsource.Columns
                    Try
                        NewR(r.ColumnName.Trim) = IIf(Not IsDBNull(tsource.Rows(0)(r.ColumnName.Trim)) AndAlso Not Double.IsNaN(tsource.Rows(0)(r.ColumnName.Trim)), tsource.Rows(0)(r.ColumnName.Trim), 0)
                        ' The ratio is written only when both values are numeric and the total is
                        ' nonzero; every other case, including a missing or empty total table,
                        ' writes 0.
                        If Not IsDBNull(tsource.Rows(0)(r.ColumnName.Trim)) AndAlso IsNumeric(tsource.Rows(0)(r.ColumnName.Trim)) AndAlso Not tTotal Is Nothing AndAlso tTotal.Rows.Count > 0 AndAlso Not IsDBNull(tTotal.Rows(0)(r.ColumnName.Trim)) AndAlso IsNumeric(tTotal.Rows(0)(r.ColumnName.Trim)) AndAlso CDbl(tTotal.Rows(0)(r.ColumnName.Trim)) <> 0 Then
                            NewR(r.ColumnName.Trim & "%") = tsource.Rows(0)(r.ColumnName.Trim) / tTotal.Rows(0)(r.ColumnName.Trim)
                        Else
                            NewR(r.ColumnName.Trim & "%") = 0
                        End If

                    Catch ex As Exception
                        ' Any per-column failure writes 0 to both the value and "%" columns; if
                        ' NewR has no such column these writes fail too, and the outer catch
                        ' rewraps the failure with the "Prueba_" prefix.
                        NewR(r.ColumnName.Trim) = 0
                        NewR(r.ColumnName.Trim & "%") = 0
                    End Try

                Next
            End If

        Catch ex As Exception
            ch = "Prueba_" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try

    End Sub
    ''' <summary>
    ''' Regresa la estructura de datos del drill down si existe en caso contrario regresa nada   
    ''' </summary>
    ''' <param name="valAcum"></param>
    ''' <param name="saldoTotal"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDrillDownTable(ByVal valAcum As String, ByVal Depto As String, ByVal saldoTotal As DataTable, ByVal ColDesc As String)
        Dim sqlScolums As String = String.Empty
        Dim sqlwhere As String = String.Empty
        Dim n As Integer
        Dim rNew As DataRow
        Dim dstnt As DataTable
        Dim qwhere As String = String.Empty
        Dim lvlColumn As String = String.Empty
        Dim descCol As String = String.Empty
        Dim sqlcolumsStr As String = String.Empty
        Dim sqldesc As String = String.Empty
        Dim drillDrillDt As DataTable
        Dim rDrDn As DataTable
        Dim dr2p() As DataRow
        Dim rw As DataRow
        Dim r2p As DataRow
        Dim SqlQ As String
        Dim ch As String
        Try

            If valAcum.Trim <> String.Empty Then
                Dim schema As DataTable = Functions.getTableSchema(WorkSpace.TableName)
                Dim colArray() As String = Split(valAcum, ",")

                ' Partial depth: conditions are built for the given values, and after the loop n
                ' equals the number of values, which is the index of the next, deeper level
                ' column. For example three level columns with "10,20" filter the first two
                ' columns and group on the third.
                If colArray.Length > 0 AndAlso LevelColumns.Count > 0 AndAlso colArray.Length < LevelColumns.Count Then
                    For n = 0 To colArray.Length - 1

                        sqlcolumsStr &= LevelColumns(n).ColumnName.Trim & ","
                        sqlwhere &= "," & LevelColumns(n).ColumnName.Trim
                        'Evaluamos el tipo de dato
                        Dim t1 = schema.Columns(LevelColumns(n).ColumnName.Trim).DataType.ToString.Trim
                        If Not (t1 = "System.Int32" Or t1 = "System.Decimal") Then
                            qwhere &= LevelColumns(n).ColumnName.Trim & "='" & colArray(n) & "' AND "
                        Else
                            qwhere &= LevelColumns(n).ColumnName.Trim & "=" & colArray(n) & " AND "
                        End If

                    Next
                    ' Cuts off the trailing " AND " (five characters) left by the loop.
                    qwhere = Microsoft.VisualBasic.Mid(qwhere, 1, qwhere.Length - 5)

                Else
                    ' Any other count, or a full-depth call without a positive DetailsBookId and a
                    ' document id column, ends the function with its default result Nothing.
                    If LevelColumns.Count = colArray.Length Then

                        If DetailsBookId > 0 AndAlso Not String.IsNullOrEmpty(DocumentIdColumnName) Then
                            Dim _columnCountResolved As Boolean = False
                            For Each c1 As DataColumn In schema.Columns
                                If c1.ColumnName.Trim.ToUpper = DocumentIdColumnName.Trim.ToUpper Then
                                    _columnCountResolved = True
                                    Exit For
                                End If
                            Next
                            ' The document id column must exist in the workspace table (compared
                            ' case-insensitively) before it is queried.
                            If Not _columnCountResolved Then
                                GetDrillDownTable = Nothing
                                Exit Function
                            End If

                            For n = 0 To colArray.Length - 1
                                sqlcolumsStr &= LevelColumns(n).ColumnName.Trim & ","
                                sqlwhere &= "," & LevelColumns(n).ColumnName.Trim
                                'Evaluamos el tipo de dato
                                Dim t1 = schema.Columns(LevelColumns(n).ColumnName.Trim).DataType.ToString.Trim
                                If Not (t1 = "System.Int32" Or t1 = "System.Decimal") Then
                                    qwhere &= LevelColumns(n).ColumnName.Trim & "='" & colArray(n) & "' AND "
                                Else
                                    qwhere &= LevelColumns(n).ColumnName.Trim & "=" & colArray(n) & " AND "
                                End If
                            Next
                            qwhere = Microsoft.VisualBasic.Mid(qwhere, 1, qwhere.Length - 5)

                            Dim sqlQ1 As String = "Select " & DocumentIdColumnName.Trim & " from " & WorkSpace.TableName & " WHERE " & qwhere

                            Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(sqlQ1, CONFIG.SystemConnectionString)

                            ' Only the first returned row is used, and only a positive whole
                            ' number counts as a document id; anything else falls through to a
                            ' Nothing result.
                            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(DocumentIdColumnName.Trim)) AndAlso IsNumeric(dt.Rows(0)(DocumentIdColumnName.Trim).ToString.Trim) AndAlso CInt(dt.Rows(0)(DocumentIdColumnName.Trim)) > 0 Then
                                GetDrillDownTable = CInt(dt.Rows(0)(DocumentIdColumnName.Trim))
                                Exit Function
                            End If
                        End If
                    End If
                    Exit Function
                End If

                ' Always true on the partial-depth path, since fewer values than level columns
                ' were given.
                If n <= LevelColumns.Count - 1 Then
                    sqlwhere &= "," & LevelColumns(n).ColumnName.Trim
                    sqlcolumsStr &= LevelColumns(n).ColumnName.Trim

                    lvlColumn = LevelColumns(n).ColumnName.Trim

                    descCol = LevelColumns(n).DescriptionColumn.Trim

                    ' The next level column is selected as CNivelD, written as lvlColumn=descCol
                    ' when a description column is configured, and the description column is also
                    ' added to the sort list.
                    If descCol <> String.Empty Then
                        sqldesc &= lvlColumn & "=" & descCol & " as CNivelD"
                        sqlcolumsStr &= "," & descCol
                    Else
                        sqldesc &= lvlColumn & " as CNivelD"
                    End If

                Else
                    GetDrillDownTable = Nothing
                    Exit Function
                End If

                'Si exista el departamento se agrega a el listado antes obtenido
                If Not Depto = String.Empty Then
                    If Not DepartmentColumns Is Nothing AndAlso DepartmentColumns.Count > 0 Then
                        Dim t3 = schema.Columns(DepartmentColumns(0).ColumnName.Trim).DataType.ToString.Trim
                        If Not (t3 = "System.Int32" Or t3 = "System.Decimal") Then
                            qwhere &= " AND " & DepartmentColumns(0).ColumnName.Trim & "='" & Depto & "'"
                        Else
                            qwhere &= " AND " & DepartmentColumns(0).ColumnName.Trim & "=" & Depto
                        End If
                    End If
                End If
                'SE AGREGAN LAS COLUMNAS DATA AL QUERY DEL DETALLE
                If Not DataColumns Is Nothing AndAlso DataColumns.Count > 0 Then
                    For n = 0 To DataColumns.Count - 1
                        sqlScolums &= ",SUM(" & DataColumns(n).ColumnName.Trim & ") as " & DataColumns(n).ColumnName.Trim
                    Next

                End If

                ' The selected list is the CNivelD expression, then the level columns already
                ' filtered, then the sums; ordering is by the filtered level columns and then the
                ' next level and its description.
                SqlQ = "Select " & sqldesc & sqlwhere & sqlScolums & " from " & WorkSpace.TableName & " WHERE " & qwhere & " order by " & sqlcolumsStr
                dstnt = lorvavex.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(SqlQ, CONFIG.SystemConnectionString)

                If dstnt.Rows.Count > 0 Then
                    ' A single row with a blank Encabezado and any nonzero accumulator value is
                    ' drilled further. The recursion uses the row's NomRep and ColDesc values, and
                    ' that row's values become the new total, so those column names must be
                    ' present in the result.
                    If dstnt.Rows.Count = 1 Then
                        r2p = dstnt.Rows(0)
                        If r2p("Encabezado").ToString.Trim = String.Empty Then
                            For Each col As DataColumn In _acumulator.Columns
                                If Not IsDBNull(r2p(col.ColumnName.Trim)) AndAlso IsNumeric(r2p(col.ColumnName.Trim)) AndAlso CDbl(r2p(col.ColumnName.Trim)) <> 0 Then
                                    Dim drillDrillSource As DataTable = Acumulator.Clone
                                    Dim drillDrillLTable As DataRow = drillDrillSource.NewRow()

                                    For Each c2 As DataColumn In drillDrillSource.Columns
                                        drillDrillLTable(c2.ColumnName.Trim) = r2p(c2.ColumnName.Trim)
                                    Next
                                    drillDrillSource.Rows.Add(drillDrillLTable)
                                    Return GetDrillDownTable(r2p("NomRep").ToString.Trim, Depto, drillDrillSource, r2p("ColDesc").ToString.Trim)
                                End If
                            Next
                        End If
                    End If


                    ' The output uses the presentation schema: a heading row with ColDesc, then
                    ' one row per result sorted by Encabezado, then an empty row, then a total
                    ' row.
                    rDrDn = _res.Clone()
                    rNew = rDrDn.NewRow()
                    rNew("Encabezado") = ColDesc.Trim
                    rNew("NombreNivelDetail") = ColDesc.Trim
                    rNew("Departamento") = Depto.Trim
                    rDrDn.Rows.Add(rNew)
                    rNew = rDrDn.NewRow()
                    drillDrillDt = _acumulator.Clone

                    dr2p = dstnt.Select(String.Empty, "Encabezado")
                    For n = 0 To dr2p.Length - 1
                        drillDrillDt.Clear()

                        rNew = rDrDn.NewRow()
                        ' Headings are prefixed with "=", and a blank heading is shown as
                        ' "CUENTA:".
                        rNew("Encabezado") = IIf(dr2p(n)("Encabezado").ToString.Trim <> String.Empty, "=" & dr2p(n)("Encabezado").ToString.Trim, "CUENTA:")
                        rNew("NombreNivelDetail") = dr2p(n)("NombreNivelDetail").ToString.Trim

                        rNew("Departamento") = Depto.Trim

                        ' Each result row is copied into a one-row accumulator-shaped table so
                        ' that AddRow2ResultTable prints its values and percentages against
                        ' saldoTotal; columns absent from the result are skipped.
                        rw = drillDrillDt.NewRow()
                        For Each c3 As DataColumn In drillDrillDt.Columns
                            Try
                                rw(c3.ColumnName) = dr2p(n)(c3.ColumnName)
                            Catch ex As Exception

                            End Try
                        Next
                        drillDrillDt.Rows.Add(rw)
                        AddRow2ResultTable(rNew, drillDrillDt, saldoTotal)

                        rDrDn.Rows.Add(rNew)
                    Next
                    rNew = rDrDn.NewRow()
                    rNew("Encabezado") = String.Empty
                    rNew("NombreNivelDetail") = String.Empty
                    rNew("Departamento") = String.Empty
                    rDrDn.Rows.Add(rNew)

                    rNew = rDrDn.NewRow()
                    rNew("Encabezado") = "Total " & ColDesc.Trim
                    rNew("NombreNivelDetail") = valAcum
                    rNew("Departamento") = Depto

                    ' The total is divided by itself, so every nonzero total column shows 1 in its
                    ' "%" column and a zero total shows 0.
                    AddRow2ResultTable(rNew, saldoTotal, saldoTotal)
                    rDrDn.Rows.Add(rNew)
                    Return rDrDn
                End If


            End If
        Catch ex As Exception
            ch = "GetDrillDownTable" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try

    End Function

#Region "templates"


    ''' <summary>
    '''  Esta función obtiene el libro Excel formateado del reporte
    ''' </summary>
    ''' <returns>A full path file route</returns>
    ''' <remarks>Si el libro esta publicado se descarga el archivo almacenado en la base de datos</remarks>
    Public Function DownloadFormattedExcelFile() As String
        ' Returns a local file path to the formatted workbook, or String.Empty when no path is
        ' configured and no attachment is stored.
        Dim FullPathName As String = String.Empty
        Dim appfolder As String = Application.StartupPath + "\Temp"
        Dim ch As String
        Try

            If Not String.IsNullOrEmpty(Me.FormattedXlsFullPath) Then
                Dim Exinfo As FileInfo = New FileInfo(Me.FormattedXlsFullPath)
                ' When published, a stored "XLS_FORMATEADO" attachment for this Id is downloaded
                ' into StartupPath\Temp, creating the folder first, and its path is returned.
                ' Without one, the configured path is returned as it stands.
                If Me.FormattedXlsIsPublished Then
                    Dim CT As New CLS_FileAttach
                    Dim att As CLS_FileAttachInfo = CT.GetFileAttach("XLS_FORMATEADO", Me.Id, False)
                    ' An attachment counts as found only when its Id is positive.
                    If att.Id > 0 Then
                        If Not Directory.Exists(appfolder) Then
                            Directory.CreateDirectory(appfolder)
                        End If
                        FullPathName = CT.DownloadFileData(att, appfolder)
                        Return FullPathName
                    End If
                End If

                Return Me.FormattedXlsFullPath
            Else
                ' With no configured path, the same attachment lookup is used, and the download
                ' goes into a per-login XLS folder under Temp.
                appfolder = Application.StartupPath + "\Temp\" + gUsuario.Login + "\XLS\"


                Dim ct4 As New CLS_FileAttach
                Dim att4 As CLS_FileAttachInfo = ct4.GetFileAttach("XLS_FORMATEADO", Me.Id, False)
                If att4.Id > 0 Then

                    FullPathName = ct4.DownloadFileData(att4, appfolder)
                    Return FullPathName
                End If
            End If

        Catch ex As Exception
            ch = "DownloadFormattedExcelFile" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
        Return String.Empty
    End Function
#End Region

#Region "Shared Methods"


    ''' <summary>
    ''' Reads every row of PSET_TOOLTIPS through the system connection; a failure is rewrapped with
    ''' the original message.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        GetSimpleHelpTable = Nothing

        Dim sql As String = "Select * from PSET_TOOLTIPS"
        Try
            Dim table As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
            If (table IsNot Nothing) Then
                Return table
            End If

        Catch ex As Exception
            Dim smsg As String = String.Format("Error al intertar obtener la tabla de ayuda: {0}", ex.Message)
            Console.WriteLine(smsg)
            Throw New Exception(smsg)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the same table twice under the same file name, once into the per-login XLS folder
    ''' under Temp and once into Temp itself, creating each folder if needed. Nothing is written
    ''' when the table is empty or the name is blank.
    ''' </summary>
    Public Shared Function ExportDashBoardPresentation2Excel(dt As DataTable, FileName As String) As Integer
        Try
            Dim mypath As String
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 AndAlso Not FileName Is Nothing AndAlso FileName.Trim <> String.Empty Then
                mypath = mod_path_(Application.StartupPath + "\Temp\" + gUsuario.Login + "\XLS\")
                If Not Directory.Exists(mypath) Then
                    Directory.CreateDirectory(mypath)
                End If
                CLS_Excel.Save2ExcelFile(dt, mypath, FileName)


                mypath = mod_path_(Application.StartupPath + "\Temp")
                If Not Directory.Exists(mypath) Then
                    Directory.CreateDirectory(mypath)
                End If
                CLS_Excel.Save2ExcelFile(dt, mypath, FileName)

            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("ExportDashBoardPresentation2Excel - ", ex.Message))
            Throw ex

        End Try
    End Function



    ''' <summary>
    ''' Works on a local clone named _res that shadows the instance field, so the presentation table
    ''' built by GetInitialPresentation is not touched.
    ''' </summary>
    Private Shared Sub ConfigureDrillDown_Datatable(t As DataTable)
        Dim ch As String
        Try
            If Not t Is Nothing Then
                Dim _res As DataTable = t.Clone()
                _res.Rows.Add(_res.NewRow())
            End If

        Catch ex As Exception
            ch = "Configure DrillDown output: " & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Sub

#End Region



    ''' <summary>
    ''' Query by example: each property of the given dashboard is compared with a freshly built
    ''' default instance, and only those that differ are copied into the record filter. Values equal
    ''' to the defaults (Id 0, empty strings, Menu, Active) therefore cannot act as criteria. For
    ''' example a dashboard whose only non-default property is Name sets only Nombre20.
    ''' </summary>
    Public Shared Function FindBy(DashBoard As CLS_DashBoard) As List(Of CLS_DashBoard)
        FindBy = Nothing
        Dim ch As String
        Try
            If DashBoard IsNot Nothing Then
                Dim CK As CLS_DashBoard = New CLS_DashBoard
                Dim EC As New CLS_EFCONF20
                With DirectCast(DashBoard, CLS_DashBoard)
                    ' Text comparisons are trimmed and case-insensitive, so a value differing from
                    ' the default only in case or spaces is not used as a criterion.
                    If CK.ConfigurationTable.Trim.ToUpper() <> .ConfigurationTable.Trim.ToUpper Then
                        EC.NomRep20 = .ConfigurationTable
                    End If

                    If Not CK.DetailsBookId = .DetailsBookId Then
                        EC.BloqDet20 = .DetailsBookId
                    End If

                    If Not CK.DetailViewId = .DetailViewId Then
                        EC.VistaDet20 = .DetailViewId
                    End If
                    If .DocumentIdColumnName.Trim.ToUpper() <> CK.DocumentIdColumnName.Trim.ToUpper Then
                        EC.ColNumDoc20 = .DocumentIdColumnName
                    End If

                    If .ExcelPath.Trim.ToUpper <> CK.ExcelPath.Trim.ToUpper Then
                        EC.RutaXls20 = .ExcelPath
                    End If
                    If .FormattedXlsFullPath.Trim.ToUpper <> CK.FormattedXlsFullPath.Trim.ToUpper Then
                        EC.XlsFormateado20 = .FormattedXlsFullPath
                    End If
                    If Not .Id = CK.Id Then
                        EC.Id = .Id
                    End If

                    If .Name.Trim.ToUpper() <> CK.Name.Trim.ToUpper Then
                        EC.Nombre20 = .Name
                    End If
                    If Not .ParentId = CK.ParentId Then
                        EC.Menu20 = .ParentId
                    End If
                    If .StoredProcedureName.Trim.ToUpper <> CK.StoredProcedureName.Trim.ToUpper Then
                        EC.Procedure20 = .StoredProcedureName
                    End If
                    If Not .WorkSpaceId = CK.WorkSpaceId Then
                        EC.Cvebloq20 = .WorkSpaceId
                    End If
                    If Not .MenuType = CK.MenuType Then
                        ' Enum values are written back with the same single-letter codes that
                        ' LoadByEF20 reads.
                        EC.ForRep20 = IIf(.MenuType = CLS_DashBoard.eMenuType.Menu, "M", "D")
                    End If

                    If Not .Status = CK.Status Then
                        EC.Estatus = IIf(.Status = CLS_DashBoard.eStatus.Active, "A", "C")
                    End If

                End With

                ' AllowZeros, Prompt and the report-related properties are not part of the filter.
                Dim almacenTable As List(Of CLS_EFCONF20) = CLS_EFCONF20.FindBy(EC)

                ' Each non-null record is wrapped through the record constructor; no matches, or a
                ' Nothing argument, leave the default result Nothing.
                If almacenTable IsNot Nothing AndAlso almacenTable.Count > 0 Then
                    Dim res As New List(Of CLS_DashBoard)
                    For Each r As CLS_EFCONF20 In almacenTable
                        If r IsNot Nothing Then
                            res.Add(New CLS_DashBoard(r))
                        End If
                    Next
                    Return res
                End If

            End If
        Catch ex As Exception
            ch = "Función que encuentra las configuraciones de un Dashboard:" & ex.Message
            Console.WriteLine(ch)
            Throw New Exception(ch)
        End Try
    End Function
End Class
End Namespace
