Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Mensajes de los libros.
    ''' </summary>
    Public Module ModMessages
        ''' <summary>
        ''' These messages are used in two ways. The ones with {0} go through String.Format, while
        ''' the ones ending in ": " or " en " are joined with the detail by concatenation. For
        ''' example, wrnBookUpdateFailed followed by a name reads "No se pudo actualizar el libro
        ''' virtual en " plus that name.
        ''' </summary>
        Public Const wrnProhibitedNull As String = "El código de identificación no puede estar vacío."
        Public Const wrnBookNameCannotBeNullOrEmpty As String = "El libro debe tener nombre."
        ''' <summary>
        ''' wrnErrorBook is used when reading a book, and wrnErrorBook2 when saving one. Both put
        ''' the detail in {0}.
        ''' </summary>
        Public Const wrnErrorBook As String = "Error al obtener los datos del libro. {0}"
        Public Const wrnErrorBook2 As String = "Error al guardar los datos del libro. {0}"
        Public Const wrnNoKeyColumnConfigured As String = "No se ha configurado la columna llave del libro virtual."
        Public Const wrnErrorCargandoCampos As String = "Error cargando los campos del libro virtual. {0}"
        Public Const wrnErrorGenerandoLibro As String = "Error generando el libro virtual: "
        Public Const wrnStoredProcedureGenerationFailed As String = "No se pudo generar el procedimiento almacenado del libro virtual."
        Public Const wrnNoKeyColumnFound As String = "No se encontró la columna llave del libro virtual."
        Public Const wrnInvalidOperation As String = "Operación no válida."
        Public Const wrnBookUpdateFailed As String = "No se pudo actualizar el libro virtual en "
        Public Const wrnMSAccessMdbRequired As String = "Se requiere un archivo de MS Access (.mdb)."
        Public Const msgErrorProbandoConnOrig As String = "Error probando la conexión de origen: "
        Public Const wrnErrorObteniendoCatalogoDeTablas As String = "Error obteniendo el catálogo de tablas: "
        Public Const wrnMissingParameter As String = "Falta un parámetro."
        Public Const wrnErrorCargandoVistaPrevia As String = "Error cargando la vista previa: "
    End Module
End Namespace
