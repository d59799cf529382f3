' A user control that shows one report prompt row in a shared work panel. addControl drives the
' sequence: it stacks the control below earlier instances, fills the book-name and prompt labels,
' builds up to five child selectors from the book's template configuration, hides itself if no
' selector stays visible, then joins the panel. When a selector raises its event, the chosen label
' text is copied into same-named selectors of sibling instances whose CtrlPadre equals this
' instance's Id.
Imports System.Windows.Forms

Namespace eBook
Public Class CTRL_REPPROMPT

    ''' <summary>
    ''' Source record; its id_libro, PROMPT, LITERAL_VISIBLE and PROMPT1 to PROMPT5 columns drive
    ''' what is shown.
    ''' </summary>
    Private row As DataRow
    Private dtBooks As DataTable
    Private _idPadre As Integer
    Private _Id As Integer = 0

    ''' <summary>
    ''' Holds another instance's Id; the selector event handler uses it to find the dependent
    ''' siblings to update.
    ''' </summary>
    Public Property CtrlPadre() As Integer
        Get
            Return Me._idPadre
        End Get
        Set(ByVal value As Integer)
            Me._idPadre = value
        End Set
    End Property

    Public Property Id() As Integer
        Get
            Return Me._Id
        End Get
        Set(ByVal value As Integer)
            Me._Id = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0, the Integer default, when row is Nothing or id_libro is null, because no value is
    ''' assigned on that path.
    ''' </summary>
    Public ReadOnly Property idBook() As Integer
        Get
            If Not Me.row Is Nothing AndAlso Not IsDBNull(Me.row.Item("id_libro")) Then
                Return CInt(Me.row.Item("id_libro"))
            End If
        End Get
    End Property

    Private _pnlAreaTrabajo As Panel

    ''' <summary>
    ''' Only stores state; nothing is laid out or shown until addControl is called.
    ''' </summary>
    Sub New(ByVal pnlAreatrabajo As Panel, ByVal Row As DataRow, ByVal dtBooks As DataTable, ByVal Id As Integer, ByVal IdPadre As Integer)
        MyBase.New()
        Me.InitializeComponent()
        Me._pnlAreaTrabajo = pnlAreatrabajo
        Me.row = Row
        Me.dtBooks = dtBooks
        Me._Id = Id
        Me._idPadre = IdPadre
    End Sub

    Public Sub addControl()

        Dim rows() As DataRow
        Try
            If Not Me._pnlAreaTrabajo Is Nothing AndAlso Not Me.row Is Nothing Then

                ' The Y offset is the summed height of instances already in the panel, e.g.
                ' earlier ones of 40 and 0 give 40, so collapsed ones take no space; it must be
                ' read before this control adds itself.
                Me.Location = New Point(0, Me.getHeightCtrls)

                If Not Me.dtBooks Is Nothing AndAlso Me.dtBooks.Rows.Count > 0 Then
                    rows = Me.dtBooks.Select("Id_libro=" & Me.row.Item("id_libro"), String.Empty, DataViewRowState.CurrentRows)
                    If rows.Length > 0 Then
                        Me.Label1.Text = rows(0).Item("nombre").ToString.Trim
                    End If
                End If

                Me.lbl_nombre.Text = Me.row.Item("PROMPT").ToString.Trim

                ' A LITERAL_VISIBLE value of 1 collapses the control to zero height so later
                ' instances stack over it.
                If Not IsDBNull(Me.row.Item("LITERAL_VISIBLE")) AndAlso Me.row.Item("LITERAL_VISIBLE") = 1 Then
                    Me.Height = 0
                    Me.Visible = False
                End If
                ' getChilds must run first, because ValideVisibility counts the selectors it
                ' creates.
                Me.getChilds()
                Me.ValideVisibility()

                Me.Width = Me._pnlAreaTrabajo.Width

                ' Added last, so the next instance's getHeightCtrls already includes this
                ' control's final height.
                Me._pnlAreaTrabajo.Controls.Add(Me)
            End If
        Catch ex As Exception
            MessageBox.Show("CTRL_REPPROMPT.AddControl" & ex.TargetSite.Name & " --" & ex.Message, "Clases", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ValideVisibility()
        Try
            ' The control is collapsed when none of its selectors has both positive height and
            ' Visible set.
            If Me.CountVisibleCtrls <= 0 Then
                Me.Height = 0
                Me.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show("CTRL_REPPROMPT.ValideVisibility" & ex.TargetSite.Name & " --" & ex.Message, "Clases", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub getChilds()
        Try
            ' Level configuration comes from the template tied to this row's book.
            Dim dt As DataTable = CLS_CONFIGIMPORTEXCEL.getConfigTable2(CLS_BLOQUE.getTemplateFromBook(CInt(Me.row.Item("id_libro"))))
            Dim rows() As DataRow
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                ' A level from 1 to 5 gets a selector only if the configuration has an N_NIVEL row
                ' for it and the source table has a PROMPTn column; the first matching
                ' configuration row is used.
                For i As Integer = 1 To 5
                    rows = dt.Select("N_NIVEL=" & i, String.Empty, DataViewRowState.CurrentRows)
                    If rows.Length > 0 Then
                        If Me.row.Table.Columns.Contains("PROMPT" & i) Then
                            Dim ctrl As New CTRL_SELPROMPT(Me.pnl_area_prompt, rows(0), i)
                            ctrl.addControl()
                            ' A PROMPTn value of 0 hides that selector, which excludes it from the
                            ' visible count.
                            If Not IsDBNull(Me.row.Item("PROMPT" & i)) AndAlso Me.row.Item("PROMPT" & i) = 0 Then
                                ctrl.Width = 0
                                ctrl.Visible = False
                            End If
                            AddHandler ctrl.My_AffectSonsEvent, AddressOf ctrl_SelPrompt_OnSelPrompt
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            MessageBox.Show("CTRL_REPPROMPT.getChilds" & ex.TargetSite.Name & " --" & ex.Message, "Clases", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ctrl_SelPrompt_OnSelPrompt(ByVal s As Object, ByVal e As System.EventArgs)
        Try
            ' Exact type comparison, so events from derived selector types are ignored.
            If GetType(CTRL_SELPROMPT).Equals(s.GetType) Then
                For Each ctrl As Control In Me._pnlAreaTrabajo.Controls
                    If GetType(CTRL_REPPROMPT).Equals(ctrl.GetType) AndAlso CType(ctrl, CTRL_REPPROMPT).CtrlPadre = _Id Then
                        For Each ctrlBuscar As CTRL_SELPROMPT In CType(ctrl, CTRL_REPPROMPT).pnl_area_prompt.Controls
                            ' Prompts are matched after trimming and upper-casing, so case and
                            ' surrounding spaces do not matter.
                            If ctrlBuscar.PROMPT.Trim.ToUpper = CType(s, CTRL_SELPROMPT).PROMPT.Trim.ToUpper Then
                                ctrlBuscar.lblPrompt.Text = CType(s, CTRL_SELPROMPT).lblPrompt.Text.Trim
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("CTRL_REPPROMPT.ctrl_SelPrompt_OnSelPrompt" & ex.TargetSite.Name & " --" & ex.Message, "Clases", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function CountChildsControl() As Integer
        Dim cont As Integer = 0
        For Each ctrl As Control In Me._pnlAreaTrabajo.Controls
            If GetType(CTRL_REPPROMPT).Equals(ctrl.GetType) Then
                cont += 1
            End If
        Next
        Return cont
    End Function


    Private Function CountVisibleCtrls() As Integer
        Dim cont As Integer = 0
        ' Each child of pnl_area_prompt is cast to CTRL_SELPROMPT.
        For Each ctrl As CTRL_SELPROMPT In Me.pnl_area_prompt.Controls
            If ctrl.Height > 0 AndAlso ctrl.Visible Then
                cont += 1
            End If
        Next
        Return cont
    End Function

    ''' <summary>
    ''' On an exception a message is shown and 0 is returned, the Integer default, so placement
    ''' falls back to the top.
    ''' </summary>
    Private Function getHeightCtrls() As Integer
        Dim height As Integer = 0
        Try
            For Each ctrl As Control In Me._pnlAreaTrabajo.Controls
                If GetType(CTRL_REPPROMPT).Equals(ctrl.GetType) Then
                    height = height + ctrl.Height
                End If
            Next
            Return height
        Catch ex As Exception
            MessageBox.Show("CTRL_REPPROMPT.getHeightControls" & ex.TargetSite.Name & " --" & ex.Message, "Clases", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
