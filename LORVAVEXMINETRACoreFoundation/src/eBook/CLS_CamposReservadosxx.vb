Namespace eBook
    Partial Public Class CLS_CamposReservadosxx
        Public Sub New()

            ' El Diseñador de Windows Forms requiere esta llamada.
            InitializeComponent()
            ' Kept hidden at runtime; the public list only holds data.
            Visible = False

        End Sub

    End Class
End Namespace
