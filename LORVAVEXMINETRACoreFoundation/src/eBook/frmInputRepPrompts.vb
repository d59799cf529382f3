' Collects report prompt values in a form that, on its first activation, adds one CTRL_REPPROMPT
' control per prompt row to pnlAreaTrabajo and then sets its height from theirs. If there are no
' prompt rows it closes at once. The OK button checks that every visible input in every visible
' prompt control is filled before it sets the SELECCIONOK flag and closes. Callers pass the prompt
' and book tables to the constructor and read SELECCIONOK after the form closes to learn whether
' the input was accepted.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.dld

Namespace eBook
Public Class frmInputRepPrompts

	''' <summary>
	''' Activated fires each time the form regains focus, so this flag makes the prompt controls get
	''' built only on the first activation.
	''' </summary>
	Dim bFirstLoad As Boolean = True
    Dim dtBooks_ As Data.DataTable
    Dim dtPrompts_ As Data.DataTable
	''' <summary>
	''' Stays False unless validation passes in cmdOk_Click, so any other way of closing reports no
	''' valid selection through SELECCIONOK.
	''' </summary>
	Dim bAceptar As Boolean = False

	Sub New(ByVal dtPrompt As DataTable, ByVal dtBooks As DataTable)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        dtPrompts_ = dtPrompt
        dtBooks_ = dtBooks
	End Sub

	Public Property dtPrompts() As DataTable
		Get
            Return dtPrompts_
		End Get
		Set(ByVal Value As DataTable)
            dtPrompts_ = Value
		End Set
	End Property

	Public ReadOnly Property SELECCIONOK() As Boolean
		Get
			Return bAceptar
		End Get
	End Property

	'UPGRADE_WARNING: Event frmInputRepPrompts.Activated may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub frmInputRepPrompts_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		Try
			Me.Cursor = Cursors.WaitCursor
			If bFirstLoad Then
                bFirstLoad = False
				If dtPrompts_ IsNot Nothing AndAlso dtPrompts_.Rows.Count > 0 Then
					addControlPrompts()
					Call resizeWindow()
				Else
					' An empty or missing prompt table closes the form with SELECCIONOK still
					' False.
					Me.Close()
				End If
			End If
		Catch ex As Exception
			MessageBox.Show("Cannot initilize the user interface. Error in the method " & ex.TargetSite.Name & _
			vbNewLine & "Message: " & ex.Message, "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Finally
			Me.Cursor = Cursors.Default
		End Try
	End Sub

	Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The form stays open with bAceptar unchanged when validation fails.
        If checkAllTemplate() Then
            bAceptar = True
            Me.Close()
        End If
	End Sub

    Private Function checkAllTemplate() As Boolean
        Try
            ' Every control in the panel is treated as a CTRL_REPPROMPT. Any other control type
            ' would raise an exception, which the Catch below turns into a False result.
            For Each cntrl As CTRL_REPPROMPT In pnlAreaTrabajo.Controls
                If cntrl.Visible Then
                    For Each selprompt As CTRL_SELPROMPT In cntrl.pnl_area_prompt.Controls
                        ' Hidden prompts and hidden inputs are skipped, and text made only of
                        ' spaces counts as empty. The first empty input gets focus and stops the
                        ' check.
                        If selprompt.Visible AndAlso selprompt.txtcontenido.Text.Trim = String.Empty Then
                            MessageBox.Show("All non preselected values are required on all templates in the selection for a valid report", "User's Input is Required", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            selprompt.txtcontenido.Focus()
                            Return False
                        End If
                    Next
                End If
            Next
            Return True
        Catch ex As Exception
            MessageBox.Show("Cannot initilize the user interface. Error in the method " & ex.TargetSite.Name & _
            vbNewLine & "Message: " & ex.Message, "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    Private Sub addControlPrompts()
        Dim counter As Integer = 1
        Dim cntrlReportPrompt As CTRL_REPPROMPT
        Dim TemplateAux As Integer = 0
        Try
            If dtPrompts_ IsNot Nothing AndAlso dtPrompts_.Rows.Count > 0 Then
                If checkSameTemplate() Then
                    If dtPrompts_.Rows.Count = 1 Then
                        ' A single row always gets index 1 and a group index of 0.
                        cntrlReportPrompt = New CTRL_REPPROMPT(pnlAreaTrabajo, dtPrompts.Rows(0), dtBooks_, 1, 0)
                        cntrlReportPrompt.addControl()
                    Else
                        'All with the same Template
                        For Each promptrow As DataRow In dtPrompts_.Rows
                            ' A row whose template value is 0 starts a group and records its own
                            ' index in TemplateAux. Later rows, including rows with a null
                            ' template, pass that index. For values 0,5,5,0,5 the indexes are 1 to
                            ' 5 and the last arguments are 0,1,1,0,4. Rows that come before any 0
                            ' pass 0.
                            If Not IsDBNull(promptrow(CLS_FIELDS.tppr_template)) AndAlso _
                            promptrow(CLS_FIELDS.tppr_template) = 0 Then
                                cntrlReportPrompt = New CTRL_REPPROMPT(pnlAreaTrabajo, promptrow, dtBooks_, counter, 0)
                                TemplateAux = counter
                            Else
                                cntrlReportPrompt = New CTRL_REPPROMPT(pnlAreaTrabajo, promptrow, dtBooks_, counter, TemplateAux)
                            End If
                            cntrlReportPrompt.addControl()
                            counter += 1
                        Next
                    End If
                    Exit Sub
                Else
                    'Differents Templates
                    For Each promptrow As DataRow In dtPrompts_.Rows
                        ' When templates differ, each row gets its own index and no group link.
                        cntrlReportPrompt = New CTRL_REPPROMPT(pnlAreaTrabajo, promptrow, dtBooks_, counter, 0)
                        cntrlReportPrompt.addControl()
                        counter += 1
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot initilize the user interface. Error in the method " & ex.TargetSite.Name & _
            vbNewLine & "Message: " & ex.Message, "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Ignores rows whose template is null or not positive. It maps the first positive value
    ''' through CLS_BLOQUE.getTemplateFromBook and compares each later one with it. It returns True
    ''' when they all match or none is positive. An empty table or an exception reaches the end with
    ''' no Return, so the result is False.
    ''' </summary>
    Private Function checkSameTemplate() As Boolean
        Dim firstTemplate As Integer = 0
        Try
            If dtPrompts_ IsNot Nothing AndAlso dtPrompts_.Rows.Count > 0 Then
                For Each promptrow As DataRow In dtPrompts_.Rows
                    If Not IsDBNull(promptrow(CLS_FIELDS.tppr_template)) AndAlso promptrow(CLS_FIELDS.tppr_template) > 0 Then
                        If firstTemplate = 0 Then
                            firstTemplate = CLS_BLOQUE.getTemplateFromBook(promptrow(CLS_FIELDS.tppr_template))
                        ElseIf firstTemplate <> CLS_BLOQUE.getTemplateFromBook(promptrow(CLS_FIELDS.tppr_template)) Then
                            'Differents templates
                            Return False
                        End If
                    End If
                Next
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show("Error catched in the method " & ex.TargetSite.Name & _
            vbNewLine & "Message: " & ex.Message, _
            "Application Error", _
            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Sub resizeWindow()
        Dim HeightTotal As Integer = 0
        Try
            For Each cntrlTemplate As CTRL_REPPROMPT In pnlAreaTrabajo.Controls
                HeightTotal += cntrlTemplate.Height
            Next

            ' The height is the sum of the prompt control heights plus a fixed 200 for the rest of
            ' the form. For example, three controls of 120 each give a height of 560.
            Me.Height = HeightTotal + 200
        Catch ex As Exception
            MessageBox.Show("Cannot initilize the user interface. Error in the method " & ex.TargetSite.Name & _
			vbNewLine & "Message: " & ex.Message, "Application Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
