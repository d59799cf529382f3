Namespace Forms
''' <summary>
''' Lookup of a row of a table by up to four columns (Funciones.ayudaF4x_): the lookup of
''' ayudaF4x__CxC without its invoice button.
''' </summary>
Public Class ayudaF4x
    Inherits ayudaF4x__CxC

    Public Sub New()
        MyBase.New()
        btn_aceptar.Visible = False
    End Sub

End Class
End Namespace
