Imports System.Data.SqlClient

Namespace Forms
''' <summary>
''' Shows a question of C_REVISIONES (folio qFolio) and adds a comment to it, signed with the
''' initials of the user.
''' </summary>
Partial Public Class Comment

    Public qFolio As Integer
    Public userInitials As String

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BtnGuardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnGuardar.Click
        ' A blank comment is ignored and the form stays open.
        If TxtComentario.Text.Trim = String.Empty Then Return
        Try
            Using oConn As New SqlConnection([GLOBAL].CONFIG.CONN_STRING_PASS)
                ' ISNULL keeps the append working when COMENTARIOS is still NULL, which would
                ' otherwise make the whole sum NULL.
                Using oCmd As New SqlCommand("UPDATE C_REVISIONES SET COMENTARIOS = ISNULL(COMENTARIOS, '') + @COMENTARIO WHERE C_REVISION = @C_REVISION", oConn)
                    ' Each entry starts on a new line with the initials, then the date and time as
                    ' dd/MM/yyyy HH:mm, a colon, and the trimmed text.
                    oCmd.Parameters.AddWithValue("@COMENTARIO", String.Format("{0}{1} {2:dd/MM/yyyy HH:mm}: {3}", vbCrLf, userInitials, Now, TxtComentario.Text.Trim))
                    oCmd.Parameters.AddWithValue("@C_REVISION", qFolio)
                    oConn.Open()
                    oCmd.ExecuteNonQuery()
                End Using
            End Using
            ' This runs only when the update succeeded. On a failure the message is shown and the
            ' form stays open with the text kept.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("Error al guardar el comentario. " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
