Namespace Forms.Generic
''' <summary>
''' Base of the selection dialogs of the eBook: a title, a list of options and a row of buttons
''' with Cancelar. bContinua keeps one handler from running while another is still working.
''' </summary>
Public Class FRM_EBook_Seleccion1

    Protected bContinua As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub btnCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancelar.Click
        Me.Close()
    End Sub

End Class
End Namespace
