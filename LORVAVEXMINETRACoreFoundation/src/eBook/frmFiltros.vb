Imports System.Windows.Forms

Namespace eBook
''' <summary>
''' Formulario para agregar filtros a la carga de la clase eBook
''' </summary>
''' <remarks></remarks>
Public Class frmFiltros

#Region "Variables"
    ''' <summary>
    ''' Ayuda a controlar que la forma se haya aceptado
    ''' </summary>
    ''' <remarks></remarks>
    Private _SeleccionOK As Boolean
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' Panel que contiene los filtros a usar
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pnlFiltros As Panel
    ''' <summary>
    ''' Indica si el resultado del formulario es válido o no
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property SeleccionOK As Boolean
        Get
            Return _SeleccionOK
        End Get
    End Property
    ''' <summary>
    ''' Establece y obtiene las opciones tomadas de los filtros
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Variables As DataTable
#End Region
#Region "Metodos"
    ''' <summary>
    ''' Constructor para establecer el valor de la variable privada Panel de filtros
    ''' </summary>
    ''' <param name="pnlFiltros">panel de los filtros</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal pnlFiltros As Panel)
        InitializeComponent()
        Me.pnlFiltros = pnlFiltros
        Me._SeleccionOK = False
    End Sub
    ''' <summary>
    ''' Constructor para establecer el valor de la variable privada de la tabla de opciones
    ''' </summary>
    ''' <param name="dtVARIABLES">Tabla con las veiables que se usaron en las veces anteriores</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dtVARIABLES As DataTable)
        InitializeComponent()
        Me.Variables = dtVARIABLES
        Me._SeleccionOK = False
    End Sub
    Private Function ValidaDatos() As Boolean
        Try
            ValidaDatos = True

        Catch myException As Exception
            System.Windows.Forms.MessageBox.Show("Error en " & myException.TargetSite.Name & " -> " & myException.Message, "Atención", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Devuelve en número de filtros seleccionados
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _Cuenta_Filtros() As Integer

        Dim index As Integer = 0
        Try
            ' Every control in pnlAreaTrabajo must be a CTRL_SELFILTRO, or the loop throws. On
            ' error the function returns 0.
            For Each ctrlBaseComp As CTRL_SELFILTRO In Me.pnlAreaTrabajo.Controls
                index += 1
            Next

            Return index
        Catch myException As Exception
            System.Windows.Forms.MessageBox.Show("Error en " & myException.TargetSite.Name & " -> " & myException.Message, "Atención", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Guarda las opciones tomadas en una tabla
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _Guarda_Opciones()
        Try
            Dim ctrlBase As CTRL_SELFILTRO
            Dim dr() As DataRow
            ' With no rows, or in pnlFiltros mode where Variables is Nothing, nothing is written
            ' back.
            If (Me.Variables IsNot Nothing AndAlso Me.Variables.Rows.Count > 0) Then
                'recorre los controles de salida e inicio
                For Each ctrlBaseComp As CTRL_SELFILTRO In Me.pnlAreaTrabajo.Controls
                    ctrlBase = ctrlBaseComp
                    ' Single quotes in the filter name are doubled so the name stays one literal
                    ' in the Select expression. Every row with that variable name gets the value;
                    ' if none match, nothing is written.
                    dr = Me.Variables.Select("variable = '" & ctrlBase.nomFiltro.Trim.Replace("'", "''") & "'", "", DataViewRowState.CurrentRows)
                    If (ctrlBase.tipoCampo = "Fecha") Then
                        For i = 0 To dr.Length - 1
                            ' Dates are stored as short date strings in the current culture's
                            ' format.
                            dr(i)("Valor") = ctrlBase.dtpFiltro.Value.ToShortDateString
                        Next
                    Else
                        For i = 0 To dr.Length - 1
                            dr(i)("Valor") = ctrlBase.txtFiltro.Text.Trim
                        Next
                    End If
                Next

            End If
        Catch myException As Exception
            System.Windows.Forms.MessageBox.Show("Error en " & myException.TargetSite.Name & " -> " & myException.Message, "Atención", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    Private Sub frmFiltros_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            ' Escape closes the form without setting _SeleccionOK, so the caller sees False and
            ' Variables is not updated.
            Me.Dispose()
        End If
    End Sub


    Private Sub frmFiltros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ctrlFiltro As CTRL_SELFILTRO
        Dim CampoTemp As CTRL_FILTRO
        Dim AlturaCtrl As Integer
        Try

            ' When pnlFiltros is set, Variables is ignored. Each constructor sets only one of
            ' them.
            If (Me.pnlFiltros IsNot Nothing) Then
                For Each CampoTemp In Me.pnlFiltros.Controls
                    ' Only filters with chkPreguntar checked get an input.
                    If CampoTemp.chkPreguntar.CheckState = Windows.Forms.CheckState.Checked Then
                        ctrlFiltro = New CTRL_SELFILTRO(Me.pnlAreaTrabajo, CampoTemp, Me.StatusBar1)
                        ctrlFiltro.addControl()
                        ' Only the last control's height is kept. The form height below assumes
                        ' every filter has the same height: 3 filters of 30 px give 3 * 30 + 200 =
                        ' 290.
                        AlturaCtrl = ctrlFiltro.Height
                    End If
                Next
                'funciona carga de filtros sin opciones previas
            ElseIf (Me.Variables IsNot Nothing) Then
                For Each dr As DataRow In Me.Variables.Rows
                    ' The table must have the columns variable, Valor, ValorLiteral, tipoCampo,
                    ' tablafiltro and TipoFiltro. A missing column ends the load with the error
                    ' message.
                    ctrlFiltro = New CTRL_SELFILTRO(Me.pnlAreaTrabajo, dr("variable").ToString.Trim, _
                                                    dr("Valor").ToString.Trim, dr("ValorLiteral").ToString.Trim, _
                                                    dr("tipoCampo").ToString.Trim, dr("tablafiltro").ToString.Trim, _
                                                    dr("TipoFiltro").ToString.Trim, Me.StatusBar1)
                    ctrlFiltro.addControl()
                    AlturaCtrl = ctrlFiltro.Height
                Next
            End If

            'mueve la forma según sea la posición de los controles
            Me.Size = New System.Drawing.Size(Me.Size.Width, Me._Cuenta_Filtros * AlturaCtrl + 200)
            Try
                ' Brings this process to the foreground. A failure is ignored so loading
                ' continues.
                AppActivate(Process.GetCurrentProcess.Id)
            Catch
            End Try
        Catch myException As Exception
            System.Windows.Forms.MessageBox.Show("Error en " & myException.TargetSite.Name & " -> " & myException.Message, "Atención", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        If Me.ValidaDatos Then
            Me._Guarda_Opciones()
            ' Values are written into Variables before the flag is set and the form closes.
            Me._SeleccionOK = True
            Me.Close()
        Else
            System.Windows.Forms.MessageBox.Show("Los valores propuestos no son correctos, por favor revielos.", "Sistema", System.Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
        End If
    End Sub


End Class
End Namespace
