Imports DevExpress.XtraEditors

Namespace Forms.Generic
Public Class xFrmSimpleNumericEditor


#Region " Attributes "

    ''' <summary>
    ''' Backing field for IsMandatory; it defaults to False, so an empty value is accepted unless
    ''' the caller sets the property first.
    ''' </summary>
    Private mMandatory As Boolean

#End Region

#Region " Properties "

    Public Property IsMandatory() As Boolean
        Get
            Return mMandatory
        End Get
        Set(ByVal value As Boolean)
            mMandatory = value
        End Set
    End Property

#End Region

#Region " Métodos "

    Private Sub CancelButtonSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtonSimpleButton.Click
        ' The designer sets this button's DialogResult to Cancel, so closing reports Cancel.
        Me.Close()
    End Sub

    Private Sub OKButtonSimpleButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButtonSimpleButton.Click
        ' The designer gives this button no DialogResult, so OK is set here for the caller to
        ' read.
        If Not Validacion() Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Function Validacion() As Boolean

        Try
            ' Only a mandatory editor rejects an empty value; otherwise any value, even Nothing,
            ' passes and OK closes the dialog.
            If IsMandatory Then
                If EditorSpinEdit.EditValue Is Nothing Then
                    MessageBox.Show("Debe introducir un valor válido")
                    ' Focus goes back to the spin edit, and the OK handler returns early, so the
                    ' dialog stays open for a value.
                    EditorSpinEdit.Focus()
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            ' The function then ends without a Return, so it yields False and the dialog stays
            ' open.
            MessageBox.Show(String.Format("Error en la carga del documento: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class
End Namespace
