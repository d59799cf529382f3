' Shows a titled list of rows from a caller-supplied DataTable and hands back the value of the row
' the user accepts. The constructor only stores the table and the column names. Binding to the
' list box waits for the first Activated event, so the table must be set before the form is first
' shown. Accepting, by button or double-click, copies the list's SelectedValue into SELECTEDVALUE
' and closes the form, and the caller reads the result from that property.
Namespace Forms.Generic
Public Class frm_EBook_SimpleSelection1

#Region "   Constructores       "
    ''' <summary>
    ''' The title is trimmed and upper-cased for the label, so " pick one " shows as "PICK ONE"; a
    ''' Nothing title raises an exception at the Trim call.
    ''' </summary>
    Public Sub New(ByVal Titulo As String, ByVal OptionSource As DataTable, ByVal OptionDisplayMember As String, ByVal OptionValueMember As String)
        MyBase.New()
        InitializeComponent()
        Me.p_dtOpciones = OptionSource
        Me.p_sOptionDisplayMember = OptionDisplayMember
        Me.p_sOptionValueMember = OptionValueMember
        Me.lblTitulo.Text = Titulo.Trim.ToUpper
    End Sub
#End Region
#Region "   Atributos           "
    ''' <summary>
    ''' Stays True until the first Activated event, so later re-activations, such as returning from
    ''' another window, do not rebind the list.
    ''' </summary>
    Private p_bUnaVez As Boolean = True
    Private p_dtOpciones As DataTable
    Private p_sOptionDisplayMember As String = String.Empty, p_sOptionValueMember As String = String.Empty
    Private p_oValorSeleccionado As Object
#End Region

#Region "   Propiedades         "
    ''' <summary>
    ''' Replacing the table after the first activation does not rebind the list box.
    ''' </summary>
    Public Property OPTIONSOURCE() As DataTable
        Get
            Return p_dtOpciones
        End Get
        Set(value As DataTable)
            p_dtOpciones = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing unless accept found a selection, so a form closed any other way yields
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property SELECTEDVALUE() As Object
        Get
            Return p_oValorSeleccionado
        End Get
    End Property
#End Region

#Region "   Eventos del Formulario"
    Private Sub Frm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If p_bUnaVez Then
                p_bUnaVez = False
                ' bContinua blocks re-entry while the handler runs, and the Finally block sets it
                ' back to True.
                If bContinua Then
                    bContinua = False
                    Cursor = Cursors.WaitCursor
                    lsbOpciones.DataSource = Me.p_dtOpciones
                    ' Blank member names leave the ListBox defaults in place, and SelectedValue
                    ' then returns the selected item itself.
                    If Me.p_sOptionDisplayMember.Trim <> String.Empty Then lsbOpciones.DisplayMember = Me.p_sOptionDisplayMember
                    If Me.p_sOptionValueMember.Trim <> String.Empty Then lsbOpciones.ValueMember = Me.p_sOptionValueMember
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el evento Activated del Form(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub
#End Region

#Region "   Eventos del Control     "
    Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        Try
            If bContinua Then
                bContinua = False
                Cursor = Cursors.WaitCursor
                ' With no table or no selection nothing happens and the form stays open.
                ' DialogResult is never set, so callers must check SELECTEDVALUE rather than the
                ' dialog result.
                If Me.p_dtOpciones IsNot Nothing AndAlso lsbOpciones.SelectedValue IsNot Nothing Then
                    Me.p_oValorSeleccionado = lsbOpciones.SelectedValue
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en el evento Click del ToolButton (" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            bContinua = True
        End Try
    End Sub

    Private Sub lsbOpciones_DoubleClick(sender As Object, e As EventArgs) Handles lsbOpciones.DoubleClick
        ' Double-clicking an item behaves the same as pressing accept.
        btnAceptar_Click(sender, e)
    End Sub

#End Region

End Class
End Namespace
