' Lays out one report's book prompts on a work panel and turns what the user types into a
' rewritten report query plus display text. addControl loads the report's prompt rows and builds
' one CTRL_REPPROMPT per row inside PNLPROMPT, then stacks this control below whatever the work
' panel already holds. When the user selects, ExecuteBookTableReplacements validates the typed
' values and builds a book name for each prompt. Where that name is a different book of the same
' template, it swaps table names in MODIFYQUERY, raises Mi_UpdateBooks, and then fills
' PROMPTSSELECTED and the three AditionalInfo values. Both query and display steps rely on the
' enclosing form being a frmInputReportQuestions.
Imports LORVAVEX.EVRERA
Namespace eBook
Public Class CTRL_PNLBOOKPROMPTS
    ''' <summary>
    ''' Book rows that prompts match by MIIPOSCION; ValidBooks only reads a copy of it.
    ''' </summary>
    Private _DTBOOKS As DataTable
    Private _PNLAREATRABAJO As Panel
    ''' <summary>
    ''' Report whose prompt rows addControl loads, so it must be set before addControl runs.
    ''' </summary>
    Private _idReport As Integer
    Private _ReportQuery As String = String.Empty
    ''' <summary>
    ''' Starts equal to the report query, and each successful ValidBooks call rewrites the previous
    ''' result rather than the original, so table swaps build on one another.
    ''' </summary>
    Private _ModifyQuery As String = String.Empty
    ''' <summary>
    ''' Display text rebuilt from scratch by CreatereplaceModifyQuery on every successful selection.
    ''' </summary>
    Private _PromptSelected As String = String.Empty
    ''' <summary>
    ''' These three values are reset together with _PromptSelected and filled from the first three
    ''' looked-up prompt values, counted across all prompts.
    ''' </summary>
    Private _AditionalInfo1 As String = String.Empty
    Private _AditionalInfo2 As String = String.Empty
    Private _AditionalInfo3 As String = String.Empty
    Private dtPrompts As DataTable
    ''' <summary>
    ''' Book ids named by the user, filled by ValidBooks and consumed then cleared by
    ''' CreatereplaceModifyQuery, so ValidBooks must run first.
    ''' </summary>
    Private lstBookInputtedByUser1 As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' Raised only after both prompt and book validation pass, and before the display text is
    ''' rebuilt, so handlers already see the new MODIFYQUERY but still the previous PROMPTSSELECTED
    ''' and AditionalInfo values.
    ''' </summary>
    Public Event Mi_UpdateBooks(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Both query fields start from the same text; only _ModifyQuery is rewritten later.
    ''' </summary>
    Public Sub New(ByVal dtBooks As DataTable, ByVal pnlAreaTrabajo As Panel, ByVal idReport As Integer, ByVal ReportQuery As String)
        InitializeComponent()
        Me._DTBOOKS = dtBooks
        Me._PNLAREATRABAJO = pnlAreaTrabajo
        Me._idReport = idReport
        Me._ReportQuery = ReportQuery
        Me._ModifyQuery = ReportQuery
    End Sub

    Public Property DTBOOKS() As DataTable
        Get
            Return Me._DTBOOKS
        End Get
        Set(ByVal value As DataTable)
            Me._DTBOOKS = value
        End Set
    End Property
    Public Property PNLAREATRABAJO() As Panel
        Get
            Return Me._PNLAREATRABAJO
        End Get
        Set(ByVal value As Panel)
            Me._PNLAREATRABAJO = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only because the id is read only internally, by addControl.
    ''' </summary>
    Public WriteOnly Property idReport() As Integer
        Set(ByVal value As Integer)
            Me._idReport = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this does not reset MODIFYQUERY, which keeps building on its own earlier text.
    ''' </summary>
    Public Property REPORTQUERY() As String
        Get
            Return Me._ReportQuery
        End Get
        Set(ByVal value As String)
            Me._ReportQuery = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the report query with book table names swapped as of the last successful ValidBooks
    ''' call.
    ''' </summary>
    Public ReadOnly Property MODIFYQUERY() As String
        Get
            Return Me._ModifyQuery
        End Get
    End Property

    ''' <summary>
    ''' Prompts are joined with " - " and the values inside one prompt with "_"; for example,
    ''' prompts yielding "A_B" and "C" give "A_B - C".
    ''' </summary>
    Public ReadOnly Property PROMPTSSELECTED() As String
        Get
            Return Me._PromptSelected
        End Get
    End Property

    ''' <summary>
    ''' Looked-up text of the first prompt value with its first five characters dropped.
    ''' </summary>
    Public ReadOnly Property AditionalInfo1() As String
        Get
            Return _AditionalInfo1
        End Get
    End Property

    ''' <summary>
    ''' Looked-up text of the second prompt value with its first three characters dropped.
    ''' </summary>
    Public ReadOnly Property AditionalInfo2() As String
        Get
            Return _AditionalInfo2
        End Get
    End Property

    ''' <summary>
    ''' Whole looked-up text of the third prompt value, or the joined book labels when no third
    ''' value exists and the user named books.
    ''' </summary>
    Public ReadOnly Property AditionalInfo3() As String
        Get
            Return _AditionalInfo3
        End Get
    End Property

    ''' <summary>
    ''' Order matters: prompt rows must be loaded before children are built, height comes from the
    ''' built children, and the position is taken before Me is added so its own height is not
    ''' counted.
    ''' </summary>
    Public Sub addControl()
        Try
            Me.dtPrompts = CLS_CONFIGIMPORTEXCEL.getReportPrompts(Me._idReport)
            Me.Width = Me._PNLAREATRABAJO.Width
            Me.CreatePromptControl()
            Me.AutoHeight()
            ' Places this control directly under the stacked height of the panel's existing
            ' controls.
            Me.Location = New Point(0, Me.GetHeightControls)
            Me._PNLAREATRABAJO.Controls.Add(Me)
        Catch ex As Exception
            MessageBox.Show("[MODULE addControl]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the full selection in interactive mode, keeping a wait cursor until it finishes or
    ''' fails.
    ''' </summary>
    Private Sub btnSelect(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_SELECT.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            ExecuteBookTableReplacements(True)
        Catch ex As Exception
            MessageBox.Show("[EVENT btnSelect]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the form's upper panel without validating or touching the query.
    ''' </summary>
    Private Sub btnNoSelect(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_NOSELECT.Click
        CType(Me.FindForm, frmInputReportQuestions).PNL_SUPERIOR.Enabled = True
    End Sub
    ''' <summary>
    ''' InteractiveMode only controls the confirmation message box, so callers can run the same
    ''' pipeline silently.
    ''' </summary>
    Public Sub ExecuteBookTableReplacements(ByVal InteractiveMode As Boolean)
        Try
            Dim HasValidPrompts As Boolean = ValideditPrompts()
            If HasValidPrompts Then
                Dim BooksAreValid As Boolean = ValidBooks()
                If BooksAreValid Then
                    ' Handlers run before CreatereplaceModifyQuery, which needs the book ids that
                    ' ValidBooks just collected.
                    RaiseEvent Mi_UpdateBooks(Me, New System.EventArgs)
                    CreatereplaceModifyQuery()
                    If InteractiveMode Then
                        MessageBox.Show("Libros Correctamente cargados")
                    End If
                End If
                ' The upper panel is re-enabled whenever prompts validate, even when book
                ' validation failed.
                CType(Me.FindForm, frmInputReportQuestions).PNL_SUPERIOR.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show("[COMPLEMENTOS]" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' For every prompt it builds a book name from the typed values; when that name is a different
    ''' book sharing the original's template, it swaps the original's header and detail table names
    ''' for the new book's in the query. Any unknown or incompatible book stops the loop with False
    ''' before _ModifyQuery is assigned, so the query stays unchanged while the id list may already
    ''' be partly filled.
    ''' </summary>
    Private Function ValidBooks() As Boolean
        Dim TxtBton As String
        Dim drsBook As DataRow
        Dim ctrl As Control
        Dim drs() As DataRow
        Dim IntBook As Integer
        Try
            TxtBton = String.Empty
            ' Ids from an earlier selection must not leak into this one.
            lstBookInputtedByUser1.Clear()
            Dim strModifyQuery As String = Me._ModifyQuery
            Dim dtBooksModify As DataTable = DTBOOKS.Copy
            For Each ctrl In PNLPROMPT.Controls

                If (GetType(CTRL_REPPROMPT).Equals(ctrl.GetType())) Then
                    ' Each prompt control finds its book row by matching its idBook against
                    ' MIIPOSCION, and only the first match is used.
                    drs = dtBooksModify.Select("MIIPOSCION=" & CType(ctrl, CTRL_REPPROMPT).idBook, String.Empty, DataViewRowState.CurrentRows)

                    If drs.Length > 0 Then
                        drsBook = drs(0)
                        TxtBton = VALGETTEXTBUTTONS(drsBook.Item("MIIID"), CType(ctrl, CTRL_REPPROMPT))
                        ' A blank generated name, or a row whose MIIL1 equals this control's Name
                        ' ignoring case and surrounding spaces, is left as it is.
                        If TxtBton.Trim <> String.Empty AndAlso drsBook.Item("MIIL1").ToString().Trim().ToUpper() <> [Name].Trim().ToUpper() Then

                            ' Single quotes are doubled so the name is a valid DataTable filter
                            ' literal. A name already present as MNDOBRA needs no rewrite.
                            Dim drsModify() As DataRow = dtBooksModify.Select("MNDOBRA='" + TxtBton.Trim.Replace("'", "''") + "'", String.Empty, DataViewRowState.CurrentRows)
                            If drsModify.Length = 0 Then

                                IntBook = CLS_BLOQUE.getBookIdFromName(TxtBton)
                                If IntBook > 0 Then
                                    ' The new book must share the template of the row's book;
                                    ' otherwise the user is told and the whole call returns False.
                                    If CLS_BLOQUE.getTemplateFromBook(IntBook) = CLS_BLOQUE.getTemplateFromBook(drsBook.Item("MIIID")) Then
                                        Dim objBook As CLS_BLOQUE = New CLS_BLOQUE(IntBook)
                                        If Not CType(Me.FindForm, frmInputReportQuestions).CTRL_FILTERS Is Nothing Then
                                            CType(Me.FindForm, frmInputReportQuestions).CTRL_FILTERS.ModifyTable(CType(drsBook.Item("DTBBLOQ"), CLS_BLOQUE), objBook)
                                        End If
                                        ' VB Replace compares case-sensitively here, so only
                                        ' upper-cased occurrences of the old table names are
                                        ' swapped.
                                        strModifyQuery = Replace(strModifyQuery, CType(drsBook.Item("DTBBLOQ"), CLS_BLOQUE).TAB_ENC.Trim().ToUpper(), objBook.TAB_ENC.Trim().ToUpper())
                                        strModifyQuery = Replace(strModifyQuery, CType(drsBook.Item("DTBBLOQ"), CLS_BLOQUE).TAB_DET.Trim().ToUpper(), objBook.TAB_DET.Trim().ToUpper())
                                        lstBookInputtedByUser1.Add(IntBook)
                                    Else
                                        MessageBox.Show("El libro " + TxtBton + " no es compatible con el libro padre " + drsBook.Item("MIIDESCR").ToString().Trim(), "Bloques", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Return False
                                    End If
                                Else
                                    MessageBox.Show("Libro " + TxtBton + " no existe", "Bloques", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Return False
                                End If
                            Else
                                ' The id of a name already in the table is still recorded, so the
                                ' book labels later include it.
                                IntBook = CLS_BLOQUE.getBookIdFromName(TxtBton)
                                lstBookInputtedByUser1.Add(IntBook)
                            End If
                        End If

                    End If
                End If


            Next
            ' Saved only after every prompt passed.
            Me._ModifyQuery = strModifyQuery
            'GET BOOKS
            If Not CType(Me.FindForm, frmInputReportQuestions).CTRL_PNLBOOKINFO Is Nothing Then
                ' The form's book-info panel receives its own copy of the book table.
                CType(Me.FindForm, frmInputReportQuestions).CTRL_PNLBOOKINFO.MODBOOKS = dtBooksModify.Copy
            End If

            Return True


        Catch ex As Exception
            ' After the message the function ends without a Return, so it yields False.
            MessageBox.Show("[FUNCTION ValideditPrompts]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    ''' <summary>
    ''' Builds a 25-character book name: the block's CVE_DOC formatted to five digits, then five
    ''' 4-character parts. Part i is the first typed value from a selector whose idCtrl equals i, or
    ''' else partialNameN of the block. For example, CVE_DOC 42 with typed "AB" for part 1 gives
    ''' "00042AB  " followed by the block's parts 2 to 5. It returns an empty string when idBook is
    ''' not positive or partialName1 is blank.
    ''' </summary>
    Private Function VALGETTEXTBUTTONS(ByVal idBook As Integer, ByVal ctrl As CTRL_REPPROMPT) As String
        Dim objBloque As CLS_BLOQUE
        Dim continuar As Boolean = False
        Dim ctrlP As CTRL_SELPROMPT
        Try
            Dim NameBook As String = String.Empty
            If idBook > 0 Then
                objBloque = New CLS_BLOQUE(idBook)
                If objBloque.partialName1.Trim() <> String.Empty Then
                    NameBook += Format(objBloque.CVE_DOC, "00000")
                    For i As Integer = 1 To 5
                        continuar = False
                        ' Every child of pnl_area_prompt is cast to CTRL_SELPROMPT here; any other
                        ' child type throws and ends in the empty-string return.
                        For Each ctrlP In ctrl.pnl_area_prompt.Controls

                            If ctrlP.idCtrl = i AndAlso Not ctrlP.txtcontenido.Text.Trim() = String.Empty Then
                                NameBook += getTextButtoneditPrompt(ctrlP.txtcontenido.Text.Trim)
                                continuar = True
                                Exit For
                            End If
                        Next
                        ' No selector supplied part i, so the block's own part is used.
                        If Not continuar Then

                            Select Case i
                                Case 1
                                    NameBook += getTextButtoneditPrompt(objBloque.partialName1.Trim)
                                Case 2
                                    NameBook += getTextButtoneditPrompt(objBloque.partialName2.Trim)
                                Case 3
                                    NameBook += getTextButtoneditPrompt(objBloque.partialName3.Trim)
                                Case 4
                                    NameBook += getTextButtoneditPrompt(objBloque.partialName4.Trim)
                                Case 5
                                    NameBook += getTextButtoneditPrompt(objBloque.partialName5.Trim)
                            End Select
                        End If
                    Next
                End If
            End If
            Return NameBook
        Catch ex As Exception
            MessageBox.Show("[FUNCTION VALGETTEXTBUTTONS]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Fits text to exactly four characters: "ABCDEF" becomes "ABCD", "AB" becomes "AB" followed by
    ''' two spaces, and four characters pass unchanged.
    ''' </summary>
    Private Function getTextButtoneditPrompt(ByVal NameText As String) As String
        Dim MaxCharacterPrompt As Integer = 4
        MaxCharacterPrompt = 4
        If NameText.Length() > MaxCharacterPrompt Then
            Return NameText.Substring(0, MaxCharacterPrompt)
        ElseIf NameText.Length() < MaxCharacterPrompt Then
            Return NameText.PadRight(MaxCharacterPrompt)
        Else
            Return NameText
        End If
    End Function
    ''' <summary>
    ''' Two passes. First, every visible selector in every visible prompt must be non-blank,
    ''' otherwise the user is told, that box gets focus, and False is returned. Second, hidden child
    ''' prompts copy values from their parent.
    ''' </summary>
    Private Function ValideditPrompts() As Boolean
        Dim ctrl As Control
        Dim continuar As Boolean
        Dim ctrlP As CTRL_SELPROMPT

        Try

            For Each ctrlTipoPrompt As Control In PNLPROMPT.Controls
                If (GetType(CTRL_REPPROMPT).Equals(ctrlTipoPrompt.GetType())) Then
                    continuar = CType(ctrlTipoPrompt, CTRL_REPPROMPT).Visible
                Else
                    continuar = False
                End If
                If continuar Then
                    For Each ctrlP In CType(ctrlTipoPrompt, CTRL_REPPROMPT).pnl_area_prompt.Controls
                        If ctrlP.Visible AndAlso ctrlP.txtcontenido.Text.Trim() = String.Empty Then
                            MessageBox.Show("Debe precionar alguno de los botones para seleccionar el libro.", "Prompts", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ctrlP.txtcontenido.Focus()
                            Return False
                        End If
                    Next
                End If
            Next
            ' For each prompt, hidden prompts whose CtrlPadre equals its Id copy the text of each
            ' visible non-blank selector into their first hidden selector with the same idCtrl.
            ' VALGETTEXTBUTTONS then reads those copies when it builds the hidden prompts' book
            ' names.
            For Each ctrl In PNLPROMPT.Controls
                If (GetType(CTRL_REPPROMPT).Equals(ctrl.GetType())) Then
                    For Each ctrlChild As Control In PNLPROMPT.Controls
                        If (GetType(CTRL_REPPROMPT).Equals(ctrlChild.GetType())) AndAlso CType(ctrlChild, CTRL_REPPROMPT).CtrlPadre = CType(ctrl, CTRL_REPPROMPT).Id AndAlso Not CType(ctrlChild, CTRL_REPPROMPT).Visible Then
                            For Each ctrlSP As Control In CType(ctrl, CTRL_REPPROMPT).pnl_area_prompt.Controls
                                If (GetType(CTRL_SELPROMPT).Equals(ctrlSP.GetType())) AndAlso CType(ctrlSP, CTRL_SELPROMPT).Visible AndAlso Not CType(ctrlSP, CTRL_SELPROMPT).txtcontenido.Text.Trim() = String.Empty Then
                                    For Each ctrlBloque As Control In CType(ctrlChild, CTRL_REPPROMPT).pnl_area_prompt.Controls
                                        If (GetType(CTRL_SELPROMPT).Equals(ctrlBloque.GetType())) AndAlso CType(ctrlBloque, CTRL_SELPROMPT).idCtrl = CType(ctrlSP, CTRL_SELPROMPT).idCtrl AndAlso Not CType(ctrlBloque, CTRL_SELPROMPT).Visible Then
                                            CType(ctrlBloque, CTRL_SELPROMPT).txtcontenido.Text = CType(ctrlSP, CTRL_SELPROMPT).txtcontenido.Text
                                            Exit For
                                        End If

                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
            Return True

        Catch ex As Exception
            ' As in ValidBooks, the missing Return makes an exception count as invalid prompts.
            MessageBox.Show("[FUNCTION ValideditPrompts]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' For each visible prompt it looks up every visible, non-blank selector that has a HELP
    ''' definition and joins the found values into one text per prompt. It also fills the
    ''' AditionalInfo values and, once, appends labels for the books the user named.
    ''' </summary>
    Private Sub CreatereplaceModifyQuery()
        Try
            Dim strPatialname As String
            Dim strTextBtn As String = String.Empty
            Dim dtBookReplace As DataTable

            Dim sql As String = String.Empty
            strPatialname = String.Empty
            Dim dtBook As DataTable
            Dim NumberGrid As Integer = 0
            Dim strQueyPrompt As String
            Dim objTAB_EST As CLS_TAB_EST
            ' Everything is rebuilt, so stale text from an earlier selection cannot remain.
            Me._PromptSelected = String.Empty
            Me._AditionalInfo1 = String.Empty
            Me._AditionalInfo2 = String.Empty
            Me._AditionalInfo3 = String.Empty
            Dim continuar As Boolean
            For Each ctrlTipoPrompt As Control In PNLPROMPT.Controls
                If (GetType(CTRL_REPPROMPT).Equals(ctrlTipoPrompt.GetType())) Then
                    continuar = CType(ctrlTipoPrompt, CTRL_REPPROMPT).Visible
                Else
                    continuar = False
                End If
                If continuar Then
                    strTextBtn = String.Empty
                    For Each ctrlP As CTRL_SELPROMPT In CType(ctrlTipoPrompt, CTRL_REPPROMPT).pnl_area_prompt.Controls
                        If ctrlP.Visible AndAlso Not ctrlP.txtcontenido.Text.Trim() = String.Empty AndAlso Not CType(ctrlP, CTRL_SELPROMPT).HELP Is Nothing Then
                            objTAB_EST = ctrlP.HELP
                            If objTAB_EST.CAMPO1.Trim() <> String.Empty AndAlso objTAB_EST.TABNOM.Trim() <> String.Empty Then
                                Dim SQLDT As String
                                ' CAMPO2 to CAMPO4 are included only when non-blank; for example,
                                ' CAMPO1 and CAMPO3 set give "SELECT CAMPO1, CAMPO3 FROM TABNOM".
                                SQLDT = "SELECT " + objTAB_EST.CAMPO1 & IIf(objTAB_EST.CAMPO2.Trim() <> String.Empty, ", " + objTAB_EST.CAMPO2, String.Empty) & IIf(objTAB_EST.CAMPO3.Trim() <> String.Empty, ", " + objTAB_EST.CAMPO3, String.Empty) & IIf(objTAB_EST.CAMPO4.Trim() <> String.Empty, ", " + objTAB_EST.CAMPO4, String.Empty) & " FROM " & objTAB_EST.TABNOM
                                Dim DtColumnData As DataTable

                                ' This unfiltered run is used only to learn CAMPO1's column type,
                                ' which decides how the typed value is written into the WHERE
                                ' clause.
                                DtColumnData = DataAccess.SqlHelper.ExecuteDatatable(SQLDT, PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                                If Not DtColumnData Is Nothing AndAlso DtColumnData.Columns.Count > 0 Then
                                    Dim blnInteger As Boolean
                                    ' Despite the flag's name, it is true for String and Date
                                    ' columns, the two that need a quoted literal.
                                    blnInteger = GetType(String).Equals(DtColumnData.Columns(objTAB_EST.CAMPO1).DataType) OrElse GetType(Date).Equals(DtColumnData.Columns(objTAB_EST.CAMPO1).DataType)
                                    If blnInteger Then
                                        ' String columns get a quoted value with single quotes
                                        ' doubled, and Date columns the date read on this client
                                        ' in the sortable form, which the server reads alike.
                                        sql = " WHERE " + objTAB_EST.CAMPO1 + "='" + If(GetType(Date).Equals(DtColumnData.Columns(objTAB_EST.CAMPO1).DataType), CDate(ctrlP.txtcontenido.Text.Trim).ToString("s"), ctrlP.txtcontenido.Text.Trim.Replace("'", "''")) + "'"
                                    Else
                                        ' Numeric columns take Val of the text, written with the
                                        ' invariant culture so decimals use a dot; "0042" becomes
                                        ' "=42" and "3.5" stays "=3.5".
                                        sql = " WHERE " + objTAB_EST.CAMPO1 + "=" + Val(ctrlP.txtcontenido.Text.Trim).ToString(System.Globalization.CultureInfo.InvariantCulture)
                                    End If
                                End If
                                strQueyPrompt = SQLDT + sql
                                ' Only the first returned row is used.
                                dtBookReplace = DataAccess.SqlHelper.ExecuteDatatable(strQueyPrompt, PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                                strPatialname = String.Empty
                                If Not dtBookReplace Is Nothing AndAlso dtBookReplace.Rows.Count > 0 Then
                                    strPatialname = String.Empty
                                    ' The found CAMPO1 to CAMPO4 values are joined with single
                                    ' spaces, skipping blank field names and columns the result
                                    ' lacks.
                                    strPatialname &= dtBookReplace.Rows(0)(objTAB_EST.CAMPO1)
                                    If objTAB_EST.CAMPO2 <> String.Empty AndAlso dtBookReplace.Columns.Contains(objTAB_EST.CAMPO2) Then
                                        strPatialname &= " " & dtBookReplace.Rows(0)(objTAB_EST.CAMPO2)
                                    End If
                                    If objTAB_EST.CAMPO3 <> String.Empty AndAlso dtBookReplace.Columns.Contains(objTAB_EST.CAMPO3) Then
                                        strPatialname &= " " & dtBookReplace.Rows(0)(objTAB_EST.CAMPO3)
                                    End If
                                    If objTAB_EST.CAMPO4 <> String.Empty AndAlso dtBookReplace.Columns.Contains(objTAB_EST.CAMPO4) Then
                                        strPatialname &= " " & dtBookReplace.Rows(0)(objTAB_EST.CAMPO4)
                                    End If
                                End If
                            End If
                            objTAB_EST = Nothing
                            ' Values within one prompt are joined with "_".
                            strTextBtn &= IIf(strTextBtn <> String.Empty, "_" + strPatialname.Trim, strPatialname.Trim)
                            NumberGrid += 1
                            ' NumberGrid is never reset per prompt, so only the first three
                            ' qualifying selectors across all prompts set these values.
                            Select Case NumberGrid
                                Case 1
                                    Me._AditionalInfo1 = ctrlP.txtcontenido.Text.Trim
                                    ' Mid is 1-based, so starting at 6 drops the first five
                                    ' characters.
                                    Me._AditionalInfo1 = Mid(strPatialname.Trim(), 6)
                                Case 2
                                    Me._AditionalInfo2 = ctrlP.txtcontenido.Text.Trim
                                    ' Starting at 4 drops the first three characters.
                                    Me._AditionalInfo2 = Mid(strPatialname.Trim(), 4)
                                Case 3
                                    Me._AditionalInfo3 = ctrlP.txtcontenido.Text.Trim
                                    Me._AditionalInfo3 = strPatialname.Trim()
                            End Select

                        End If
                    Next

                    ' Runs only when no third value was found and ValidBooks recorded books. The
                    ' list is cleared afterwards, so the labels go to the first visible prompt
                    ' that reaches this point.
                    If Me._AditionalInfo3 = String.Empty AndAlso (Not lstBookInputtedByUser1 Is Nothing AndAlso lstBookInputtedByUser1.Count > 0) Then
                        Me._AditionalInfo3 = String.Empty

                        Dim bookName, strNName As String
                        Dim blnQueryTemplate As String

                        Dim objBook As CLS_BLOQUE
                        Dim blnexisteplantilla As String
                        Dim strMessage As String
                        strNName = String.Empty
                        bookName = String.Empty
                        For Each iddocu As Integer In Me.lstBookInputtedByUser1
                            objBook = New CLS_BLOQUE(iddocu)
                            blnexisteplantilla = CLS_BLOQUE.getTemplateFromBook(iddocu)
                            ' The template id returned for the book is concatenated straight into
                            ' the query text.
                            strQueyPrompt = "select top 1 NOMBR from TAB_cf1622 WHERE ID=" + blnexisteplantilla
                            dtBook = DataAccess.SqlHelper.ExecuteDatatable(strQueyPrompt, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                            If Not dtBook Is Nothing AndAlso dtBook.Rows.Count > 0 Then
                                ' A missing row or a null NOMBR falls back to "PROPOSICION".
                                blnQueryTemplate = IIf(Not IsDBNull(dtBook.Rows(0)("NOMBR")), dtBook.Rows(0)("NOMBR"), "PROPOSICION")
                            Else
                                blnQueryTemplate = "PROPOSICION"
                            End If

                            strMessage = objBook.DES_BLOQ
                            ' The fourth character of DES_BLOQ picks the label: "#" gives "LIBRO"
                            ' and "@" gives "CONCORDANCIA", each followed by the template name;
                            ' any other character adds nothing.
                            If Mid(strMessage, 4, 1) = "#" Then

                                strNName = "LIBRO " + blnQueryTemplate
                                bookName &= IIf(bookName <> String.Empty, "_" + strNName.Trim, strNName.Trim)
                            End If
                            If Mid(strMessage, 4, 1) = "@" Then

                                strNName = "CONCORDANCIA " + blnQueryTemplate
                                bookName &= IIf(bookName <> String.Empty, "_" + strNName.Trim, strNName.Trim)
                            End If
                        Next
                        Me._AditionalInfo3 = bookName
                        strTextBtn &= IIf(strTextBtn <> String.Empty, "_" + bookName.Trim, bookName.Trim)
                        ' Cleared so later prompts in this loop do not repeat the labels.
                        lstBookInputtedByUser1.Clear()
                    End If
                    If strTextBtn.Trim() <> String.Empty Then
                        ' Prompts that produced no text add nothing, so no empty " - " parts
                        ' appear.
                        Me._PromptSelected &= IIf(Me._PromptSelected.Trim <> String.Empty, " - " & strTextBtn, strTextBtn)
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("[MODULE CreatereplaceModifyQuery]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one CTRL_REPPROMPT per prompt row with rising tab indexes starting at 1. Parent links
    ''' are used only when ValidCreateControl passes; otherwise every row is built with parent 0.
    ''' </summary>
    Private Sub CreatePromptControl()
        Dim drw As DataRow
        Dim Tab_indexPadre As Integer = 1
        Dim ctrlPprompt As CTRL_REPPROMPT
        Dim tab_Padre As Integer = 0
        Try
            If Not Me.dtPrompts Is Nothing AndAlso Me.dtPrompts.Rows.Count > 0 Then

                If Me.ValidCreateControl Then
                    ' A single row is always built as a parent with tab index 1.
                    If Me.dtPrompts.Rows.Count = 1 Then
                        ctrlPprompt = New CTRL_REPPROMPT(Me.PNLPROMPT, Me.dtPrompts.Rows(0), Me.DTBOOKS, 1, 0)
                        ctrlPprompt.addControl()
                    Else
                        For Each drw In dtPrompts.Rows
                            ' A row with DEPENDIENTE 0 starts a new parent and remembers its tab
                            ' index. Any other row, including a null, gets the latest parent's
                            ' index. For example, DEPENDIENTE values 0, 7, 7, 0, 9 give tab
                            ' indexes 1 to 5 with parents 0, 1, 1, 0, 4.
                            If Not IsDBNull(drw("DEPENDIENTE")) AndAlso drw("DEPENDIENTE") = 0 Then
                                ctrlPprompt = New CTRL_REPPROMPT(Me.PNLPROMPT, drw, Me.DTBOOKS, Tab_indexPadre, 0)
                                tab_Padre = Tab_indexPadre
                            Else
                                ' A dependent row before any parent row gets parent 0.
                                ctrlPprompt = New CTRL_REPPROMPT(Me.PNLPROMPT, drw, Me.DTBOOKS, Tab_indexPadre, tab_Padre)
                            End If
                            ctrlPprompt.addControl()
                            Tab_indexPadre += 1
                        Next
                    End If
                Else
                    ' Here the dependent books use different templates, so rows are built without
                    ' parent links.
                    Dim drw1 As DataRow
                    For Each drw1 In Me.dtPrompts.Rows
                        ctrlPprompt = New CTRL_REPPROMPT(Me.PNLPROMPT, drw1, Me.DTBOOKS, Tab_indexPadre, 0)
                        ctrlPprompt.addControl()
                        Tab_indexPadre += 1
                    Next
                End If


            End If
        Catch ex As Exception
            MessageBox.Show("[MODULE CreatePromptControl]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' True when all positive DEPENDIENTE values, read as book ids, map to one template. It returns
    ''' False as soon as two differ, and also when there are no rows or an exception occurs, because
    ''' the function then ends without a Return.
    ''' </summary>
    Private Function ValidCreateControl() As Boolean
        Dim dr As DataRow
        Dim idTemplate As Integer = 0
        Try
            If Not Me.dtPrompts Is Nothing AndAlso Me.dtPrompts.Rows.Count > 0 Then

                For Each dr In Me.dtPrompts.Rows
                    ' Rows with a null or non-positive DEPENDIENTE take no part in the check.
                    If (Not IsDBNull(dr("DEPENDIENTE"))) AndAlso dr("DEPENDIENTE") > 0 Then
                        If idTemplate = 0 Then
                            idTemplate = CLS_BLOQUE.getTemplateFromBook(dr("DEPENDIENTE"))
                        ElseIf idTemplate <> CLS_BLOQUE.getTemplateFromBook(dr("DEPENDIENTE")) Then
                            Return False
                        End If
                    End If
                Next
                Return True

            End If
        Catch ex As Exception
            MessageBox.Show("[FUNCTION ValidCreateControl]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Sizes this control to the summed heights of its prompt controls plus 60; for example, three
    ''' prompts of 80 give 300.
    ''' </summary>
    Private Sub AutoHeight()
        Dim ctrl As Control
        Dim tab_HeightTotal As Integer = 0
        Try
            For Each ctrl In Me.PNLPROMPT.Controls
                If (GetType(CTRL_REPPROMPT).Equals(ctrl.GetType())) Then
                    tab_HeightTotal = tab_HeightTotal + ctrl.Height
                End If
            Next
            Me.Height = tab_HeightTotal + 60
        Catch ex As Exception
            MessageBox.Show("[MODULE AutoHeight]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Sums the heights of every control already on the work panel, treating them as stacked from
    ''' the top with no gaps; for example, 120 and 200 give a Y of 320. On an exception it returns
    ''' 0.
    ''' </summary>
    Private Function GetHeightControls() As Integer
        Dim ctrl As Control
        Dim tab_HeightTotal As Integer = 0
        Try
            For Each ctrl In Me._PNLAREATRABAJO.Controls
                tab_HeightTotal = tab_HeightTotal + ctrl.Height
            Next
            Return tab_HeightTotal
        Catch ex As Exception
            MessageBox.Show("[MODULE GetHeightControls]" & ex.TargetSite.Name & "|" & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
End Class
End Namespace
