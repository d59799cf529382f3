Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Base de las clases de datos de configuración de los libros.
    ''' </summary>
    Public MustInherit Class IMINETRA_DATA
    End Class
End Namespace
