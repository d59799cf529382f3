Namespace ObjectLayer
    ''' <summary>
    ''' The signed-in user record that BusinessLayer.Cls_GlobalObjects holds (objUserLogin). Nothing
    ''' reads or writes its members, so it has none.
    ''' </summary>
    Friend Class UsuarioDto
    End Class
End Namespace
