Namespace Forms
''' <summary>
''' Lists shortcut keys and what they do: the ones of the tools (Funciones.Teclas_) or the ones
''' the caller gives.
''' </summary>
Partial Public Class Teclas

    Public Sub New()
        Me.New(New String() {"Alt+S", "Alt+D", "Alt+C", "Alt+M", "Alt+L", "Alt+P"},
               New String() {"Calculadora", "Agenda", "Calendario", "Mensajería interna", "Cambiar contraseña", "Preguntas"})
    End Sub

    ''' <summary>keys(i) is described by desc(i); keys without a name are not listed.</summary>
    Public Sub New(ByVal keys() As String, ByVal desc() As String)
        InitializeComponent()
        For i As Integer = 0 To keys.Length - 1
            If Not String.IsNullOrEmpty(keys(i)) Then
                LvTeclas.Items.Add(New ListViewItem(New String() {keys(i), If(i < desc.Length, desc(i), String.Empty)}))
            End If
        Next
    End Sub

End Class
End Namespace
