' Builds one filter row for a work panel: a label for the field, a disabled operator box named
' Label1, and either a text box or a date picker for the value. The row is set up either from an
' existing CTRL_FILTRO, copying its operator list and selection, or from plain strings giving
' field, description, comparison, type and help table. After construction, addControl fills the
' row, stacks it below the rows already in the panel and adds it there. The text box limits keys
' for Integer fields, shows the field in the status bar while focused, and on F4 or double-click
' lists distinct database values to pick from.
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook
Public Class CTRL_SELFILTRO

#Region "Constructores"
    ''' <summary>
    ''' Only the panel, source filter and status bar are set here, so the string fields stay Nothing
    ''' and every handler takes its CTRL_FILTRO branch whenever ctrlFiltro is not Nothing.
    ''' </summary>
    Public Sub New(ByVal pnlAreatrabajo As System.Windows.Forms.Panel, ByVal ctrlFiltro As CTRL_FILTRO, ByVal stabar As System.Windows.Forms.StatusBar)
        MyBase.New()
        Me.InitializeComponent()
        Me.pnlAreaTrabajo = pnlAreatrabajo
        Me.ctrlFiltro = ctrlFiltro
        Me.statusBar = stabar
    End Sub

    'Constructor sobrecargado'
    Public Sub New(ByVal pnlAreatrabajo As System.Windows.Forms.Panel, ByVal nomFiltro As String, ByVal descFiltro As String, ByVal Compara As String, ByVal tipoCampo As String, ByVal tablaAyuda As String, ByVal Campo As String, ByVal stabar As System.Windows.Forms.StatusBar)
        ' This overload leaves m_ctrlFiltro as Nothing, so addControl, the key filter and the help
        ' lookup all use the string fields set below.
        MyBase.New()
        Me.InitializeComponent()
        Me.pnlAreaTrabajo = pnlAreatrabajo
        Me.nomFiltro = nomFiltro
        ' The descFiltro setter writes Label3.Text, so it has to run after InitializeComponent has
        ' created the label.
        Me.descFiltro = descFiltro
        Me.Compara = Compara
        Me.TablaAyuda = tablaAyuda
        Me.nomCampo = Campo

        Me.tipoCampo = tipoCampo
        Me.statusBar = stabar
    End Sub
#End Region

    'DATOS DE FILTRO'
#Region "Propiedades"
    Public Property nomFiltro() As String
        Get
            Return m_nomFiltro
        End Get
        Set(ByVal Value As String)
            m_nomFiltro = Value
        End Set
    End Property
    Public Property descFiltro() As String
        Get
            Return m_descFiltro
        End Get
        Set(ByVal Value As String)
            m_descFiltro = Value
            ' The label is kept in step with the description, so setting the property later also
            ' changes the text shown.
            Me.Label3.Text = Me.m_descFiltro
        End Set
    End Property
    Public Property tipoCampo() As String
        Get
            Return m_tipoCampo
        End Get
        Set(ByVal Value As String)
            m_tipoCampo = Value
        End Set
    End Property
    Public Property Compara() As String
        Get
            Return m_Compara
        End Get
        Set(ByVal Value As String)
            m_Compara = Value
        End Set
    End Property
    Public Property TablaAyuda() As String
        Get
            Return m_tablaAyuda
        End Get
        Set(ByVal Value As String)
            m_tablaAyuda = Value
        End Set
    End Property
    Public Property nomCampo() As String
        Get
            Return m_nomCampo
        End Get
        Set(ByVal Value As String)
            m_nomCampo = Value
        End Set
    End Property
    Public Property ctrlFiltro() As CTRL_FILTRO
        Get
            Return m_ctrlFiltro
        End Get
        Set(value As CTRL_FILTRO)
            m_ctrlFiltro = value
        End Set
    End Property
    Public Property pnlAreaTrabajo() As System.Windows.Forms.Panel
        Get
            Return m_pnlAreaTrabajo
        End Get
        Set(ByVal Value As System.Windows.Forms.Panel)
            m_pnlAreaTrabajo = Value
        End Set
    End Property
#End Region

