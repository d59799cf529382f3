' Shows a selection prompt with a caption taken from a prompt DataRow. The prompt sits in a work
' panel next to earlier prompts and checks typed text against a choice table. The constructor only
' stores the row, panel and id, so addControl must then be called to set the caption and position
' and add the control to the panel. On Load the control builds its CLS_TAB_EST from the row's
' table id, and lookup, validation and the status-bar hint all depend on that table. F4 or a
' double click fills the text box from the table's help.
Namespace eBook
Public Class CTRL_SELPROMPT

    Sub New(ByVal pnlAreaTrabajo As Windows.Forms.Panel, ByVal RowPrompt As DataRow, ByVal idCtrl As Integer)
        MyBase.New()
        Call InitializeComponent()
        Me.m_RowPromt = RowPrompt
        Me.pnlAreaTrabajo = pnlAreaTrabajo
        Me.m_IDCTRL = idCtrl
    End Sub

    Private m_RowPromt As DataRow
    Private pnlAreaTrabajo As Windows.Forms.Panel
    ''' <summary>
    ''' Raised when the box is left empty or its value passes the table check; e is the
    ''' CancelEventArgs from Validating.
    ''' </summary>
    Public Event My_AffectSonsEvent(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Set only by the Load handler and stays Nothing when the row has no table id, which turns off
    ''' lookup, validation and the hint.
    ''' </summary>
    Private tabla As CLS_TAB_EST
    Private m_IDCTRL As Integer = 0
    Public ReadOnly Property PROMPT As String
        Get
            If Not m_RowPromt Is Nothing Then
                Return m_RowPromt(FieldsTable.Field_desprompt).ToString().Trim
            End If
            Return String.Empty
        End Get
    End Property
    Public ReadOnly Property idCtrl() As Integer
        Get
            Return m_IDCTRL
        End Get
    End Property
    Public ReadOnly Property HELP As CLS_TAB_EST
        Get
            Return tabla
        End Get
    End Property

    Public Sub addControl()
        Try
            Dim IsOK As Boolean = Not m_RowPromt Is Nothing
            If IsOK Then
                lblPrompt.Text = m_RowPromt(FieldsTable.Field_desprompt).ToString().Trim
                ' The position is computed before this control joins the panel, so it is the
                ' summed width of the prompts already there; two prompts 120 wide put this one at
                ' x = 240.
                Me.Location = New Point(getPosicion, 5)
                pnlAreaTrabajo.Controls.Add(Me)
            End If
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.addControl." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub onLookUP(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' A DBNull table id leaves tabla Nothing and only shows a notice.
            If Not m_RowPromt Is Nothing AndAlso Not IsDBNull(m_RowPromt(FieldsTable.Field_idtab)) Then
                tabla = New CLS_TAB_EST(m_RowPromt(FieldsTable.Field_idtab))
            Else
                MessageBox.Show("No existe una tabla de escogencia asociada ", "Informaciòn", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.onLookUP." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub onDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcontenido.DoubleClick
        ' Shares the F4 path; sender is the text box, which receives the chosen value.
        onLookUP(sender)
    End Sub

    Private Sub onLookUP(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtcontenido.KeyDown
        If e.KeyCode = Keys.F4 Then
            onLookUP(sender)
        End If
    End Sub

    Private Sub Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcontenido.Leave
        Try
            Dim frm As Windows.Forms.Form = Me.FindForm
            ' Exact type equality, so a form derived from frmInputReportQuestions is not matched
            ' here.
            Dim isOKForm As Boolean = GetType(frmInputReportQuestions).Equals(frm.GetType)
            If isOKForm Then
                CType(frm, frmInputReportQuestions).StaBar.Panels.Item(1).Text = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.Leave." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtcontenido.Validating
        Try
            If Not tabla Is Nothing Then
                ' Empty text is accepted, while text not found in the table cancels validation and
                ' keeps focus in the box.
                If sender.Text.Trim <> String.Empty AndAlso Not tabla.ExisteenAyuda(sender.Text.Trim) Then
                    MessageBox.Show("No existe ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    sender.focus()
                Else
                    RaiseEvent My_AffectSonsEvent(Me, e)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error al Validar " & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Gotfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcontenido.GotFocus
        Try
            Dim frm As Windows.Forms.Form = Me.FindForm
            Dim isOKForm As Boolean = GetType(frmInputReportQuestions).Equals(frm.GetType)
            If isOKForm AndAlso Not tabla Is Nothing Then
                ' Status-bar panel 1 holds the hint that Leave clears again.
                CType(frm, frmInputReportQuestions).StaBar.Panels.Item(1).Text = "Campo de " & tabla.DESCRIP
            End If
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.Leave." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub onLookUP(ByVal sender As Object)
        Try
            If Not m_RowPromt Is Nothing AndAlso Not tabla Is Nothing Then
                ' A Nothing result leaves the text unchanged; otherwise the chosen row's CAMPO1
                ' column supplies the value.
                Dim rta As DataRow = tabla.showSimpleHelp()
                Dim isOK As Boolean = Not rta Is Nothing
                If isOK Then
                    sender.Text = rta(tabla.CAMPO1).ToString.Trim
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.onLookUP." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Function getPosicion() As Integer
        Dim ancho As Integer = 0
        Try
            ' Each control in the panel is read as a CTRL_SELPROMPT and its width added; an empty
            ' panel gives 0, so the first prompt starts at the left edge.
            For Each ctrl As CTRL_SELPROMPT In Me.pnlAreaTrabajo.Controls
                ancho += ctrl.Width
            Next
            Return ancho
        Catch ex As Exception
            MessageBox.Show("UC_InputPrompt.getPosicion." & ex.TargetSite.Name & " " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
