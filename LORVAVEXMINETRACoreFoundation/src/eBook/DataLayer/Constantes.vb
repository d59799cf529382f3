''' <summary>
''' Constantes generales (clase parcial: cada área agrega las suyas).
''' </summary>
Partial Public Class Constantes
    Public Const ID As String = "ID"
    Public Const SYSTEM_NAME As String = "MINETRA"
End Class
