Namespace My.Resources
    Partial Module Imagenes

    End Module
End Namespace
