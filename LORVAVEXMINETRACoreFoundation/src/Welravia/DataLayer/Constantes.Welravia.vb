''' <summary>
''' Messages of the Welravia data layer (this area's piece of Constantes).
''' </summary>
Partial Public Class Constantes
    Public Const Msg_EmptyObjectAnomaly As String = "No se ha proporcionado el objeto a guardar."
End Class
