Namespace Common
    ''' <summary>
    ''' Texts of the Common area by message number.
    ''' </summary>
    Public Class Cl_GestorMultidioma
        Public Shared Function TraducirTexto(ByVal Id As Integer) As String
            Select Case Id
                Case 5434 : Return "Error al obtener el valor de la variable de entorno: {0}"
                Case Else : Return "{0}"
            End Select
        End Function
    End Class
End Namespace
