' Represents one report prompt as a user control hosted in a work panel. The constructor takes the
' panel and copies the prompt, help and order ids from a DataRow. addControl then stacks the
' control in that panel, using ControlCount for its position. In selection mode the user types a
' code or presses F4 to pick one from a help lookup keyed by the help id.
Namespace eBook
Public Class CTRL_PARTBOOK

    Public Sub New(ByVal pnlAreaTrabajo As Panel, ByVal RowPrompt As DataRow)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Panel = pnlAreaTrabajo

        ' The ids are copied only when the row exists and all three columns are non-null;
        ' otherwise each keeps its default 0 until its property is set.
        If Not RowPrompt Is Nothing AndAlso Not IsDBNull(RowPrompt(PROMPT_ID)) AndAlso Not IsDBNull(RowPrompt(HELP_ID)) AndAlso Not IsDBNull(RowPrompt(L_ORDER)) Then
            m_idPrompt = RowPrompt(PROMPT_ID)
            m_idHelp = RowPrompt(HELP_ID)
            m_listOrder = RowPrompt(L_ORDER)
        End If

    End Sub

    Private Panel As Panel

    Dim m_viewOnly As Boolean = True
    Dim m_withSeleccion As Boolean = False

    ''' <summary>
    ''' Setting True switches from view-only to selection mode, hiding the checkbox and showing the
    ''' text box; setting False only clears the flag.
    ''' </summary>
    Public WriteOnly Property ViewSeleccion() As Boolean
        Set(ByVal Value As Boolean)
            m_withSeleccion = Value
            If m_withSeleccion Then
                m_viewOnly = False
                chkPreguntar.Visible = False
                txtSeleccion.Visible = True
            End If
        End Set
    End Property
    Private m_idPrompt As Integer
    Public Property IdPrompt() As Integer
        Get
            Return m_idPrompt
        End Get
        Set(ByVal Value As Integer)
            m_idPrompt = Value
        End Set
    End Property

    Private m_idHelp As Integer
    Public Property IdHelp() As Integer
        Get
            Return m_idHelp
        End Get
        Set(ByVal Value As Integer)
            m_idHelp = Value
        End Set
    End Property

    Private m_listOrder As Integer
    Public Property listOrder() As Integer
        Get
            Return m_listOrder
        End Get
        Set(ByVal Value As Integer)
            m_listOrder = Value
        End Set
    End Property

    Public Sub addControl()
        ' The location is set before the Add, so the count excludes this control. For example,
        ' with 3 controls already present, the new one goes at (10, 75).
        Try
            'Desplazamiento de 25 pixeles
            Me.Location = New Point(10, ControlCount() * 25)
            Panel.Controls.Add(Me)
        Catch ex As Exception
            MessageBox.Show("Error en el llamado del método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
    End Sub

    Private Sub wrkSeleccion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSeleccion.GotFocus
        ' Writes the hint to the second panel of the status bar on the host form, which is cast to
        ' frmInputRepPrompts.
        CType(Panel.FindForm(), frmInputRepPrompts).sbStatus.Panels(1).Text = "Ingrese Codigo o use F4 para buscar Item"
    End Sub
    Private Sub wrkSeleccion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSeleccion.KeyDown
        ' A help lookup is built on every keystroke, but only F4 opens it. A picked row's CAMPO1
        ' value is trimmed into the box; Nothing leaves the text unchanged.
        Dim ClsTablas As New CLS_TAB_EST(m_idHelp)
        Dim row As DataRow

        If e.KeyCode = Keys.F4 Then
            row = ClsTablas.showSimpleHelp
            If Not row Is Nothing Then
                txtSeleccion.Text = row.Item(ClsTablas.CAMPO1).ToString.Trim
            End If
        End If

    End Sub

    Public Function ControlCount() As Integer
        Dim count As Integer = 0
        Try
            ' Without a panel, the function returns the default 0.
            If Not Panel Is Nothing Then
                Dim ctrl As CTRL_PARTBOOK
                For Each ctrl In Panel.Controls
                    count += 1
                Next
                Return count
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el llamado del método: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

End Class
End Namespace
