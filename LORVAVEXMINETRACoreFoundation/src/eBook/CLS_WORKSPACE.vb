Imports System.Windows.Forms
Imports LORVAVEX.EVRERA

Namespace eBook
''' <summary>
''' Ties one block id to its CLS_BLOQUE, the report found for that block and the current user's
''' saved session. TableName_ points either at the block's TAB_ENC table or, once it exists, at the
''' per-user copy named TAB_ENC plus an underscore plus the user's initials; refresh and
''' ModifyTables rebuild that copy through reconstructEnc and then store the statement and filters
''' through CLS_SESS_WS.Save.
''' </summary>
Public Class CLS_WORKSPACE
    '******************************************************
    '*Definicíón de propiedades 
    '******************************************************
    Public Property TableName() As String
        Get
            Return TableName_
        End Get
        Set(ByVal Value As String)
            TableName_ = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the id passed to the constructor was 0 or less, or when loading threw before
    ''' clsbook was assigned.
    ''' </summary>
    Public ReadOnly Property Book() As CLS_BLOQUE
        Get
            Return clsbook
        End Get
    End Property

    Public ReadOnly Property objReport As CLS_Reportes
        Get
            Return Reportes_
        End Get
    End Property

    ''' <summary>
    ''' Nothing until the constructor finds a saved row for this user and report, or until refresh
    ''' or ModifyTables creates one.
    ''' </summary>
    Public ReadOnly Property objSessWS As CLS_SESS_WS
        Get
            Return Sess_WS
        End Get
    End Property
    '**********************************************************
    '*Declaracion de variables privadas
    '*********************************************************
    Private cveBloque As Integer
    ''' <summary>
    ''' Stays empty when the block id is 0 or less, and getTableStruct then returns Nothing without
    ''' querying.
    ''' </summary>
    Private TableName_ As String = String.Empty
    Private clsbook As CLS_BLOQUE
    Private Reportes_ As CLS_Reportes
    Private Sess_WS As CLS_SESS_WS
    '*********************************************************
    '*Declaración de variables para los nombres de las tablas
    '*********************************************************
    Private TAB_POR_COD_BLQ As String = String.Empty
    ''' <summary>
    ''' Together with TAB_POR_COD_BLQ and the next field, this is filled by
    ''' obtenerBloquesinvolucrados and holds the table text that procesarSentenciasCtrldBloques
    ''' replaces in a query; the three match the level characters '.', 'A' and 'B'.
    ''' </summary>
    Private TAB_POR_SIS_COD_BLQ As String = String.Empty
    Private TAB_POR_SEC_COD_BLQ As String = String.Empty

    '*********************************************************
    '*Constructor 
    '*********************************************************
    Public Sub New(ByVal cve_bloq As Integer)
        Me.cveBloque = cve_bloq
        ' All loading happens here, so the object is complete as soon as it is constructed and no
        ' separate load call is needed.
        Call LoadClasses()
    End Sub


    '*********************************************************
    '*Proceso del constructor
    '*********************************************************
    Private Sub LoadClasses()
        Try
            ' With an id of 0 or less nothing is loaded and every reference field stays Nothing;
            ' refresh would then fail on Reportes_ and show its error message.
            If cveBloque > 0 Then
                clsbook = New CLS_BLOQUE(cveBloque)
                TableName_ = clsbook.TAB_ENC

                ' findByWS may give Nothing; the session lookup below and ModifyTables check for
                ' that before using it.
                Reportes_ = CLS_Reportes.findByWS(cveBloque)

                ' The per-user table decides both the table name and whether a saved session is
                ' looked up; if it is missing, TableName_ keeps the shared table and objSessWS
                ' stays Nothing even when a session row exists.
                If chkifTableExists(Me.clsbook.TAB_ENC + "_" + [GLOBAL].gUsuario.Iniciales) Then

                    TableName_ = Me.clsbook.TAB_ENC + "_" + [GLOBAL].gUsuario.Iniciales

                    If Reportes_ IsNot Nothing Then Sess_WS = CLS_SESS_WS.Find(Reportes_.Id)

                End If
            End If
        Catch ex As Exception
            ' An exception here leaves the fields assigned so far in place, so the object can be
            ' partly loaded.
            MessageBox.Show("Se produjo la siguiente excepción al constructor() en " & ex.TargetSite.Name & ": " & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '*********************************************************
    '*Obtiene la estructura de tabla ws 
    '*********************************************************

    Public Function getTableStruct() As DataTable
        Dim dtbStruct As DataTable = Nothing
        Try
            If TableName_ <> String.Empty AndAlso chkifTableExists(TableName_) Then

                ' The condition 1=2 is never true, so the query returns no rows but still carries
                ' every column, giving the table's structure.
                Dim strQuery As String = "SELECT * FROM " & TableName_ & " where 1=2"

                dtbStruct = DataAccess.SqlHelper.ExecuteDatatable(strQuery, [GLOBAL].CONFIG.CONN_STRING_BOOK)

            End If
        Catch ex As Exception
            MessageBox.Show("Se produjo la siguiente excepción al getTableStruct() en " & ex.TargetSite.Name & ": " & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtbStruct
    End Function

    ''' <summary>
    ''' Asks for filter values when the report has variables, puts them into the report's SQL,
    ''' rebuilds the per-user table and then the shared one, and saves the result as the user's
    ''' session. It returns True when the dialog is cancelled or when Save returns a positive Id,
    ''' which CLS_SESS_WS gives only on a first insert; when a session row already exists Save
    ''' returns 0 and refresh reaches its end, returning False.
    ''' </summary>
    Public Function refresh() As Boolean
        Try
            Dim sqlstatement As String = Reportes_.SentenciaSql,
                dtbVariables As DataTable = Reportes_.dtVariables(),
                ctrl As CTRL_SELFILTRO,
                chain As String = String.Empty

            ' Without variables no dialog is shown and the report's statement is used unchanged.
            If dtbVariables IsNot Nothing AndAlso dtbVariables.Rows.Count > 0 Then

                Using Area As New frmFiltros(dtbVariables)
                Area.ShowDialog()

                If Area.SeleccionOK Then

                    sqlstatement = Replace(sqlstatement, Chr(34), "'") ' obligar al sql a utilizar las comillas simples en lugar de dobles

                    ' obtener parametros segun la cantidad definida en el control flp que contiene los filtros
                    For Each ctrl In Area.pnlAreaTrabajo.Controls
                        If ctrl.tipoCampo = "DATE" Then
                            ' The filter name is upper-cased before the search, and every
                            ' occurrence of it in the statement is replaced by the quoted value;
                            ' dates use ToShortDateString and so follow the current culture's
                            ' format.
                            sqlstatement = Replace(sqlstatement, ctrl.nomFiltro.Trim.ToUpper,
                                                  "'" & ctrl.dtpFiltro.Value.ToShortDateString & "'")

                            ' Each filter adds field|condition|value, and filters after the first
                            ' are preceded by a period; fields Cuenta = 100 and Tipo <> X give
                            ' Cuenta|=|100.Tipo|<>|X. IIf evaluates both branches before choosing
                            ' one.
                            chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.dtpFiltro.Value.ToShortDateString, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.dtpFiltro.Value.ToShortDateString)
                        ElseIf ctrl.tipoCampo = "INTEGER" OrElse ctrl.tipoCampo = "DECIMAL" Then
                            ' Numeric values are also written in quotes, with any single quote in
                            ' the text doubled so it stays inside the literal.
                            sqlstatement = Replace(sqlstatement,
                                                   ctrl.nomFiltro.Trim.ToUpper,
                                                   "'" & Replace(ctrl.txtFiltro.Text.Trim, "'", "''") & "'")

                            chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim)
                        Else
                            sqlstatement = Replace(sqlstatement,
                                      ctrl.nomFiltro.Trim.ToUpper,
                                      "'" & Replace(ctrl.txtFiltro.Text.Trim, "'", "''") & "'")

                            chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim)
                        End If
                    Next
                Else
                    'el usuario no hizo click en aceptar y se cerró el form por lo que no seguimos en el proceso
                    Return True
                End If
                End Using

            End If

            ' The shared table is rebuilt only after the per-user table succeeds, and its own
            ' result is not checked.
            If reconstructEnc(sqlstatement, Me.clsbook.TAB_ENC & "_" & [GLOBAL].gUsuario.Iniciales, Me.clsbook) Then

                reconstructEnc(sqlstatement, Me.clsbook.TAB_ENC, Me.clsbook)

                TableName_ = Me.clsbook.TAB_ENC & "_" & [GLOBAL].gUsuario.Iniciales
                ' A new session has Id 0, so Save inserts a row; an existing one is updated
                ' instead.
                If Me.Sess_WS Is Nothing Then Me.Sess_WS = New CLS_SESS_WS

                With Me.Sess_WS
                    .WSReport_Id = Reportes_.Id
                    ' The report's Cadena goes into Chain and the filter chain into
                    ' FilterSelection; CLS_SESS_WS writes nothing unless Chain and SqlStatement
                    ' are both non-blank.
                    .Chain = Reportes_.Cadena
                    .FilterSelection = chain
                    .SqlStatement = sqlstatement

                    If .Save > 0 Then
                        Return True
                    End If
                End With
            Else
                ' Reached only when rebuilding the per-user table fails; nothing is saved.
                MessageBox.Show("Hubo problemas al intentar reconstruir la tabla del SELECT DIRECCIONADO del reporte", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Se produjo la siguiente excepción al refresh() en " & ex.TargetSite.Name & ": " & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function


    '*********************************************************
    '*Modifica las tablas al momento de instalar un libro ebook
    '* la tabla ws nueva y tabla ws del usuario
    '**********************************************************

    Public Function ModifyTables(CtrlBookInfo As CTRL_REPORTBOOKSINFO) As Boolean
        ' Passing Nothing for SessionId means the dialog never receives one.
        Return ModifyTables(CtrlBookInfo, Nothing)
    End Function

    ''' <summary>
    ''' Shows the report's input dialog, builds the filter chain from its controls, rewrites table
    ''' names in the dialog's query when arg1 and arg2 are given, rebuilds the per-user table and
    ''' saves the session. True is returned only when Save returns a positive Id; cancelling, a
    ''' missing report or a Save of 0 ends with False, either explicitly or as the Boolean default.
    ''' </summary>
    Public Function ModifyTables(CtrlBookInfo As CTRL_REPORTBOOKSINFO, SessionId As String, Optional ByVal arg1 As String = "", Optional ByVal arg2 As String = "") As Boolean
        Dim InputReport As frmInputReportQuestions = Nothing,
            statement As String = String.Empty,
            ctrl As CTRL_SELFILTRO,
            chain As String = String.Empty

        Try
            If Reportes_ IsNot Nothing Then
                InputReport = New frmInputReportQuestions(Reportes_, Reportes_.dtVariables)
                InputReport.CTRL_PNLBOOKINFO = CtrlBookInfo

                ' A SessionId is forwarded only when it is numeric and above zero; otherwise the
                ' dialog's SessionId is not set.
                If SessionId IsNot Nothing AndAlso SessionId.Trim <> String.Empty AndAlso IsNumeric(SessionId) AndAlso CInt(SessionId) > 0 Then
                    InputReport.SessionId = SessionId
                End If

                InputReport.arg1 = arg1
                InputReport.arg2 = arg2
                InputReport.ShowDialog()

                ' When the dialog is not confirmed, nothing else runs and the function returns
                ' False.
                If InputReport.SELECCIONOK Then

                    If InputReport.CTRL_FILTERS IsNot Nothing Then

                        ' obtener parametros segun la cantidad definida en el control flp que contiene los filtros
                        For Each ctrl In InputReport.CTRL_FILTERS.pnlAreaTrabajo.Controls

                            ' Unlike refresh, the values are not put into the statement here; only
                            ' the chain is built, and the query itself comes from the dialog's
                            ' REPORTQUERY.
                            If ctrl.tipoCampo = "DATE" Then


                                chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.dtpFiltro.Value.ToShortDateString, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.dtpFiltro.Value.ToShortDateString)
                            ElseIf ctrl.tipoCampo = "INTEGER" OrElse ctrl.tipoCampo = "DECIMAL" Then

                                chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim)
                            Else

                                chain &= IIf(chain = String.Empty, ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim, "." & ctrl.ObtenerCampo().Text.Trim & "|" & ctrl.ObtenerCondicion().Text.Trim & "|" & ctrl.txtFiltro.Text.Trim)
                            End If
                        Next

                    End If
                    statement = InputReport.REPORTQUERY

                    ' arg1 and arg2 reach procesarSentenciasCtrldBloques as IdTab and idRelForma;
                    ' if either is empty the query comes back unchanged, and the rewritten text is
                    ' stored back in the dialog before it is used.
                    InputReport.REPORTQUERY = Me.procesarSentenciasCtrldBloques(statement, Reportes_.Cadena, arg1, arg2)

                    ' Only the per-user table is rebuilt here; the shared table is left as it is.
                    If reconstructEnc(InputReport.REPORTQUERY, Me.clsbook.TAB_ENC & "_" & [GLOBAL].gUsuario.Iniciales, Me.clsbook) Then

                        TableName_ = Me.clsbook.TAB_ENC & "_" & [GLOBAL].gUsuario.Iniciales
                        If Me.Sess_WS Is Nothing Then Me.Sess_WS = New CLS_SESS_WS

                        With Me.Sess_WS
                            .WSReport_Id = Reportes_.Id
                            .Chain = Reportes_.Cadena
                            .FilterSelection = chain
                            .ActualPrompts = InputReport.CTRL_PNLBOOKPROMPTS.PROMPTSSELECTED

                            'subir la tabla ws con la información requerida según el prompt seleccionado
                            .SqlStatement = InputReport.REPORTQUERY.Trim

                            If .Save > 0 Then
                                Return True
                            End If
                            ' Also shown when the session row already existed, because Save then
                            ' returns 0.
                            MessageBox.Show("La tabla no se pudo crear ", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        End With

                    Else
                        MessageBox.Show("Hubo problemas al intentar reconstruir la tabla SELECT DIRECCIONADO del reporte", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If
                End If
            Else
                ' Without a report no dialog is shown and the function returns False.
                MessageBox.Show("No se encontró un reporte seleccionado, por lo que no se aplicó ningún filtro a la tabla dinámica", "Importante", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Se produjo la siguiente excepción al ModifyTables(CtrlBookInfo) en " & ex.TargetSite.Name & ": " & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including the Return statements inside the Try, so the dialog is
            ' always disposed.
            If InputReport IsNot Nothing Then InputReport.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Replaces the three level tables found by obtenerBloquesinvolucrados with the tables of the
    ''' blocks named by codes from obtenerTabla_FDBs, in the order '.', 'A', 'B'. Each code is
    ''' turned into a block id with GetBloquebyNombre and that block's TAB_ENC is substituted. Any
    ''' Exit Function returns Nothing, not the partly rewritten statement.
    ''' </summary>
    Private Function procesarSentenciasCtrldBloques(sentencia As String, cadenaWS As String, IdTab As String, idRelForma As String) As String
        Dim Cod_FDB_OBRA As String = Nothing,
            Cod_FDB_SISTEMA As String,
            Cod_FDB_SUBSISTEMA As String,
            ClsBloquelocal As CLS_BLOQUE,
            sqlstatement As String = String.Empty,
            new_IdBloq As Integer

        sqlstatement = sentencia
        ' When either argument is missing, the statement is returned as given without any lookup.
        If Not String.IsNullOrEmpty(IdTab) AndAlso Not String.IsNullOrEmpty(idRelForma) Then
            ClsBloquelocal = New CLS_BLOQUE
            new_IdBloq = 0
            Try
                'obtener el archivo que contiene la información del workspace seleccionado (esto contiene el total de bloques que contiene)
                If Not Me.obtenerBloquesinvolucrados(cadenaWS) Then Exit Function

                'Código de la obra (FDBObra)
                '*obtener el código del bloque que se considera obra
                Cod_FDB_OBRA = obtenerTabla_FDBs(".", IdTab, CInt(idRelForma))
                ' obtenerTabla_FDBs gives an empty string when no COD_FDB was found, which stops
                ' the processing here.
                If String.IsNullOrEmpty(Cod_FDB_OBRA) Then
                    MessageBox.Show("No se obtuvo el código de la tabla de obra.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    ' obtener el bloque con el código completo, con este obtendremos su código de bloque
                    new_IdBloq = ClsBloquelocal.GetBloquebyNombre(Cod_FDB_OBRA)
                    ClsBloquelocal = New CLS_BLOQUE(new_IdBloq)

                    ' A block id of 0 means GetBloquebyNombre found no block with that name; the
                    ' replacement runs only for a found block.
                    If new_IdBloq = 0 OrElse ClsBloquelocal Is Nothing Then
                        MessageBox.Show("La tabla " & Cod_FDB_OBRA & " no corresponde a ningún bloque, no se pueden sustituir alias de tablas a través de ella.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    Else
                        'aquí se hace la sustitución
                        sqlstatement = Replace(sqlstatement, TAB_POR_COD_BLQ.ToString.ToUpper, ClsBloquelocal.TAB_ENC)
                    End If
                End If

                'Código del sistema (FDBSistema)
                '* obtener el código de la tabla sistema
                Cod_FDB_SISTEMA = obtenerTabla_FDBs("A", IdTab, CInt(idRelForma))
                ' The sistema step reuses ClsBloquelocal from the previous step only to call
                ' GetBloquebyNombre, then replaces it with the block for the new code.
                If Cod_FDB_SISTEMA Is Nothing Then
                    MessageBox.Show("No se obtuvo el código de la tabla de sistema.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    'obtener el bloque por codigo completo
                    new_IdBloq = ClsBloquelocal.GetBloquebyNombre(Cod_FDB_SISTEMA)
                    'obtener aquí un nuevo objeto bloque con el id obtenido
                    ClsBloquelocal = New CLS_BLOQUE(new_IdBloq)

                    If new_IdBloq = 0 OrElse ClsBloquelocal Is Nothing Then
                        MessageBox.Show("La tabla " & Cod_FDB_SISTEMA & " no corresponde a ningún bloque, no se pueden sustituir alias de tablas a través de ella.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    Else
                        'aquí se hace la sustitución
                        sqlstatement = Replace(sqlstatement, TAB_POR_SIS_COD_BLQ.ToString.ToUpper, ClsBloquelocal.TAB_ENC)
                    End If
                End If

                'Código del subsistema (FDBSubsistema)
                Cod_FDB_SUBSISTEMA = obtenerTabla_FDBs("B", IdTab, CInt(idRelForma))
                If Cod_FDB_SUBSISTEMA Is Nothing Then
                    MessageBox.Show("No se obtuvo el código de la tabla de subsistema.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                Else
                    ' The subsistema code uses constCode B, so for base code XYZ, IdTab 12 and
                    ' idRelForma 3 it is XYZB-123.
                    new_IdBloq = ClsBloquelocal.GetBloquebyNombre(Cod_FDB_SUBSISTEMA)
                    ClsBloquelocal = New CLS_BLOQUE(new_IdBloq)
                    If new_IdBloq = 0 OrElse ClsBloquelocal Is Nothing Then
                        MessageBox.Show("La tabla " & Cod_FDB_SUBSISTEMA & " no corresponde a ningún bloque, no se pueden sustituir alias de tablas a través de ella.", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    Else
                        'aquí se hace la sustitución
                        sqlstatement = Replace(sqlstatement, TAB_POR_SEC_COD_BLQ.ToString.ToUpper, ClsBloquelocal.TAB_ENC)
                    End If
                End If

            Catch ex As Exception
                ' An exception shows its message and the function still returns the statement as
                ' rewritten up to that point.
                MessageBox.Show("Se produjo la siguiente excepción al procesarSentenciasCtrldBloques(a As String, b As String, c As String, d As String) en " & ex.TargetSite.Name & ": " & ex.Message, "Atención", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return sqlstatement
    End Function

    'obtener el codigoFDB
    Private Function obtenerTabla_FDBs(ByVal constCode As String, IdTab As String, idRelForma As Integer) As String
        ' Builds a code from the first COD_FDB value of the RELFTOS block's table: COD_FDB, then
        ' constCode, a hyphen, IdTab and idRelForma, with no separator between the last two;
        ' COD_FDB XYZ, constCode A, IdTab 12 and idRelForma 3 give XYZA-123.
        Dim obra_ As Integer,
            strCodigo As String,
            codigo As String = String.Empty,
            sqlstatement As String = String.Empty,
            Cod_FDB_ As String = String.Empty,
            dtabCodigo As DataTable = Nothing,
            obj As CLS_BLOQUE

        Try
            obra_ = Me.Book.GetBloquebyNombre("RELFTOS")
            obj = New CLS_BLOQUE(obra_)
            sqlstatement = "SELECT * FROM " & obj.TAB_ENC
            ' Only rows whose objplflp, trimmed and upper-cased, contains QRYRELFTOS are read, and
            ' only the first such row is used.
            sqlstatement &= " WHERE Instr(1,UCase(Trim(objplflp)),'QRYRELFTOS') > 0"

            dtabCodigo = DataAccess.SqlHelper.ExecuteDatatable(sqlstatement, [GLOBAL].CONFIG.CONN_STRING_BOOK)

            If dtabCodigo IsNot Nothing AndAlso dtabCodigo.Rows.Count > 0 Then

                Cod_FDB_ = dtabCodigo(0).Item("COD_FDB").ToString.Trim

            End If

        Catch ex As Exception
            MessageBox.Show("Se produjo la siguiente excepción: " & ex.Message)
        End Try

        ' With no COD_FDB found, the code stays empty and the empty string is returned.
        If Cod_FDB_.ToString.Trim <> String.Empty Then
            Try
                codigo = String.Empty
                strCodigo = String.Empty
                strCodigo = Cod_FDB_
                strCodigo = strCodigo & constCode & "-"
                strCodigo &= IdTab
                strCodigo &= idRelForma.ToString.Trim
                codigo = strCodigo.ToString
                codigo = codigo

            Catch ex As Exception
                MessageBox.Show("Se produjo la siguiente excepción: " & ex.Message)
            End Try
        End If

        Return (codigo)
    End Function

    ''' <summary>
    ''' Writes the ws text to a temporary XML file, reads it back into a DataSet and, for each
    ''' TABLA_DINAMICA row, loads the block given by IDTABLA and sets one of the three TAB_POR_
    ''' fields from a level character in the block's DES_BLOQ. Returns True after the file is
    ''' deleted; after an exception it shows the message and returns False, the Boolean default.
    ''' </summary>
    Private Function obtenerBloquesinvolucrados(ws As String) As Boolean
        Dim Workspace_File As String,
            dtToParse As DataSet,
            sFileName As String,
            ClsBloque As CLS_BLOQUE,
            nombre As String,
            nivel As String

        Try
            ' The folder is resolved against the process's current directory, so it depends on
            ' where the application was started, and it is created when absent.
            Workspace_File = IO.Path.Combine(System.Environment.CurrentDirectory, "TSTW_FILES")

            If Not IO.Directory.Exists(Workspace_File) Then IO.Directory.CreateDirectory(Workspace_File)

            sFileName = IO.Path.Combine(Workspace_File, [String].Format("dataTW{0}.xml", "_temp"))
            ' The file name is fixed; an earlier file is deleted first so only this call's text is
            ' read back.
            If IO.File.Exists(sFileName) Then IO.File.Delete(sFileName)

            'Grabar el xml
            LORVAVEX.EVRERA.BusinessLayer.CLS_Xml.WriteXMLString(sFileName, ws)
            dtToParse = New DataSet()
            dtToParse.ReadXml(sFileName)

            If dtToParse IsNot Nothing Then

                If dtToParse.Tables("GENERALES") IsNot Nothing AndAlso dtToParse.Tables("GENERALES").Rows.Count > 0 Then
                    Dim dr As DataRow = dtToParse.Tables("GENERALES").Rows(0)
                    Dim codigoWS As String = dr.Item("CODIGOWS").ToString().Trim()
                End If

                If dtToParse.Tables("TABLA_DINAMICA") IsNot Nothing AndAlso dtToParse.Tables("TABLA_DINAMICA").Rows.Count > 0 Then

                    For Each dr As DataRow In dtToParse.Tables("TABLA_DINAMICA").Rows
                        Dim idtabla As String = dr.Item("IDTABLA").ToString().Trim()
                        ' IDTABLA must convert to an integer, or CInt throws and the whole method
                        ' ends in the Catch.
                        ClsBloque = New CLS_BLOQUE(CInt(idtabla))
                        nombre = ClsBloque.DES_BLOQ
                        nivel = String.Empty
                        ' The level character is the 4th character of a 13-character name or the
                        ' 3rd of a 12-character name; with any other length nivel stays empty and
                        ' the block sets no field. For a 13-character name whose 4th character is
                        ' A, TAB_POR_SIS_COD_BLQ gets its TAB_ENC.
                        If nombre.ToString.Trim.Length = 13 Then
                            nivel = Mid(nombre, 4, 1)
                        End If
                        If nombre.ToString.Trim.Length = 12 Then
                            nivel = Mid(nombre, 3, 1)
                        End If

                        ' When several blocks share a level character, the last row read sets the
                        ' field.
                        If nivel = "." Then
                            Me.TAB_POR_COD_BLQ = ClsBloque.TAB_ENC
                        ElseIf nivel = "A" Then
                            Me.TAB_POR_SIS_COD_BLQ = ClsBloque.TAB_ENC
                        ElseIf nivel = "B" Then
                            Me.TAB_POR_SEC_COD_BLQ = ClsBloque.TAB_ENC
                        End If
                    Next
                End If
            End If

            ' Not reached after an exception, so in that case the temporary file stays on disk.
            IO.File.Delete(sFileName)

            Return True
        Catch ex As Exception
            MessageBox.Show("*Se produjo la siguiente excepción " & ex.Message)
        End Try

    End Function

End Class
End Namespace
