Namespace eBook.EntityObjects
    ''' <summary>
    ''' Tipo de plantilla (TB_CONF_DOC.Tipo_Doc, dtic_sec_tpl.Tipo_Plant).
    ''' </summary>
    Public Class CLS_TemplateInfo
        Public Enum eType
            classic = 1
            InternalBook = 2
            WorkSpace = 3
            BookStructure = 4
            User = 5
        End Enum
    End Class
End Namespace