#Region "Miembros"
    ''' <summary>
    ''' Panel index 1 of this bar carries the field message while the text box has focus.
    ''' </summary>
    Private statusBar As System.Windows.Forms.StatusBar
    Private m_pnlAreaTrabajo As System.Windows.Forms.Panel
    Private m_ctrlFiltro As CTRL_FILTRO
    Private m_nomFiltro As String
    Private m_descFiltro As String
    Private m_tipoCampo As String
    Private m_tablaAyuda As String
    Private m_nomCampo As String
    Private m_Compara As String
#End Region

#Region "Función addcontrol"
    Public Sub addControl()
        Try
            ' A source filter takes precedence; the string fields are read only when no
            ' CTRL_FILTRO was given.
            If Not Me.m_ctrlFiltro Is Nothing Then
                Me.Label3.Text = Me.m_ctrlFiltro.txtCampo.Text
                Me.Label1.DataSource = Me.m_ctrlFiltro.cboOperador.DataSource
                Me.Label1.DisplayMember = Me.m_ctrlFiltro.cboOperador.DisplayMember
                Me.Label1.ValueMember = Me.m_ctrlFiltro.cboOperador.ValueMember
                ' The operator box shares the source's DataSource and copies its selected index,
                ' then is disabled so the row shows the comparison without letting it change.
                Me.Label1.SelectedIndex = Me.m_ctrlFiltro.cboOperador.SelectedIndex
                Me.Label1.Enabled = False

                If Me.m_ctrlFiltro.tipoCampo = "DateTime" Then
                    Me.dtpFiltro.Visible = True
                    Me.txtFiltro.Visible = False

                    ' Only positions above 0 in the environment variable list prefill the value;
                    ' position 0 leaves the picker at its default.
                    If Me.m_ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex > 0 Then
                        Dim value = CLS_EnvironmentVariables.GetEnvironmentVariableValue(Me.m_ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex)
                        ' The value goes into the date picker only when IsDate accepts it, so a
                        ' non-date or Nothing value leaves the picker untouched.
                        Dim b As Boolean = If(value IsNot Nothing, IsDate(value), False)

                        If b Then
                            Me.dtpFiltro.Value = value
                        End If
                    End If
                Else
                    Me.dtpFiltro.Visible = False
                    Me.txtFiltro.Visible = True

                    If Me.m_ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex > 0 Then
                        Dim value = CLS_EnvironmentVariables.GetEnvironmentVariableValue(Me.m_ctrlFiltro.EnvironmentVariablesComboBoxEdit.SelectedIndex)
                        If value IsNot Nothing Then
                            Me.txtFiltro.Text = value.ToString
                        End If
                    End If
                End If
            Else
                ' Setup needs both description and type to be non-blank and a panel present; if
                ' not, the labels stay empty. A Nothing description or type throws here, and the
                ' Catch shows the message, so the row is not added.
                If Me.m_descFiltro.Trim <> String.Empty AndAlso Me.m_tipoCampo.Trim <> String.Empty AndAlso Not Me.m_pnlAreaTrabajo Is Nothing Then
                    Me.Label3.Text = Me.m_descFiltro

                    Me.Label1.Items.Add(Me.m_Compara)
                    Me.Label1.Text = Me.m_Compara
                    Me.Label1.Enabled = False

                    ' This branch treats both "Date" and "DateTime" as dates, while the
                    ' source-filter branch above only checks "DateTime".
                    If Me.m_tipoCampo = "DateTime" OrElse Me.m_tipoCampo = "Date" Then
                        Me.dtpFiltro.Visible = True
                        Me.txtFiltro.Visible = False
                    Else
                        Me.dtpFiltro.Visible = False
                        Me.txtFiltro.Visible = True
                    End If
                End If
            End If

            ' The row count is taken before this row is added, so rows stack top to bottom: with 2
            ' rows already present and Height 30, Y = 2 * 30 + 20 = 80, and the first row sits at
            ' Y = 20.
            Me.Location = New Point(25, (Me.controlsCount() * Me.Height) + 20)
            Me.m_pnlAreaTrabajo.Controls.Add(Me)

        Catch ex As Exception
            MessageBox.Show("Error en ""addcontrol (" & ex.TargetSite.Name & ")"": " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Función txtQry_llenared"
    Private Sub filtro_txtFiltro_keypress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtFiltro.KeyPress
        If Not Me.m_ctrlFiltro Is Nothing Then
            ' For Integer fields only digits and control keys such as Backspace get through; any
            ' other key is marked Handled and never reaches the text. Pasted text is not filtered
            ' here.
            If Me.m_ctrlFiltro.tipoCampo = "Integer" Then
                If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        Else
            If Me.m_tipoCampo = "Integer" Then
                If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    'Keydown: la tecla F4 muestra la ayuda'
    Private Sub filtro_txtFiltro_keydown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtFiltro.KeyDown
        Me.keyi_txtfiltro(e)
    End Sub

    'GotFocus: mensaje de campo en la barra de estado'
    Private Sub filtro_txtFiltro_gotfocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtFiltro.GotFocus
        Try
            If Not Me.m_ctrlFiltro Is Nothing Then
                ' Reading Panels.Item(1) needs a status bar with at least two panels; with fewer,
                ' the exception is caught and shown as a message.
                Me.statusBar.Panels.Item(1).Text = "Campo: " & Me.m_ctrlFiltro.descCampos
            Else
                ' Without a source filter, the message appears only when a help table is set, the
                ' same condition the help lookup needs.
                If Me.m_tablaAyuda.Trim <> String.Empty Then
                    Me.statusBar.Panels.Item(1).Text = "Campo: " & Me.m_descFiltro
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en ""Filtro_txtFiltro_GotFocus (" & ex.TargetSite.Name & ")"": " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'Fin GotFocus"txtFiltro'

    'Leave: control salir sin foco mensaje de campo'
    Private Sub filtro_txtFiltro_Leave(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtFiltro.Leave
        Try
            ' Clearing the panel on Leave undoes the message written in GotFocus.
            Me.statusBar.Panels.Item(1).Text = String.Empty
        Catch ex As Exception
            MessageBox.Show("Error en ""filtro_txtFiltro_Leave (" & ex.TargetSite.Name & ")"": " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    'Fin Leave"txtFiltro'

    'DoubleClick'
    Private Sub txtFiltro_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtFiltro.DoubleClick
        Call ayuda_txtFiltro()
    End Sub
#End Region

#Region "Rutinas y funciones"
    Private Sub keyi_txtfiltro(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' F4 is the only key acted on; any error is dropped by the empty Catch, and
            ' ayuda_txtFiltro reports its own errors.
            If e.KeyCode = Keys.F4 Then
                Me.ayuda_txtFiltro()
            End If
        Catch

        End Try
    End Sub

    Private Sub ayuda_txtFiltro()
        Dim dt As DataTable
        Dim drRow As DataRow = Nothing
        Dim vQry As String = String.Empty
        Dim dtResultado As Boolean = False

        Try
            If Not Me.m_ctrlFiltro Is Nothing Then
                ' The lookup lists each distinct value of the source field, sorted by that field,
                ' from the header table when tipoSec is "Encabezado" and from the detail table
                ' otherwise.
                vQry = "SELECT DISTINCT " & _
                  Me.m_ctrlFiltro.nomCampo & " FROM " & IIf(Me.m_ctrlFiltro.tipoSec = "Encabezado", Me.m_ctrlFiltro.Tab_Enc, Me.m_ctrlFiltro.Tab_Det) & _
                  " ORDER BY " & Me.m_ctrlFiltro.nomCampo

                dt = SqlHelper.ExecuteDatatable(vQry, CONFIG.CONN_STRING_BOOK)

                If Not dt Is Nothing Then
                    ' An empty result opens no list, so the text box keeps its current text.
                    dtResultado = dt.Rows.Count > 0
                End If

                If dtResultado Then
                    ' ayudaF4x_ returns the picked row or Nothing; the text box changes only when
                    ' a row comes back, and the value is trimmed first.
                    drRow = LORVAVEX.EVRERA.Funciones.ayudaF4x_(dt, String.Empty, "AYUDA: " & Me.m_ctrlFiltro.descCampos, Me.m_ctrlFiltro.nomCampo, Me.m_ctrlFiltro.descCampos, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                    If Not drRow Is Nothing Then
                        Me.txtFiltro.Text = drRow(Me.m_ctrlFiltro.nomCampo).ToString.Trim
                    End If
                End If
            Else
                ' Both the help table and the field name must be non-blank, otherwise F4 and
                ' double-click do nothing.
                If Me.m_tablaAyuda.Trim <> String.Empty AndAlso Me.m_nomCampo.Trim <> String.Empty Then
                    vQry = "SELECT DISTINCT " & Me.m_nomCampo & " FROM " & Me.m_tablaAyuda & " ORDER BY " & Me.m_nomCampo
                    dt = SqlHelper.ExecuteDatatable(vQry, CONFIG.CONN_STRING_BOOK)

                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        drRow = LORVAVEX.EVRERA.Funciones.ayudaF4x_(dt, String.Empty, "AYUDA: " & Me.m_descFiltro, Me.m_nomCampo, Me.m_descFiltro, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                        If Not drRow Is Nothing Then
                            Me.txtFiltro.Text = drRow(Me.m_nomCampo).ToString.Trim
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en ""ayuda_txtFiltro(" & ex.TargetSite.Name & ")"": " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Counts the panel's controls to find this row's slot. The loop variable is typed
    ''' CTRL_SELFILTRO, so any other control type in the panel raises a cast error; the message is
    ''' shown and the function returns 0, which puts the new row at Y = 20.
    ''' </summary>
    Private Function controlsCount() As Integer
        Dim i As Integer
        Dim tmp As CTRL_SELFILTRO
        Try
            i = 0
            For Each tmp In Me.m_pnlAreaTrabajo.Controls
                i = i + 1
            Next
            controlsCount = i
        Catch ex As Exception
            MessageBox.Show("Error en ""controlsCount(" & ex.TargetSite.Name & ")"": " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region
End Class
End Namespace
