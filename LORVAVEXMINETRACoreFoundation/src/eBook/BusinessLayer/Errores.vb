Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Mensajes de error de las plantillas.
    ''' </summary>
    Public Class Errores
        ''' <summary>
        ''' Each Descripcion is a composite format string whose {0} takes the detail text, so
        ''' callers pass it through String.Format with one argument; with no argument String.Format
        ''' throws.
        ''' </summary>
        Public Class Error_1
            Public Const Descripcion As String = "Error al cargar la plantilla. {0}"
        End Class
        Public Class Error_2
            Public Const Descripcion As String = "Error al guardar la plantilla. {0}"
        End Class
        Public Class Error_9
            Public Const Descripcion As String = "Error al buscar las plantillas. {0}"
        End Class
        Public Class Error_10
            Public Const Descripcion As String = "Error al eliminar la plantilla. {0}"
        End Class
        Public Class Error_45
            Public Const Descripcion As String = "Error al verificar los documentos, secciones y campos de la plantilla. {0}"
        End Class
        Public Class Error_47
            Public Const Descripcion As String = "Error al verificar la estructura de la plantilla. {0}"
        End Class
        ''' <summary>
        ''' Unlike the others, this text has no {0}: it ends in a colon and a space, so the detail
        ''' is appended to it, and String.Format would drop any argument given.
        ''' </summary>
        Public Class Error_102
            Public Const Descripcion As String = "Error al obtener los controles complementarios de la plantilla: "
        End Class
    End Class
End Namespace
