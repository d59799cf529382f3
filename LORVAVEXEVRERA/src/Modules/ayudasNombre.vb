Namespace Modules
    ''' <summary>
    ''' Help texts that the forms show with F1 (Funciones.ayudaF1_).
    ''' </summary>
    Public NotInheritable Class ayudasNombre
        Public Const login_password As String = "Escriba la contraseña de su usuario; se distinguen mayúsculas y minúsculas."
    End Class
End Namespace
