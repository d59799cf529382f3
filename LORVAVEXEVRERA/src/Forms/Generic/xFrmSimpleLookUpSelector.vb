' Dialog that lets the user pick an entry from a lookup and confirms it with OK only when
' validation passes; IsMandatory decides whether an empty pick is rejected.
Namespace Forms.Generic
Public Class xFrmSimpleLookUpSelector

    Public Property IsMandatory As Boolean

    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click

        ' Closes without setting OK, so a caller checking for OK treats this as no selection.
        Me.Close()

    End Sub

    Private Sub cmdAceptar_Click(sender As Object, e As EventArgs) Handles cmdAceptar.Click

        If Not Validar() Then Exit Sub

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    Private Function Validar() As Boolean

        Try


            ' When not mandatory, an empty lookup is accepted.
            If IsMandatory Then
                If LookUpEdit.EditValue Is Nothing Then
                    MessageBox.Show("No ha seleccionado un elemento.")
                    LookUpEdit.Focus()
                    Return False
                End If
            End If


            Return True

        Catch ex As Exception
            ' No Return follows, so the function yields False and the dialog stays open.
            MessageBox.Show($"Ocurrió un error en la validación del formulario. Descripción: {ex.Message}")
        End Try

    End Function

End Class
End Namespace
