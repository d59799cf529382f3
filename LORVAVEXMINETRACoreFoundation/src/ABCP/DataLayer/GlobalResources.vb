Namespace ABCP.DataLayer
    ''' <summary>
    ''' SQL and messages of the super_user data layer ({0}: the script built by the caller, the
    ''' filter, or the original message).
    ''' </summary>
    Public Class GlobalResources
        Public Const INSERT_INTO_SUPER_USER As String = "{0}; SELECT CAST(SCOPE_IDENTITY() AS INT)"
        Public Const UPDATE_SUPER_USER As String = "{0}; SELECT @@ROWCOUNT"
        Public Const GET_SUPER_USER_USING_FILTER As String = "SELECT * FROM super_user WHERE {0}"
        Public Const ERROR_GET_INSERT_SCRIPT As String = "Error al generar el script de inserción del super usuario: {0}"
        Public Const ERROR_GET_UPDATE_SCRIPT As String = "Error al generar el script de actualización del super usuario: {0}"
        Public Const ERROR_INSERT_OPERATION As String = "Error al insertar el super usuario: {0}"
        Public Const ERROR_UPDATE_OPERATION As String = "Error al actualizar el super usuario: {0}"
        Public Const ERROR_FIND_BY_FUNCTION As String = "Error al buscar super usuarios: {0}"
    End Class
End Namespace
