Namespace eBook
    ''' <summary>
    ''' Columnas de los renglones de preguntas (prompts) de un reporte.
    ''' </summary>
    Public Class FieldsTable
        Public Const Field_desprompt As String = "DESPROMPT"
        Public Const Field_idtab As String = "IDTAB"
    End Class

    Public Class CLS_FIELDS
        ''' <summary>
        ''' Libro (plantilla) al que pertenece la pregunta; 0 inicia un grupo.
        ''' </summary>
        Public Const tppr_template As String = "TPPR_TEMPLATE"
    End Class

    Public Module ModPromptFields
        Public Const PROMPT_ID As String = "PROMPT_ID"
        Public Const HELP_ID As String = "HELP_ID"
        Public Const L_ORDER As String = "L_ORDER"
    End Module
End Namespace
