' Lets the user pick an item from a combo box and confirms with an OK dialog result. When
' IsMandatory is on, accept is refused until an item is selected.
Namespace Forms.Generic
Public Class xFrmSimpleComboSelector

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property IsMandatory() As Boolean
        Get
            Return p_bIsMandatory
        End Get
        Set(value As Boolean)
            p_bIsMandatory = value
        End Set
    End Property
    ''' <summary>
    ''' False by default, so any choice, including no selection at all, is accepted unless the
    ''' caller turns this on.
    ''' </summary>
    Private p_bIsMandatory As Boolean

    Private Sub btnCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        ' Closes without setting DialogResult in this code.
        Me.Close()
    End Sub

    Private Sub btnAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAceptar.Click
        ' When Check returns False, the form stays open and DialogResult is left unchanged.
        If Not Check() Then Return
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Function Check() As Boolean
        Try
            If Me.IsMandatory Then
                ' SelectedIndex is -1 when nothing is chosen.
                If Me.ComboBoxEdit.SelectedIndex < 0 Then
                    MessageBox.Show("Se requiere este valor")
                    Me.ComboBoxEdit.Focus()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' After this message the function ends without a Return, so it yields False and accept
            ' is refused.
            MessageBox.Show(String.Format("Requiere un Identificador: {0}", ex.Message))
        End Try
    End Function

End Class
End Namespace
