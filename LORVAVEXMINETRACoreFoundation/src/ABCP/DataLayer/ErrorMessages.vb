Namespace Global.LORVAVEX.EVRERA
    ''' <summary>
    ''' Default message of the ABCP relation data layer when no relation is given.
    ''' </summary>
    Public Class ErrorMessages
        Public Const C_E_0001_DEFAULT_STRING As String = "No se ha proporcionado la información requerida."
    End Class
End Namespace
