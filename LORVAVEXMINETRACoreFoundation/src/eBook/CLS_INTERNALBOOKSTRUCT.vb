' Makes sure the eBook template database holds an internal template for a given book name, and
' that the template's field definitions are complete. checkBookStruct gets the template id from
' getInternalBookId. If the id exists, validateFieldsDefinition adds any catalogued fields that
' STC_CAM_DOC lacks. Otherwise createInternalBook inserts a template, a block, default header
' controls, detail grid columns and a batch of ENC_DOC/DET_DOC statements. Every field list comes
' from getColumnsOfStcBook, a per-book catalog, and getDefinitionFieldsOfDdl flattens it to
' "name|type|size" items joined by commas. The instance counter intAux is shared by the header and
' detail passes, and most methods show errors in message boxes instead of rethrowing them.
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
Public Class CLS_INTERNALBOOKSTRUCT
    ''' <summary>
    ''' Source of checkbox letters, read as Chr(65 + intAux) and incremented after each use. It is
    ''' never reset inside an instance, so the detail pass continues the lettering where the header
    ''' pass stopped. Since checkBookStruct builds a fresh instance on every call, lettering
    ''' restarts at "A" for each book.
    ''' </summary>
    Private intAux As Integer = 0

    ''' <summary>
    ''' Shared entry point. An id above zero sends the book to field validation; zero or less,
    ''' including the 0 that getInternalBookId yields when its lookup fails or finds nothing, sends
    ''' it to full creation.
    ''' </summary>
    Public Shared Sub checkBookStruct(ByVal bookName As String)
        Dim idBook As Integer
        ' createInternalBook and validateFieldsDefinition are instance methods and depend on
        ' intAux. A new object per call keeps checkbox letters from leaking between books.
        Dim log As New CLS_INTERNALBOOKSTRUCT()
        Try
            ' AndAlso keeps CONN_STRING_BOOK from being read when CONFIG is Nothing; the same
            ' guard is repeated in the public methods because each can be called on its own.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK <> String.Empty Then
                idBook = getInternalBookId(bookName)
                If idBook > 0 Then
                    Call log.validateFieldsDefinition(bookName)
                Else
                    Call log.createInternalBook(bookName)
                End If
            Else
                MessageBox.Show("No hay conexión establecida con la base de datos de plantillas (eBook).",
                                "Mensaje de Validación...", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' The exception is reported and swallowed, so the caller cannot tell whether the book
            ' was created or validated.
            MessageBox.Show("Se presento un error en el metodo " & ex.TargetSite.Name & "." &
                            Chr(13) & ex.Message, "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts in a fixed order because each id feeds the next step: the template id goes into the
    ''' block, and both ids go into the default fields and the SQL batch. A non-positive id from
    ''' either insert stops the process with a message, before any field rows are written.
    ''' </summary>
    Public Sub createInternalBook(ByVal BookName As String)
        Dim query As String
        Dim paramStc As String = String.Empty
        Dim paramStcDet As String = String.Empty
        Try
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Dim plantilla As New CLS_PLANTILLA()
                plantilla.DESC_DOC = BookName
                Dim idPlantilla As Integer = plantilla.insert()
                If idPlantilla <= 0 Then
                    MessageBox.Show("No se creo la plantilla")
                Else
                    Dim bloque As New CLS_BLOQUE()
                    bloque.CVE_DOC = idPlantilla
                    bloque.DES_BLOQ = BookName
                    bloque.INTERNO = True
                    Dim idBlock As Integer = bloque.insert()
                    If idBlock <= 0 Then
                        MessageBox.Show("No se creo la Estructura")
                    Else
                        ' Registers the header controls and detail grid columns for the new
                        ' template before the SQL batch below is built and run.
                        Call defaultValidationFields(BookName, idPlantilla, idBlock)
                        ' For ProceedingsRecordType this gives
                        ' "LEVEL|int|,PROCEEDINGS_DESCRIPTION|varchar|max,RECORD_TYPE|varchar|5,EXPEDIENTE|numeric|20".
                        ' For a book or table without catalog entries it gives an empty string.
                        paramStc = getDefinitionFieldsOfDdl(BookName, "ENC_DOC")
                        paramStcDet = getDefinitionFieldsOfDdl(BookName, "DET_DOC")
                        ' An empty paramStc makes IIf drop the leading comma, so with idBlock 7
                        ' the line reads "INSERT INTO ENC_DOC (7, " followed by
                        ' bloque.sqlCamposENC and ")". Each statement ends in vbCrLf so the three
                        ' can run as one batch.
                        query = "INSERT INTO ENC_DOC (" & idBlock & ", " & bloque.sqlCamposENC & IIf(paramStc.Trim() <> String.Empty, "," & paramStc, String.Empty) & ")" & vbCrLf
                        query &= "INSERT INTO DET_DOC (" & idBlock & ", " & bloque.sqlCamposDET & IIf(paramStcDet.Trim() <> String.Empty, "," & paramStcDet, String.Empty) & ")" & vbCrLf
                        ' Generacion del Campo Recurso
                        query &= "INSERT INTO DET_DOC (CVE_DOC, CVE_BLOQ, CVE_CAM, SEQ, DESC_TRAB, MUL) VALUES (" & idPlantilla & "," & idBlock & ", " & idBlock & ", " & idBlock & ", NULL, NULL)"
                        ' All three statements go out in a single call; any SQL error lands in the
                        ' Catch below and is only shown, not rethrown.
                        Call SqlHelper.ExecuteNonQuery(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                    End If
                End If
            Else
                MessageBox.Show("No hay conexión establecida con la base de datos de plantillas (eBook).",
                                "Mensaje de Validación...", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Se presento un error en el metodo " & ex.TargetSite.Name & "." &
                            Chr(13) & ex.Message, "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Default Validation Fields"
    ''' <summary>
    ''' Header first, then detail. The order matters because both passes share intAux, so detail
    ''' checkbox letters follow those assigned in the header.
    ''' </summary>
    Private Sub defaultValidationFields(ByVal bookName As String, ByVal plantillaId As Integer, ByVal bloqueId As Integer)
        Call defaultValidationFieldsENC(bookName, plantillaId, bloqueId)
        Call defaultValidationFieldsDET(bookName, plantillaId, bloqueId)
    End Sub

    ''' <summary>
    ''' Creates one CLS_ControlBase per catalogued header field and lays the controls out in
    ''' columns. Each field gets a position, a tab index and, for numeric types, a checkbox letter.
    ''' Rows missing CVE_CAM or NOM_PRO are skipped.
    ''' </summary>
    Private Sub defaultValidationFieldsENC(ByVal bookName As String, ByVal plantillaId As Integer, ByVal bloqueId As Integer)
        Dim campo As CLS_ControlBase
        Dim dtStruc As DataTable
        Dim drStc As DataRow
        ' Layout starts at (5,5). Each stored control moves Y down by 20, and once Y passes 220 it
        ' wraps to a new column 300 to the right. Y runs 5, 25, …, 205, so a column holds 11
        ' controls; the 12th goes to (305,5).
        Dim acumOfsetX As Integer = 5
        Dim acumOfsetY As Integer = 5
        ' Counts only controls that were really inserted; multiplied by 4 it gives tab indexes 0,
        ' 4, 8, ….
        Dim currentTabIndex As Integer = 0

        Try
            dtStruc = getColumnsOfStcBook(bookName, "ENC_DOC")
            If dtStruc IsNot Nothing AndAlso dtStruc.Rows.Count > 0 Then
                For Each drStc In dtStruc.Rows
                    If drStc("CVE_CAM").ToString().Trim() <> String.Empty AndAlso
                       drStc("NOM_PRO").ToString().Trim() <> String.Empty Then
                        campo = New CLS_ControlBase()
                        ' Fixed settings for particular book/field pairs replace the type mapping.
                        ' Both sides are trimmed and uppercased, so the book name matches
                        ' regardless of case.
                        If bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "PROCEEDINGS_DESCRIPTION" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.esCampoBase = "true"
                            campo.Obligatorio = "false"
                            campo.SoloLectura = "true"
                            campo.Longitud = 4000
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "RECORD_TYPE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.esCampoBase = "false"
                            campo.Obligatorio = "false"
                            campo.SoloLectura = "true"
                            campo.Longitud = 1000
                        ElseIf bookName.Trim().ToUpper() = "GeospatialCoverage".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "FUNCIONALENC" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.esCampoBase = "false"
                            campo.Longitud = 500
                        Else
                            ' Maps the SQL type name to a control kind. Numeric and bit types all
                            ' become checkboxes, and any type not listed sets no TipoCampo here.
                            Select Case drStc("NOM_PRO").ToString().Trim().ToLower()
                                Case "varchar", "nvarchar", "char"
                                    campo.TipoCampo = "Captura de texto"
                                Case "datetime", "date"
                                    campo.TipoCampo = "Captura fecha calendario"
                                Case "bit", "int", "decimal", "bigint", "smallint", "numeric", "float"
                                    campo.TipoCampo = "CheckBox"
                                    ' Example: for ProceedingsRecordType, LEVEL (int) gets "A" and
                                    ' EXPEDIENTE (numeric) gets "B", which leaves intAux at 2 for
                                    ' the detail pass.
                                    campo.Letra = Chr(65 + intAux)
                                    intAux += 1
                            End Select
                        End If
                        ' The field is stored only when a kind was chosen, either by a special
                        ' case or by the type mapping.
                        If campo.TipoCampo.Trim() <> String.Empty Then
                            campo.ID_Plantilla = plantillaId
                            campo.Nombre = drStc("CVE_CAM").ToString().Trim()
                            campo.Descripcion = drStc("NOM_CAM").ToString().Trim()
                            campo.TabIndex = currentTabIndex * 4
                            ' The check runs before the location is assigned, so a control never
                            ' gets a Y above 220.
                            If acumOfsetY > 220 Then
                                acumOfsetY = 5
                                acumOfsetX += 300
                            End If
                            campo.Location = New Point(acumOfsetX, acumOfsetY)
                            ' String comparison: checkbox letters "A" through "T" (intAux 0 to 19)
                            ' pass. The 21st checkbox gets "U" and is rejected with a message, and
                            ' intAux has already moved on.
                            If campo.Letra <= "T" Then
                                ' Y and the tab index move only when Insert returns a positive id,
                                ' so the next field reuses the slot of a failed insert.
                                If campo.Insert() > 0 Then
                                    acumOfsetY += 20
                                    currentTabIndex += 1
                                End If
                            Else
                                MessageBox.Show("Numero de columnas mayor a lo establecido.")
                            End If
                        End If
                        campo = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Concat("Se presento un error en el método ", ex.TargetSite.Name, "." & Chr(13), ex.Message), "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the header pass, but it builds CLS_GridColumnBase grid columns with no screen
    ''' layout and stores them through Insert_. The fixed lengths below are set apart from the
    ''' TAM_PRO values in getColumnsOfStcBook, so changing one leaves the other as it was.
    ''' </summary>
    Private Sub defaultValidationFieldsDET(ByVal bookName As String, ByVal plantillaId As Integer, ByVal bloqueId As Integer)
        Dim campo As CLS_GridColumnBase
        Dim dtStruc As DataTable
        Dim drStc As DataRow
        Dim currentTabIndex As Integer = 0

        Try
            dtStruc = getColumnsOfStcBook(bookName, "DET_DOC")
            If dtStruc IsNot Nothing AndAlso dtStruc.Rows.Count > 0 Then
                For Each drStc In dtStruc.Rows
                    If drStc("CVE_CAM").ToString().Trim() <> String.Empty AndAlso
                       drStc("NOM_PRO").ToString().Trim() <> String.Empty Then
                        campo = New CLS_GridColumnBase()
                        ' These seven special cases apply only to ProceedingsRecordType detail
                        ' fields and fix both kind and Longitud; SERIES and UNINIVEL still go
                        ' through the type mapping.
                        If bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "DOCUMENTO" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 20
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "TYPE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 50
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "SUBSERIE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 50
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "NORTHLATITUDE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 20
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "WESTLONGITUDE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 10
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "SOUTHLATITUDE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 30
                        ElseIf bookName.Trim().ToUpper() = "ProceedingsRecordType".Trim().ToUpper() AndAlso drStc("CVE_CAM").ToString().Trim().ToUpper() = "EASTLONGITUDE" Then
                            campo.TipoCampo = "Captura de texto"
                            campo.Longitud = 1000
                        Else
                            ' Same mapping as the header pass; types not listed leave the column
                            ' unstored.
                            Select Case drStc("NOM_PRO").ToString().Trim().ToLower()
                                Case "varchar", "nvarchar", "char"
                                    campo.TipoCampo = "Captura de texto"
                                Case "datetime", "date"
                                    campo.TipoCampo = "Captura fecha calendario"
                                Case "bit", "int", "decimal", "bigint", "smallint", "numeric", "float"
                                    campo.TipoCampo = "CheckBox"
                                    ' Letters continue from the header: for ProceedingsRecordType,
                                    ' UNINIVEL (bigint) gets "C", after LEVEL "A" and EXPEDIENTE
                                    ' "B".
                                    campo.Letra = Chr(65 + intAux)
                                    intAux += 1
                            End Select
                        End If
                        If campo.TipoCampo.Trim() <> String.Empty Then
                            campo.ID_Plantilla = plantillaId
                            campo.Nombre = drStc("CVE_CAM").ToString().Trim()
                            campo.Descripcion = drStc("NOM_CAM").ToString().Trim()
                            ' Tab indexes restart at 0 for detail columns and step by 4, moving
                            ' only after a successful Insert_.
                            campo.TabIndex = currentTabIndex * 4
                            ' Same limit as the header pass; header and detail checkboxes together
                            ' can use only the letters "A" through "T".
                            If campo.Letra <= "T" Then
                                If campo.Insert_() > 0 Then
                                    currentTabIndex += 1
                                End If
                            Else
                                MessageBox.Show("Numero de columnas mayor a lo establecido.")
                            End If
                        End If
                        campo = Nothing
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Concat("Se presento un error en el método ", ex.TargetSite.Name, "." & Chr(13), ex.Message), "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Hardcoded catalog of default fields for each book and table. Book and table names are
    ''' trimmed and uppercased before matching. An unknown book or table, or a DET_DOC case with no
    ''' rows, returns the empty four-column table. After an exception the function returns Nothing,
    ''' which callers check for.
    ''' </summary>
    Private Function getColumnsOfStcBook(ByVal bookName As String, ByVal tableName As String) As DataTable
        Dim dtRet As New DataTable()
        Dim dr As DataRow
        Dim bookKey As String
        Dim tableKey As String

        Try
            ' Column contract read by every caller: CVE_CAM is the field key, NOM_CAM its label,
            ' NOM_PRO the SQL type name and TAM_PRO the size text, empty for types without a size.
            dtRet.Columns.Add("CVE_CAM", GetType(String))
            dtRet.Columns.Add("NOM_CAM", GetType(String))
            dtRet.Columns.Add("NOM_PRO", GetType(String))
            dtRet.Columns.Add("TAM_PRO", GetType(String))
            bookKey = bookName.Trim().ToUpper()
            ' Comparing two uppercased strings makes the book name match case-insensitively;
            ' PROCEEDINGS_STRUCTURE further down is written already uppercased for the same
            ' effect.
            If bookKey = "ProceedingsRecordType".Trim().ToUpper() Then
                tableKey = tableName.Trim().ToUpper()
                Select Case tableKey
                    Case "ENC_DOC"
                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "LEVEL"
                        dr("NOM_CAM") = "LEVEL"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "PROCEEDINGS_DESCRIPTION"
                        dr("NOM_CAM") = "Consecutivo del campo"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "max"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "RECORD_TYPE"
                        dr("NOM_CAM") = "RECORDTYPE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "5"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "EXPEDIENTE"
                        dr("NOM_CAM") = "NumeroExpediente"
                        dr("NOM_PRO") = "numeric"
                        dr("TAM_PRO") = "20"
                        dtRet.Rows.Add(dr)

                    Case "DET_DOC"
                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "SERIES"
                        dr("NOM_CAM") = "SERIES"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "DOCUMENTO"
                        dr("NOM_CAM") = "DOCUMENTO"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "20"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "TYPE"
                        dr("NOM_CAM") = "TYPE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "SUBSERIE"
                        dr("NOM_CAM") = "SUBSERIE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "NORTHLATITUDE"
                        dr("NOM_CAM") = "NORTHLATITUDE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "20"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "WESTLONGITUDE"
                        dr("NOM_CAM") = "WESTLONGITUDE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "10"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "SOUTHLATITUDE"
                        dr("NOM_CAM") = "SOUTHLATITUDE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "30"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "EASTLONGITUDE"
                        dr("NOM_CAM") = "EASTLONGITUDE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "5"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "UNINIVEL"
                        dr("NOM_CAM") = "UNINIVEL"
                        dr("NOM_PRO") = "bigint"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                End Select
            ElseIf bookKey = "GeospatialCoverage".Trim().ToUpper() Then
                ' GeospatialCoverage has only header fields; its DET_DOC case adds nothing, so
                ' creation registers no detail columns for it.
                Select Case tableName.Trim().ToUpper()
                    Case "ENC_DOC"
                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "LEVEL"
                        dr("NOM_CAM") = "LEVEL"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "BOOK_TYPE"
                        dr("NOM_CAM") = "Book_type"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "FUNCIONALENC"
                        dr("NOM_CAM") = "RECORDTYPE"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "100"
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "VOCAB_TIME"
                        dr("NOM_CAM") = "Vocabulary time"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                    Case "DET_DOC"
                End Select
            ElseIf bookKey = "Cataloging".Trim().ToUpper() Then
                ' Cataloging also defines only header fields: KEY as an int checkbox and VALUE as
                ' text.
                Select Case tableName.Trim().ToUpper()
                    Case "ENC_DOC"
                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "KEY"
                        dr("NOM_CAM") = "Key"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "VALUE"
                        dr("NOM_CAM") = "Value"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                    Case "DET_DOC"
                End Select
            ElseIf bookKey = "PROCEEDINGS_STRUCTURE" Then
                ' Three int fields here become checkboxes in the header pass, and RECORD_SOURCE
                ' becomes a text field.
                Select Case tableName.Trim().ToUpper()
                    Case "ENC_DOC"
                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "ABBREVIATEDTITLE"
                        dr("NOM_CAM") = "Abbreviated Title"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "ALTERNATETITLE"
                        dr("NOM_CAM") = "Alternate Title"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "CONFERENCE"
                        dr("NOM_CAM") = "Conference"
                        dr("NOM_PRO") = "int"
                        dr("TAM_PRO") = String.Empty
                        dtRet.Rows.Add(dr)

                        dr = dtRet.NewRow()
                        dr("CVE_CAM") = "RECORD_SOURCE"
                        dr("NOM_CAM") = "Record Source"
                        dr("NOM_PRO") = "varchar"
                        dr("TAM_PRO") = "50"
                        dtRet.Rows.Add(dr)

                    Case "DET_DOC"
                End Select
            End If
            ' Assigned only when everything before it succeeded; otherwise the function returns
            ' its default, Nothing.
            getColumnsOfStcBook = dtRet
        Catch ex As Exception
            MessageBox.Show(String.Concat("Se presento un error en el método ", ex.TargetSite.Name, "." & Chr(13), ex.Message), "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Flattens the catalog for a book and table into "CVE_CAM|NOM_PRO|TAM_PRO" items joined by
    ''' commas. Cataloging/ENC_DOC, for example, gives "KEY|int|,VALUE|varchar|50". It returns an
    ''' empty string when there are no rows or an error occurs.
    ''' </summary>
    Private Function getDefinitionFieldsOfDdl(ByVal bookName As String, ByVal tableName As String) As String
        Dim dr As DataRow
        Dim dt As DataTable
        Dim acumStcDdl As String = String.Empty
        Dim strRet As String = String.Empty
        Try
            dt = getColumnsOfStcBook(bookName, tableName)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    If dr("CVE_CAM").ToString().Trim() <> String.Empty AndAlso
                       dr("NOM_PRO").ToString().Trim() <> String.Empty Then
                        ' An empty accumulator means this is the first item, which gets no comma.
                        ' The same format is built in validateFieldsDefinition and handed to
                        ' dbo.DEFINICTAL.
                        acumStcDdl &= IIf(acumStcDdl.Trim() = String.Empty,
                                          dr("CVE_CAM").ToString().Trim() & "|" & dr("NOM_PRO").ToString().Trim() & "|" & dr("TAM_PRO").ToString().Trim(),
                                          "," & dr("CVE_CAM").ToString().Trim() & "|" & dr("NOM_PRO").ToString().Trim() & "|" & dr("TAM_PRO").ToString().Trim())
                    End If
                Next
            End If
            strRet = acumStcDdl
        Catch ex As Exception
            MessageBox.Show("Se presento un error en el metodo " & ex.TargetSite.Name & "." &
                            Chr(13) & ex.Message, "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return strRet
    End Function
#End Region

    ''' <summary>
    ''' Returns the CVE_DOC of the template whose DESC_DOC equals the given name, with single quotes
    ''' doubled before the name goes into the SQL text. ISNULL maps a null key to 0. When the config
    ''' is missing, or an exception is caught, the function ends without Return and yields the
    ''' Integer default, 0.
    ''' </summary>
    Public Shared Function getInternalBookId(ByVal bookName As String) As Integer
        Dim result As Integer = 0
        Try
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Dim sqlQuery As String = "SELECT ISNULL(C.CVE_DOC, 0) FROM CAT_DOC C WHERE C.DESC_DOC = '" & Replace(bookName, "'", "''") & "'"
                result = CInt(SqlHelper.ExecuteScalar(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))
                Return result
            Else
                MessageBox.Show("No hay conexión establecida con la base de datos de plantillas (eBook).",
                                "Mensaje de Validación...", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Se presento un error en el metodo " & ex.TargetSite.Name & "." &
                            Chr(13) & ex.Message, "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

#Region "Validate field structure"
    ''' <summary>
    ''' Adds catalogued fields that are missing from STC_CAM_DOC for an existing template. Header
    ''' fields are matched against rows keyed by the template id, and detail fields against rows
    ''' keyed by the block id. Only the presence of a CVE_CAM is checked, so a field that exists
    ''' with another type or size is left as it is.
    ''' </summary>
    Private Sub validateFieldsDefinition(ByVal bookName As String)
        Dim dt As DataTable
        Dim dtStc As DataTable
        Dim dtCampos As DataTable
        Dim dr As DataRow
        Dim drDet As DataRow
        Dim rows As DataRow()
        Dim result1 As String = String.Empty
        Dim sqlQuery As String

        Try
            ' The name is trimmed here before lookup, while getInternalBookId uses it exactly as
            ' passed.
            sqlQuery = "SELECT * FROM CAT_DOC C WHERE C.DESC_DOC = '" & Replace(bookName.Trim(), "'", "''") & "'"
            dtStc = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            If dtStc IsNot Nothing AndAlso dtStc.Rows.Count > 0 Then
                ' Only the first matching CAT_DOC row is used. A NULL CVE_DOC or CVE_BLOQ becomes
                ' an empty string through DBNull.ToString and leads to the message further down.
                Dim idPlantilla As String = dtStc.Rows(0)("CVE_DOC").ToString().Trim()
                Dim idBloque As String = dtStc.Rows(0)("CVE_BLOQ").ToString().Trim()
                If idPlantilla.Trim() <> String.Empty AndAlso idBloque.Trim() <> String.Empty Then
                    dt = Me.getColumnsOfStcBook(bookName, "ENC_DOC")
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        sqlQuery = "SELECT CVE_CAM FROM STC_CAM_DOC WHERE CVE_DOC = '" & idPlantilla & "'"
                        dtCampos = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                        ' Leaving here also skips the detail check below.
                        If dtCampos Is Nothing Then
                            Exit Sub
                        End If
                        For Each dr In dt.Rows
                            If dr("CVE_CAM").ToString().Trim() <> String.Empty AndAlso
                               dr("NOM_PRO").ToString().Trim() <> String.Empty Then
                                ' An exact CVE_CAM match in the current STC_CAM_DOC rows means the
                                ' field is already defined; no match puts it in the list to
                                ' insert.
                                rows = dtCampos.Select("CVE_CAM = '" & dr("CVE_CAM").ToString().Trim() & "'", String.Empty, DataViewRowState.CurrentRows)
                                If rows.Length = 0 Then
                                    ' If only EXPEDIENTE is missing for ProceedingsRecordType,
                                    ' result1 becomes "EXPEDIENTE|numeric|20".
                                    result1 &= IIf(result1.Trim() = String.Empty, dr("CVE_CAM").ToString().Trim() & "|" & dr("NOM_PRO").ToString().Trim() & "|" & dr("TAM_PRO").ToString().Trim(),
                                                   "," & dr("CVE_CAM").ToString().Trim() & "|" & dr("NOM_PRO").ToString().Trim() & "|" & dr("TAM_PRO").ToString().Trim())
                                End If
                            End If
                        Next
                        If result1.Trim() <> String.Empty Then
                            ' All missing fields go in with one INSERT … SELECT. dbo.DEFINICTAL
                            ' receives the pipe/comma list and supplies CVE_CAM, NOM_PRO and
                            ' TAM_PRO, and the template id is added as a literal value.
                            sqlQuery = "INSERT INTO STC_CAM_DOC (CVE_DOC, CVE_CAM, NOM_PRO, TAM_PRO) SELECT " & idPlantilla &
                                       ", CVE_CAM, NOM_PRO, TAM_PRO FROM dbo.DEFINICTAL('" & result1 & "')"
                            Call LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                        End If
                    End If
                    ' Cleared so the detail list does not carry over header entries.
                    result1 = String.Empty
                    dt = Me.getColumnsOfStcBook(bookName, "DET_DOC")
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Detail definitions are looked up and stored under the block id in the
                        ' CVE_DOC column, which keeps them apart from the header rows.
                        sqlQuery = "SELECT CVE_CAM FROM STC_CAM_DOC WHERE CVE_DOC = '" & idBloque & "'"
                        dtCampos = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                        If dtCampos Is Nothing Then
                            Exit Sub
                        End If
                        For Each drDet In dt.Rows
                            If drDet("CVE_CAM").ToString().Trim() <> String.Empty AndAlso
                               drDet("NOM_PRO").ToString().Trim() <> String.Empty Then
                                rows = dtCampos.Select("CVE_CAM = '" & drDet("CVE_CAM").ToString().Trim() & "'", String.Empty, DataViewRowState.CurrentRows)
                                If rows.Length = 0 Then
                                    result1 &= IIf(result1.Trim() = String.Empty, drDet("CVE_CAM").ToString().Trim() & "|" & drDet("NOM_PRO").ToString().Trim() & "|" & drDet("TAM_PRO").ToString().Trim(),
                                                   "," & drDet("CVE_CAM").ToString().Trim() & "|" & drDet("NOM_PRO").ToString().Trim() & "|" & drDet("TAM_PRO").ToString().Trim())
                                End If
                            End If
                        Next
                        If result1.Trim() <> String.Empty Then
                            sqlQuery = "INSERT INTO STC_CAM_DOC (CVE_DOC, CVE_CAM, NOM_PRO, TAM_PRO) SELECT " & idBloque &
                                       ", CVE_CAM, NOM_PRO, TAM_PRO FROM dbo.DEFINICTAL('" & result1 & "')"
                            Call LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(sqlQuery, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
                        End If
                    End If
                Else
                    ' The template exists, but it lacks a template or block key, so nothing is
                    ' validated or inserted.
                    MessageBox.Show("La plantilla ya existe, pero faltan campos de validación. Se recomienda depurar y crear la información de validación de la plantilla '" & bookName & "'.")
                End If
            Else
                ' No CAT_DOC row matched the trimmed name.
                MessageBox.Show("No se puede validar los campos definidos, ya que no tiene una estructura definida la plantilla '" & bookName & "'.")
            End If

        Catch ex As Exception
            MessageBox.Show("Se presento un error en el metodo " & ex.TargetSite.Name & "." & Chr(13) & ex.Message,
                            "Mensaje de error...", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
End Class
End Namespace
