Imports System.IO
Imports LORVAVEX.EVRERA.Classes

Namespace Forms
''' <summary>
''' F1 help of a control: shows the text of the help file of the control, kept in the help folder
''' as "form.control[index].txt", or the message it is given.
''' </summary>
Partial Public Class AyudaF1

    Private Const NO_HELP_MESSAGE As String = "No hay ayuda disponible para este campo."

    Public Sub New(ByVal path As String, ByVal ctrl As Control)
        Me.New(path, ctrl, String.Empty, Nothing)
    End Sub

    Public Sub New(ByVal path As String, ByVal ctrl As Control, ByVal idx As String, ByVal usr As CLS_USUARIO)
        InitializeComponent()
        Me.Text = "Ayuda: " & ctrl.Name
        Dim archivo As String = HelpFileName(path, ctrl, idx)
        If File.Exists(archivo) Then
            Txt_Ayuda.Text = File.ReadAllText(archivo)
        Else
            Txt_Ayuda.Text = NO_HELP_MESSAGE
        End If
    End Sub

    Public Sub New(ByVal ctrl As Control, ByVal msg As String)
        InitializeComponent()
        Me.Text = "Ayuda: " & ctrl.Name
        Txt_Ayuda.Text = msg
    End Sub

    ''' <summary>The help file of a control: the folder, then the name of its form, the control's name and the index.</summary>
    Private Shared Function HelpFileName(ByVal path As String, ByVal ctrl As Control, ByVal idx As String) As String
        Dim formName As String = String.Empty
        If ctrl.FindForm() IsNot Nothing Then formName = ctrl.FindForm().Name & "."
        Return IO.Path.Combine(If(path, String.Empty), formName & ctrl.Name & If(idx, String.Empty) & ".txt")
    End Function

End Class
End Namespace
