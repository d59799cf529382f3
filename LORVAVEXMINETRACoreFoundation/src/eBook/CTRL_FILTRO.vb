' A user control that stands for one condition row in a filter builder. Each row has a connector
' combo, an operator combo, a value editor (a text box or a date picker), an "ask at run time"
' checkbox and a close button. A constructor stores the field metadata and fills the operator
' table. addControl then picks the editor by field type, places the row under the filter rows
' already in the host panel and adds itself there. F4 in the value box opens a lookup of candidate
' values, and closing a row removes it and restacks the rows that remain.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Utils
Namespace eBook
Public Class CTRL_FILTRO
#Region "Protected Properties"
    Private iCve_bloq As Integer
    Private cDes_bloq As String = String.Empty
    Private cNomCampo As String = String.Empty
    Private cDescCampo As String = String.Empty
    Private cTipoSec As String = String.Empty
    Private cTipoCampo As String = String.Empty
    Private cTab_Enc As String = String.Empty
    Private cTab_Det As String = String.Empty
    ''' <summary>
    ''' Default operator key. Load selects it in cboOperador, so a value set through OPERATOR before
    ''' the control loads becomes the initial selection.
    ''' </summary>
    Private iOperator As String = LORVAVEX.EVRERA.Funciones.OPERADOR_IGUAL
    Private iHelpId As Integer
    ''' <summary>
    ''' Built from the SECTION_FILTER prefix followed by the id, so id 3 yields the prefix with "3"
    ''' appended.
    ''' </summary>
    Private Namefiltro As String = String.Empty
    Private iIdFiltro As Integer
    ''' <summary>
    ''' These two flags only take effect in addControl, so set them before calling it.
    ''' </summary>
    Private bDisplaychkPreguntar As Boolean = True
    Private bDisplayBotonCerrar As Boolean = False
#End Region
#Region "Constructors"
    ''' <summary>
    ''' Constructor for block-based fields. The block key and the header and detail table names it
    ''' stores let F4 query distinct values from the database. iHelpId stays 0 here.
    ''' </summary>
    Public Sub New(ByVal pnlAreaTrabajo As Panel, ByVal Cve_bloq As Integer, ByVal DescBloq As String, ByVal nomCampo As String, ByVal descCampo As String, ByVal TipoSec As String, ByVal TipoCampo As String, ByVal Tab_Enc As String, ByVal Tab_Det As String, ByVal id As Integer)
        ' This call is required by the Windows Form Designer.

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.pnlAreaTrabajo = pnlAreaTrabajo
        Me.iCve_bloq = Cve_bloq
        Me.cDes_bloq = DescBloq
        Me.cNomCampo = nomCampo
        Me.cDescCampo = descCampo
        Me.cTipoSec = TipoSec
        Me.cTipoCampo = TipoCampo
        Me.cTab_Enc = Tab_Enc
        Me.cTab_Det = Tab_Det
        Me.iIdFiltro = id
        Me.Namefiltro = LORVAVEX.MINETRA.CoreFoundation.Utils.STATICS.SECTION_FILTER & id
        ' Must run after cTipoCampo is assigned, because the "Entre" operator row depends on the
        ' field type.
        setDtOperadores()
    End Sub

    ''' <summary>
    ''' Constructor for fields without a block. Cve_bloq stays 0 and Tab_Enc stays empty, so F4
    ''' skips the database branch and uses helpId when it is positive.
    ''' </summary>
    Public Sub New(ByVal pnlAreaTrabajo As Panel, ByVal nomCampo As String, ByVal descCampo As String, ByVal TipoSec As String, ByVal TipoCampo As String, ByVal helpId As Integer, ByVal id As Integer)
        ' This call is required by the Windows Form Designer.

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.pnlAreaTrabajo = pnlAreaTrabajo
        Me.cNomCampo = nomCampo
        Me.cDescCampo = descCampo
        Me.cTipoSec = TipoSec
        Me.cTipoCampo = TipoCampo
        Me.iHelpId = helpId
        Me.iIdFiltro = id
        Me.Namefiltro = LORVAVEX.MINETRA.CoreFoundation.Utils.STATICS.SECTION_FILTER & id
        setDtOperadores()
    End Sub
#End Region

#Region "Public Instances"
    Public Property Cve_bloq() As Integer
        Get
            Return Me.iCve_bloq
        End Get
        Set(ByVal pCve_bloq As Integer)
            Me.iCve_bloq = pCve_bloq
        End Set
    End Property

    Public Property Des_Bloq() As String
        Get
            Return Me.cDes_bloq
        End Get
        Set(ByVal pDes_Bloq As String)
            Me.cDes_bloq = pDes_Bloq
        End Set
    End Property
    Public Property nomCampo() As String
        Get
            Return Me.cNomCampo
        End Get
        Set(ByVal pnomCampo As String)
            Me.cNomCampo = pnomCampo
        End Set
    End Property
    Public Property descCampos() As String
        Get
            Return Me.cDescCampo
        End Get
        Set(ByVal value As String)
            Me.cDescCampo = value
        End Set
    End Property
    Public Property tipoSec() As String
        Get
            Return Me.cTipoSec
        End Get
        Set(ByVal ptipoSec As String)
            Me.cTipoSec = ptipoSec
        End Set
    End Property
    Public Property tipoCampo() As String
        Get
            Return Me.cTipoCampo
        End Get
        Set(ByVal ptipoCampo As String)
            Me.cTipoCampo = ptipoCampo
        End Set
    End Property
    ''' <summary>
    ''' Holds the operator's VALUE_MEMBER key, such as OPERADOR_IGUAL or LIKE_VL, not the displayed
    ''' symbol.
    ''' </summary>
    Public Property [OPERATOR]() As String
        Get
            Return Me.iOperator
        End Get
        Set(ByVal pOperator As String)
            Me.iOperator = pOperator
        End Set
    End Property

    Public Property Tab_Enc() As String
        Get
            Return Me.cTab_Enc
        End Get
        Set(ByVal pTab_Enc As String)
            Me.cTab_Enc = pTab_Enc
        End Set
    End Property
    Public Property Tab_Det() As String
        Get
            Return Me.cTab_Det
        End Get
        Set(ByVal pTab_Det As String)
            Me.cTab_Det = pTab_Det
        End Set
    End Property
    Public ReadOnly Property NombreFiltro As String
        Get
            Return Me.Namefiltro
        End Get
    End Property
    Public ReadOnly Property IdFiltro As Integer
        Get
            Return Me.iIdFiltro
        End Get
    End Property
    Public Property DisplaychkPreguntar As Boolean
        Get
            Return Me.bDisplaychkPreguntar
        End Get
        Set(ByVal value As Boolean)
            Me.bDisplaychkPreguntar = value
        End Set
    End Property
    Public Property DisplayBotonCerrar As Boolean
        Get
            Return Me.bDisplayBotonCerrar
        End Get
        Set(ByVal value As Boolean)
            Me.bDisplayBotonCerrar = value
        End Set
    End Property
    ''' <summary>
    ''' Host panel. Both constructors set it, and addControl, the close button and the restacking
    ''' all use it.
    ''' </summary>
    Public Property pnlAreaTrabajo As Panel

    ''' <summary>
    ''' Adds the row to the host panel only when field name, description, section type and field
    ''' type are all non-empty. Otherwise it does nothing and reports nothing.
    ''' </summary>
    Public Sub addControl()
        Try
            If Me.cNomCampo <> String.Empty AndAlso Me.cDescCampo <> String.Empty AndAlso Me.tipoSec <> String.Empty AndAlso Me.tipoCampo <> String.Empty Then
                ' The empty separators concatenate the parts directly, so block "A", section "E"
                ' and field "Fecha" show as "AEFecha". In the second constructor the block
                ' description is empty.
                Me.txtCampo.Text = Me.cDes_bloq & "" & Me.cTipoSec & "" & Me.cDescCampo

                ' Date fields edit through the picker, and every other type uses the text box.
                Dim esBType As Boolean = (Me.cTipoCampo = LORVAVEX.EVRERA.Funciones.const_tipo_fecha)
                If esBType Then
                    Me.txtFiltro.Visible = False
                    Me.dtpFiltro.Visible = True
                Else
                    Me.txtFiltro.Visible = True
                    Me.dtpFiltro.Visible = False
                End If
                ' The count is taken before this row is added, so with two rows already present
                ' and a height of 30 this row lands at y = 2 * 30 + 20 = 80.
                Dim TotalControles As Integer = Me.getCtrlFiltroForm()
                Me.Location = New Point(0, TotalControles * Me.Height + 20)
                Me.chkPreguntar.Visible = DisplaychkPreguntar
                Me.btnCerrar.Visible = DisplayBotonCerrar
                ' The first row has nothing before it to join with, so its connector combo is
                ' hidden.
                If TotalControles <= 0 Then Me.cboConcatena.Visible = False

                ' Defaults the connector to the first entry when none is chosen yet.
                If cboConcatena.SelectedIndex < 0 Then cboConcatena.SelectedIndex = 0

                pnlAreaTrabajo.Controls.Add(Me)

            End If

        Catch ex As Exception
            ' Failures are shown in a message box and not rethrown, so the caller cannot tell
            ' whether the row was added.
            MessageBox.Show("Error al agregar el control " & ex.TargetSite.Name & STR_SEPARADOR_DPOINT & ex.Message, FORMS_MESSAGES.MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region
#Region "Private Instances"
    Private Sub txtFiltro_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFiltro.KeyPress
        ' Only integer fields restrict typing. Any character that is not a number or a control key
        ' is swallowed.
        Dim esNbr As Boolean = Me.cTipoCampo = PROCNASA.Funciones.const_tipo_entero
        If esNbr Then
            Dim key As Char = e.KeyChar
            If Not Char.IsNumber(key) AndAlso Not Char.IsControl(key) Then
                e.Handled = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' F4 offers a lookup for the value. The source is the block's own table when the row has a
    ''' block, otherwise the help table given by iHelpId, and nothing when neither applies.
    ''' </summary>
    Private Sub txtFiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFiltro.KeyDown
        Try
            Dim esF4 As Boolean = e.KeyCode = Keys.F4
            If esF4 Then
                Dim strSQL As String
                Dim cn As SqlClient.SqlConnection
                Dim dt As New Data.DataTable(PROCNASA.Funciones.TABLE_EST)
                ' The database branch needs a positive block key and a non-blank header table
                ' name.
                Dim esSecc As Boolean = (Me.Cve_bloq > 0 AndAlso Me.Tab_Enc.Trim <> String.Empty)
                If esSecc Then
                    ' GROUP BY on the single selected field returns each distinct value once. A
                    ' section type equal to LINE_ENC reads the header table, and any other value
                    ' reads the detail table.
                    strSQL = STATICS.STR_SELECT & Me.nomCampo & STATICS.STR_FROM & IIf(Me.tipoSec = STATICS.LINE_ENC, Me.Tab_Enc, Me.Tab_Det) & STATICS.STR_GROUP_BY & Me.nomCampo
                    cn = New SqlClient.SqlConnection(PROCNASA.[GLOBAL].CONFIG.CONN_STRING_BOOK)
                    Try
                        cn.Open()
                        Dim cmd As New SqlClient.SqlCommand
                        cmd.Connection = cn
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = strSQL
                        Dim da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(dt)
                    Finally
                        cn.Dispose()
                    End Try
                    ' With no rows the lookup is not shown and the text stays unchanged.
                    If dt.Rows.Count > 0 Then
                        ' Opens the lookup over the distinct values. A Nothing result, such as a
                        ' cancelled lookup, leaves the text box as it was.
                        Dim dr As System.Data.DataRow = PROCNASA.Funciones.ayudaF4x_(dt, String.Empty, "" & Me.descCampos, Me.nomCampo, Me.descCampos, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                        If Not dr Is Nothing Then
                            Me.txtFiltro.Text = dr(Me.nomCampo).ToString.Trim
                        End If
                    End If
                ElseIf Me.iHelpId > 0 Then
                    Dim obj As New CLS_TAB_EST(Me.iHelpId)
                    Dim dr As DataRow = obj.showSimpleHelp
                    If Not dr Is Nothing Then
                        ' The returned row is read by the column name held in CAMPO1, trimmed.
                        Me.txtFiltro.Text = dr(obj.CAMPO1.Trim).ToString.Trim
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error al mostrar la ayuda: " & ex.TargetSite.Name & STR_SEPARADOR_DPOINT & ex.Message, FORMS_MESSAGES.MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The row removes itself and then restacks the remaining rows so no gap is left.
    ''' </summary>
    Private Sub btnCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCerrar.Click
        pnlAreaTrabajo.Controls.Remove(Me)
        Me.ReacomodaControles()
    End Sub
    ''' <summary>
    ''' Checked means the value will come from an environment variable chosen in the combo, so both
    ''' value editors are disabled while the combo is shown on top.
    ''' </summary>
    Private Sub chkPreguntar_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPreguntar.CheckStateChanged
        If Me.chkPreguntar.CheckState = CheckState.Checked Then
            Me.txtFiltro.Enabled = False
            Me.dtpFiltro.Enabled = False
            Me.EnvironmentVariablesComboBoxEdit.Visible = True
            Me.EnvironmentVariablesComboBoxEdit.BringToFront()
        Else
            Me.txtFiltro.Enabled = True
            Me.dtpFiltro.Enabled = True
            Me.EnvironmentVariablesComboBoxEdit.Visible = False
            Me.EnvironmentVariablesComboBoxEdit.SendToBack()
        End If
    End Sub
    Private Sub CTRL_FILTRO_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The operator is preselected only when the combo already has a bound source with items.
        If cboOperador.DataSource IsNot Nothing AndAlso cboOperador.Items.Count > 0 Then cboOperador.SelectedValue = Me.[OPERATOR]
        AddLoadEnvironmentVariables()
    End Sub

    ''' <summary>
    ''' Repositions every control in the panel by its order, using this row's height and the same
    ''' +20 offset as addControl. The first control hides its connector combo. The loop variable is
    ''' typed CTRL_FILTRO, so the panel is expected to hold only filter rows.
    ''' </summary>
    Private Sub ReacomodaControles()
        Try
            Dim ctrl As CTRL_FILTRO
            Dim i As Integer = 0
            For Each ctrl In pnlAreaTrabajo.Controls
                ctrl.Location = New Point(0, i * Me.Height + 20)
                If i = 0 Then ctrl.cboConcatena.Visible = False
                i += 1
            Next
        Catch ex As Exception
            MessageBox.Show("Error al reacomodar los controles" & ex.TargetSite.Name & STR_SEPARADOR_DPOINT & ex.Message, FORMS_MESSAGES.MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Counts panel children whose runtime type is exactly CTRL_FILTRO, so derived types are not
    ''' counted. After an error it shows a message and returns 0, the function's default value.
    ''' </summary>
    Private Function getCtrlFiltroForm() As Integer
        Try
            Dim ctrlFiltroExistentes As Integer = 0
            Dim ctrl As Control
            For Each ctrl In pnlAreaTrabajo.Controls
                If GetType(CTRL_FILTRO).Equals(ctrl.GetType) Then
                    ctrlFiltroExistentes += 1
                End If
            Next
            Return ctrlFiltroExistentes
        Catch ex As Exception
            MessageBox.Show("Error al comprobar si ya existe el control: " & ex.TargetSite.Name & STR_SEPARADOR_DPOINT & ex.Message, FORMS_MESSAGES.MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Fills the operator table with six rows: equals, greater than, less or equal, greater or
    ''' equal, not equal and like. The key goes in VALUE_MEMBER and the shown text in VALUE_DISPLAY.
    ''' </summary>
    Private Sub setDtOperadores()
        Try
            Dim dr As DataRow
            dr = dtOperadores.NewRow
            dr("VALUE_MEMBER") = LORVAVEX.EVRERA.Funciones.OPERADOR_IGUAL
            dr("VALUE_DISPLAY") = " = "
            dtOperadores.Rows.Add(dr)
            dr = dtOperadores.NewRow
            dr("VALUE_MEMBER") = LORVAVEX.EVRERA.Funciones.OPERADOR_MAYOR
            dr("VALUE_DISPLAY") = " > "
            dtOperadores.Rows.Add(dr)
            dr = dtOperadores.NewRow
            dr("VALUE_MEMBER") = LORVAVEX.EVRERA.Funciones.OPERADOR_MENOR_IGUAL
            dr("VALUE_DISPLAY") = " <= "
            dtOperadores.Rows.Add(dr)
            dr = dtOperadores.NewRow
            dr("VALUE_MEMBER") = LORVAVEX.EVRERA.Funciones.OPERADOR_MAYOR_IGUAL
            dr("VALUE_DISPLAY") = " >= "
            dtOperadores.Rows.Add(dr)
            dr = dtOperadores.NewRow
            dr("VALUE_MEMBER") = LORVAVEX.EVRERA.Funciones.OPERADOR_DISTINTO
            dr("VALUE_DISPLAY") = " != "
            dtOperadores.Rows.Add(dr)
            dr = dtOperadores.NewRow()
            dr("VALUE_MEMBER") = MINETRA.CoreFoundation.Utils.STATICS.LIKE_VL
            dr("VALUE_DISPLAY") = " like "
            dtOperadores.Rows.Add(dr)
            ' Only date and integer fields get the between ("Entre") operator, which gives them
            ' seven rows in total.
            If Me.tipoCampo = LORVAVEX.EVRERA.Funciones.const_tipo_fecha Or tipoCampo = LORVAVEX.EVRERA.Funciones.const_tipo_entero Then
                dr = dtOperadores.NewRow()
                dr("VALUE_MEMBER") = MINETRA.CoreFoundation.Utils.STATICS.BETWEEN_VL
                dr("VALUE_DISPLAY") = " Entre "
                dtOperadores.Rows.Add(dr)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al asignar los operadores: " & ex.TargetSite.Name & STR_SEPARADOR_DPOINT & ex.Message, FORMS_MESSAGES.MSG_TITLE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Lists every member name of the eVariable enumeration as a choice for run-time values. Each
    ''' call appends the names again.
    ''' </summary>
    Private Sub AddLoadEnvironmentVariables()
        Dim vars As String() = [Enum].GetNames(GetType(CLS_EnvironmentVariables.eVariable))
        For Each var As String In vars
            EnvironmentVariablesComboBoxEdit.Properties.Items.Add(var)
        Next
    End Sub

#End Region

End Class
End Namespace
