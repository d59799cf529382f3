Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Estructura de los campos de una plantilla.
    ''' </summary>
    Public Class CLS_TemplateStructure
        ''' <summary>
        ''' Tipo de un campo fijo (los mismos valores que CLS_Template_Fields.eFieldTypes).
        ''' </summary>
        Public Enum FIELD_TYPES
            CHARACTER = 0
            NUMERIC = 3
        End Enum
    End Class
End Namespace
