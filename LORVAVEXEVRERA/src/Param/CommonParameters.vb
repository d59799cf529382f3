Namespace Param
    ''' <summary>
    ''' Names of the values a program receives on its command line (see CLS_ExecutableArguments).
    ''' </summary>
    Public NotInheritable Class CommonParameters
        Public Const PARAMETER_URL_EVRERA_FILE_IMPORT As String = "URL_EVRERA_FILE_IMPORT"
        Public Const PARAMETER_DOC_NUMBER_CAP_ID As String = "DOC_NUMBER_CAP_ID"
        Public Const PARAMETER_CAP_ID As String = "CAP_ID"
    End Class
End Namespace
