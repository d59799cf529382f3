' Builds a panel of filter-value inputs and stacks it inside a container panel. One constructor
' takes a panel of CTRL_FILTRO controls, the other a DataTable whose rows describe the filters.
' addControl then creates one CTRL_SELFILTRO per checked filter or per row, passing pnlAreaTrabajo
' to each, sizes this panel and appends it below the container's existing controls. ValidaFiltros,
' ModifyTable and UpdateVariables later walk pnlAreaTrabajo's controls to check entries, swap help
' tables and copy entered values back into the DataTable. Each method catches its own exceptions
' and shows them in a message box instead of rethrowing.
Imports LORVAVEX.MINETRA.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Log
Namespace eBook
Public Class CTRL_PNLFILTROS

    ''' <summary>
    ''' Filter definitions used by addControl when no pnlFiltros is set; UpdateVariables writes
    ''' entered values back into its rows.
    ''' </summary>
    Private _Variables As System.Data.DataTable
    Private _pnlFiltros As System.Windows.Forms.Panel
    Private _grpAreaTrabajo As System.Windows.Forms.Panel

    ''' <summary>
    ''' Filters come from the CTRL_FILTRO controls in pnlFiltros; Variables stays Nothing here.
    ''' </summary>
    Public Sub New(ByVal pnlFiltros As Panel, ByVal pnlContainer As Panel)
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()        'Add any initialization after the InitializeComponent() call
        Me.pnlFiltros = pnlFiltros
        Me.grpAreaTrabajo = pnlContainer
    End Sub

    ''' <summary>
    ''' Filters come from the rows of dtFiltros; pnlFiltros stays Nothing, so addControl takes the
    ''' DataTable branch.
    ''' </summary>
    Public Sub New(ByVal dtFiltros As DataTable, ByVal pnlContainer As Panel)
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()        'Add any initialization after the InitializeComponent() call
        Me.Variables = dtFiltros
        Me.grpAreaTrabajo = pnlContainer
    End Sub

    Public Property pnlFiltros() As System.Windows.Forms.Panel
        Get
            Return _pnlFiltros
        End Get

        Set(ByVal value As System.Windows.Forms.Panel)
            _pnlFiltros = value
        End Set

    End Property

    Public Property Variables() As System.Data.DataTable
        Get
            Return _Variables
        End Get

        Set(ByVal value As System.Data.DataTable)
            _Variables = value
        End Set

    End Property

    Public Property grpAreaTrabajo() As System.Windows.Forms.Panel
        Get
            Return _grpAreaTrabajo
        End Get

        Set(ByVal value As System.Windows.Forms.Panel)
            _grpAreaTrabajo = value
        End Set

    End Property

    ''' <summary>
    ''' Creates the inputs, then sizes and positions this panel and adds it to grpAreaTrabajo; the
    ''' cursor is reset in Finally even when an error is reported.
    ''' </summary>
    Public Sub addControl()
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim newCtrlFilter As CTRL_SELFILTRO
            Dim rowVariable As DataRow
            Dim HeightControl As Integer
            ' pnlFiltros takes precedence, so Variables is ignored whenever pnlFiltros is set.
            If Not pnlFiltros Is Nothing Then
                ' Every child is cast to CTRL_FILTRO, so any other control type in pnlFiltros
                ' raises an exception that the catch reports; only filters whose chkPreguntar box
                ' is checked get an input.
                For Each ctrlFiltro As CTRL_FILTRO In pnlFiltros.Controls
                    If ctrlFiltro.chkPreguntar.CheckState = CheckState.Checked Then
                        ' StatusBar is read late-bound from the form hosting grpAreaTrabajo, so
                        ' that form must expose such a member at run time.
                        newCtrlFilter = New CTRL_SELFILTRO(pnlAreaTrabajo, ctrlFiltro, CObj(grpAreaTrabajo.FindForm).StatusBar)
                        newCtrlFilter.addControl()
                        HeightControl = newCtrlFilter.Height
                    End If
                Next
            Else
                If Not Variables Is Nothing Then
                    For Each rowVariable In Variables.Rows
                        newCtrlFilter = New CTRL_SELFILTRO(pnlAreaTrabajo, rowVariable("nomfiltro").ToString.Trim(), rowVariable("titfiltro").ToString.Trim(), _
                                                           rowVariable("tabayuda").ToString.Trim(), rowVariable("tipocampo").ToString.Trim(), rowVariable("forcampo").ToString.Trim(), rowVariable("longitud").ToString.Trim, _
                                                           CObj(grpAreaTrabajo.FindForm).StatusBar)
                        newCtrlFilter.addControl()
                        HeightControl = newCtrlFilter.Height
                    Next
                End If
            End If
            ' Height assumes equal-sized inputs: the CTRL_SELFILTRO count in pnlAreaTrabajo times
            ' the last input's height plus 50, e.g. 3 inputs of 30 give 140; with none created the
            ' height is 50.
            Me.Size = New System.Drawing.Size(grpAreaTrabajo.Width, (Me.contarControls() * HeightControl) + 50)
            ' Location is computed before Me is added, so the Y offset covers only controls
            ' already in the container and this panel lands below them.
            Me.Location = New System.Drawing.Point(0, Me.sumarHeight) 'funcion que suma los controles existentes del grupo para determinar la ubicacion Y del nuevo Fitro
            grpAreaTrabajo.Controls.Add(Me)
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Messages.ErrorControls, ex.TargetSite.Name, ex.Message), My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Points every input whose help table matches the source block's TAB_ENC (trimmed,
    ''' case-insensitive) at the destination block's table and rewrites its description.
    ''' </summary>
    Public Sub ModifyTable(ByVal objBookOri As CLS_BLOQUE, ByVal objBookDes As CLS_BLOQUE)
        Try
            Dim ctrlFilter As CTRL_SELFILTRO
            For Each c As Control In pnlAreaTrabajo.Controls
                ' Exact type comparison skips other controls and any subclass of CTRL_SELFILTRO.
                If GetType(CTRL_SELFILTRO).Equals(c.GetType()) Then
                    ctrlFilter = CType(c, CTRL_SELFILTRO)
                    If ctrlFilter.TablaAyuda.Trim.ToUpper = objBookOri.TAB_ENC.Trim.ToUpper Then
                        ctrlFilter.TablaAyuda = objBookDes.TAB_ENC.Trim
                        ' Keeps the old description from the separator onward behind the
                        ' destination's detail description; if the separator is absent, InStr
                        ' returns 0, Mid raises an exception and the catch reports it.
                        ctrlFilter.descFiltro = objBookDes.getDetailDescription & Mid(ctrlFilter.descFiltro, InStr(ctrlFilter.descFiltro, My.Resources.Messages.SepSelFilter))
                    ElseIf ctrlFilter.TablaAyuda.Trim.ToUpper = objBookOri.TAB_ENC.Trim.ToUpper Then
                        ctrlFilter.TablaAyuda = objBookDes.TAB_ENC.Trim
                        ctrlFilter.descFiltro = objBookDes.getDetailDescription & Mid(ctrlFilter.descFiltro, InStr(ctrlFilter.descFiltro, My.Resources.Messages.SepSelFilter))
                    End If
                    ctrlFilter = Nothing
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(My.Resources.Messages.ErrorControls & ex.TargetSite.Name & My.Resources.Messages.cadSplitText & ex.Message, My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False at the first non-date input that is blank or whitespace; date inputs always
    ''' pass. After an exception is shown the function falls through and returns False.
    ''' </summary>
    Public Function ValidaFiltros() As Boolean
        Try
            For Each ctrlFilter As CTRL_SELFILTRO In Me.pnlAreaTrabajo.Controls
                ' The field type comes from the linked CTRL_FILTRO when there is one, otherwise
                ' from the input's own tipoCampo.
                If Not ctrlFilter.ctrlFiltro Is Nothing Then
                    If ctrlFilter.ctrlFiltro.tipoCampo <> My.Resources.Messages.typeCharDate AndAlso ctrlFilter.txtFiltro.Text.Trim() = String.Empty Then
                        Return False
                    End If
                Else
                    If ctrlFilter.tipoCampo <> My.Resources.Messages.typeCharDate AndAlso ctrlFilter.txtFiltro.Text.Trim() = String.Empty Then
                        Return False
                    End If
                End If

            Next
            Return True
        Catch ex As Exception
            MessageBox.Show(My.Resources.Messages.ErrorControls & ex.TargetSite.Name & My.Resources.Messages.cadSplitText & ex.Message, My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Sums the heights of all controls in grpAreaTrabajo to give the next free Y position; returns
    ''' 0 after reporting an exception.
    ''' </summary>
    Private Function sumarHeight() As Integer
        Dim intHeightTotal As Integer = 0
        Try
            For Each c As Control In grpAreaTrabajo.Controls
                intHeightTotal += c.Height
            Next
            Return intHeightTotal
        Catch ex As Exception
            MessageBox.Show(My.Resources.Messages.ErrorControls & ex.TargetSite.Name & My.Resources.Messages.cadSplitText & ex.Message, My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Counts pnlAreaTrabajo's controls, casting each to CTRL_SELFILTRO; returns 0 after reporting
    ''' an exception.
    ''' </summary>
    Private Function contarControls() As Integer
        Try
            Dim total As Integer = 0
            For Each c As CTRL_SELFILTRO In Me.pnlAreaTrabajo.Controls
                total += 1
            Next
            Return total
        Catch ex As Exception
            MessageBox.Show(My.Resources.Messages.ErrorControls & ex.TargetSite.Name & My.Resources.Messages.cadSplitText & ex.Message, My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Copies each input's current value into the Value column of the matching Variables rows; does
    ''' nothing when the table is missing or empty.
    ''' </summary>
    Private Sub UpdateVariables()
        Try
            If Not Variables Is Nothing AndAlso Variables.Rows.Count > 0 Then
                Dim selectRow As DataRow()
                For Each ctrlFilter As CTRL_SELFILTRO In Me.pnlAreaTrabajo.Controls
                    ' The row filter expression is assembled from resource strings around the
                    ' input's trimmed nomFiltro.
                    selectRow = Variables.Select(My.Resources.Messages.labelFilter & ctrlFilter.nomFiltro.Trim & My.Resources.Messages.closeQuote, String.Empty, DataViewRowState.CurrentRows)
                    If ctrlFilter.tipoCampo = My.Resources.Messages.typeCharDate Then
                        For Each rowSelected As DataRow In selectRow
                            ' Date filters store the picker's date as a short date string in the
                            ' current culture's format; other types store the trimmed text.
                            rowSelected.Item(My.Resources.Messages.labelFilterValue) = ctrlFilter.dtpFiltro.Value.ToShortDateString()
                        Next
                    Else
                        For Each rowSelected As DataRow In selectRow
                            rowSelected.Item(My.Resources.Messages.labelFilterValue) = ctrlFilter.txtFiltro.Text.Trim()
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(My.Resources.Messages.ErrorControls & ex.TargetSite.Name & My.Resources.Messages.cadSplitText & ex.Message, My.Resources.Messages.Msg, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
