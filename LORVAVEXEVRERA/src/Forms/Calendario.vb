Namespace Forms
''' <summary>
''' Calendar. Fecha_ shows it and, when the user accepts, writes the chosen date (dd/MM/yyyy) into
''' the TextBox it was opened from.
''' </summary>
Partial Public Class Calendario

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Function Fecha_(Optional ByVal obj As Object = Nothing) As Date
        If Me.ShowDialog() = DialogResult.OK AndAlso TypeOf obj Is TextBox Then
            DirectCast(obj, TextBox).Text = Format(Calendar.SelectionStart, "dd/MM/yyyy")
        End If
        Return Calendar.SelectionStart
    End Function

End Class
End Namespace
