Namespace ABCP
    ''' <summary>
    ''' Messages of the ABCP data and business layers. GetMessage gives the text of a message
    ''' constant, or of a Numeric code.
    ''' </summary>
    Public Module nsMinetra
        ''' <summary>
        ''' Holds the same text as ErrorMessages.C_E_0001_DEFAULT_STRING, so changing one message
        ''' does not change the other.
        ''' </summary>
        Public Const CLASS_IS_EMPTY As String = "No se ha proporcionado la información requerida."
        ''' <summary>
        ''' GetMessage does not fill the {0} placeholder and hands the text back unchanged, so
        ''' callers must pass it through String.Format themselves.
        ''' </summary>
        Public Const ERROR_IN As String = "Error: {0}"
        Public Const CONFIG_NOT_FOUND As String = "No se encontró la configuración."
        Public Const NOT_VALID_DESTINATION_ID As String = "El destinatario no es válido."
        Public Const MESSAGE_TEXT_IS_EMPTY As String = "El texto del mensaje está vacío."
        Public Const SUBJECT_IS_EMPTY As String = "El asunto está vacío."
        Public Const NOT_VALID_MESSAGE_TEXT As String = "El texto del mensaje no es válido."
        Public Const NOT_VALID_SENDER_ID As String = "El remitente no es válido."
        Public Const NOT_VALID_SENDER_NAME As String = "El nombre del remitente no es válido."
        Public Const FLAG_NOT_HAVE_INITIAL_DATE As String = "La bandera no tiene fecha inicial."
        Public Const FLAG_NOT_HAVE_FINAL_DATE As String = "La bandera no tiene fecha final."
        Public Const ERROR_PARAMETERS_NULL As String = "Los parámetros proporcionados son nulos."

        Public Enum Numeric
            NULL_REFERENCE = 1
            NULL_VALUE = 2
        End Enum

        ''' <summary>
        ''' Returns its argument as given, so a Nothing argument comes back as Nothing.
        ''' </summary>
        Public Function GetMessage(Message As String) As String
            Return Message
        End Function

        ''' <summary>
        ''' Only NULL_REFERENCE has its own text. NULL_VALUE and any other integer cast to Numeric,
        ''' such as 0 or 3, fall to Case Else and share the second message.
        ''' </summary>
        Public Function GetMessage(Code As Numeric) As String
            Select Case Code
                Case Numeric.NULL_REFERENCE
                    Return "La información proporcionada es nula."
                Case Else
                    Return "Falta un dato requerido."
            End Select
        End Function
    End Module
End Namespace
