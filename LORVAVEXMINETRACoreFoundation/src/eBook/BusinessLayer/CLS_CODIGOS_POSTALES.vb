Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Catálogo de códigos postales para el libro de ayuda cceCodigosPostales.
    ''' </summary>
    Public Class CLS_CODIGOS_POSTALES
        ''' <summary>
        ''' Registros separados por "|" y campos por ";" (CP1;Delegacion;Municipio;Localidad).
        ''' </summary>
        Public Shared Function GetCodigos() As String
            Return My.Resources.CodigosPostales
        End Function
    End Class
End Namespace
