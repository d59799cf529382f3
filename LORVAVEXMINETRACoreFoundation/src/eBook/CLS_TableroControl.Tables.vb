Namespace eBook
    ''' <summary>
    ''' Tablero por usuario: tabla CONF20 (mismas columnas que CLS_CONF20).
    ''' </summary>
    Public Class ECBENCXUSUARIO
        ''' <summary>
        ''' Each FIELD_ constant holds the name of a CONF20 column, so queries and row lookups can
        ''' name columns from one place; if a column is renamed, only the string value changes and
        ''' callers keep using the same constant.
        ''' </summary>
        Public Const TABLE_NAME As String = "CONF20"
        Public Const FIELD_IDTABLERO As String = "BDId20"
        Public Const FIELD_NOMBRETABLERO As String = "BDNombre20"
        Public Const FIELD_NOMBREARCHIVOCONFIG As String = "BDNomRep20"
        Public Const FIELD_UPDATE_BY_ID As String = "BDNumEmp20"
        Public Const FIELD_TIPO_CTRL As String = "BDCveTin20"
        Public Const FIELD_MENU As String = "Menu20"
        Public Const FIELD_ESTATUS_CTRL As String = "Estatus"
        Public Const FIELD_CVEAREATRABAJO As String = "Cvebloq20"
        Public Const FIELD_RUTAARCHIVOXLS As String = "RutaXls20"
        Public Const FIELD_ARCHIVOEXCELFORMATEADO As String = "XlsFormateado20"
        Public Const FIELD_CrystalReports As String = "crystalReports"
        Public Const FIELD_maximoDetallerptCarronecaromERP As String = "BDMaximoDetalleCaroneERP"
        Public Const FIELD_idReportCaroneERP As String = "BDIdReportCaroneERP"
        Public Const FIELD_SP As String = "BDProcedure20"
        Public Const FIELD_BLOQUEDETALLE As String = "BDBloqDet20"
        Public Const FIELD_VISTADETALLE As String = "BDVistaDet20"
        Public Const FIELD_ColumnaNumDoc As String = "ColNumDoc20"
        Public Const FIELD_ALLOWZEROS As String = "AllowZeros"
        Public Const FIELD_MOSTRARDIVISAENBP As String = "MostrarDivisaEnBP"
        Public Const FIELD_PIVOTDETAIL As String = "PivotDetail"
        ' Sentencias: se completan con el Id del tablero (y la comilla y el fin de instrucción).
        Public Const SP_GET_X_ID As String = "SELECT * FROM CONF20 WHERE BDId20 = "
        ''' <summary>
        ''' Unlike SP_GET_X_ID, this text ends in an opening quote, so the caller must append the
        ''' Id, then CATcomillamail and CATfinstr; for Id 7 the result is UPDATE CONF20 SET Estatus
        ''' = 'I' WHERE BDId20 = '7';. The row is kept and only its Estatus changes.
        ''' </summary>
        Public Const SP_DELETE_LOGIC As String = "UPDATE CONF20 SET Estatus = 'I' WHERE BDId20 = '"
    End Class

    ''' <summary>
    ''' Niveles (columnas) de un tablero: tabla confignivel.
    ''' </summary>
    Public Class DashboardStruct
        Public Const TABLE_NAME As String = "confignivel"
        ''' <summary>
        ''' Field_level holds the column name Orden; the SQL constants below all select confignivel
        ''' rows by the Tablero column.
        ''' </summary>
        Public Const Field_level As String = "Orden"
        ' Filtros por tipo de nivel (confignivel.Tipo).
        Public Const Field_levelhep As String = "Tipo = 'NIVEL'"
        ''' <summary>
        ''' These are complete conditions, with column, operator and quoted value, rather than bare
        ''' column names, so they can be used as filter text without adding quotes.
        ''' </summary>
        Public Const Field_levelDeptos As String = "Tipo = 'DPTO'"
        Public Const Field_levelDatos As String = "Tipo = 'DATA'"
        Public Const Field_levelFormulas As String = "Tipo = 'FORMULA'"
        Public Const SP_GET As String = "SELECT * FROM confignivel WHERE Tablero = "
        ''' <summary>
        ''' Like SP_DELETE_LOGIC below, this ends in an opening quote and needs the dashboard id,
        ''' CATcomillamail and CATfinstr appended; it removes the level rows, while SP_DELETE_LOGIC
        ''' only sets their Estatus to 'I'.
        ''' </summary>
        Public Const Field_SP_DELETE_BY_IDTAB As String = "DELETE FROM confignivel WHERE Tablero = '"
        Public Const SP_DELETE_LOGIC As String = "UPDATE confignivel SET Estatus = 'I' WHERE Tablero = '"
    End Class

    ''' <summary>
    ''' Columnas de la configuración de renglones de un tablero.
    ''' </summary>
    Public Class DashStruct
        ''' <summary>
        ''' Only column names are held here, with no table name, so the table they are read from is
        ''' decided by the code that uses them.
        ''' </summary>
        Public Const Field_Nombre As String = "Nombre"
        Public Const Field_depto As String = "Departamento"
        Public Const Field_Acumulador As String = "Acumulador"
        Public Const Field_Agrupacion As String = "Agrupacion"
        Public Const Field_AccountSegment As String = "AccountSegment"
        Public Const Field_ShowAccumulated As String = "ShowAccumulated"
        Public Const Field_dataSource As String = "DataSource"
        Public Const Field_dataSourceAccumulator As String = "DataSourceAccumulator"
    End Class

    ''' <summary>
    ''' Columnas de la presentación de un tablero.
    ''' </summary>
    Public Class REPORTE_TAB_ENC
        Public Const Field_Cta As String = "Cta"
        Public Const Field_descripL2 As String = "DescripL2"
        Public Const Field_Lay_Out As String = "Lay_Out"
        Public Const Field_CodLayOut As String = "CodLayOut"
        Public Const Field_ListaGrupos As String = "ListaGrupos"
    End Class

    ''' <summary>
    ''' Tipo de renglón de la presentación: encabezado.
    ''' </summary>
    Public Class ENC
        Public Const ConstLayOut As String = "ENC"
    End Class

    ''' <summary>
    ''' Mensajes del tablero de control.
    ''' </summary>
    Public Module ModTableroTexts
        ''' <summary>
        ''' Both titles hold the same text, so either one gives the same message box caption.
        ''' </summary>
        Public Const CATbErrortitle As String = "Tablero de control"
        Public Const CATbErrorDashBoard As String = "Tablero de control"
        Public Const CATbErrorAlGetConf As String = "Error al obtener la configuración del tablero en "
        Public Const CATbErrorLeerConfiguracion As String = "No se pudo leer la configuración del tablero."
        Public Const MsgTitleInfo As String = "Información"
        Public Const ErrorConfFile As String = "No se encontró el archivo de configuración del tablero."
        Public Const msgErrorFileDeptl As String = "El archivo de configuración de departamentos no es válido."
        ''' <summary>
        ''' CATcomillamail and CATfinstr close the statements that end in an opening quote, such as
        ''' SP_DELETE_LOGIC: the quote ends the Id value and the semicolon ends the instruction.
        ''' </summary>
        Public Const CATcomillamail As String = "'"
        Public Const CATfinstr As String = ";"
    End Module
End Namespace
