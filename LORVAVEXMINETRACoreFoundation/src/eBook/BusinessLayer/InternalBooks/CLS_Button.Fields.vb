Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ' Fields of the process-button book: the columns the data layer reads and writes
    ' (CLS_ButtonInfo.FieldName) and the ones only the form uses.
    Partial Public Class CLS_Button
        ''' <summary>
        ''' Each of these nine names is the data layer's column name, so renaming a
        ''' CLS_ButtonInfo.FieldName value renames the form field as well. Some names differ from
        ''' their columns: ProcessIsVisible maps to Enabled and ProcessLabel to Description.
        ''' </summary>
        Public Const Button_ProcessId As String = CLS_ButtonInfo.FieldName.Id
        Public Const Button_ProgramName As String = CLS_ButtonInfo.FieldName.ProgramName
        Public Const Button_ProgramSectionName As String = CLS_ButtonInfo.FieldName.ProgramSectionName
        Public Const Button_Prompt As String = CLS_ButtonInfo.FieldName.Prompt
        Public Const Button_ProcessDisplayOrder As String = CLS_ButtonInfo.FieldName.Order
        Public Const Button_ProcessIconFilename As String = CLS_ButtonInfo.FieldName.IconPath
        Public Const Button_ProcessLabel As String = CLS_ButtonInfo.FieldName.Description
        Public Const Button_ProcessIsVisible As String = CLS_ButtonInfo.FieldName.Enabled
        Public Const Button_MinetraDesktopMenuItemId As String = CLS_ButtonInfo.FieldName.IdOptionType
        ''' <summary>
        ''' These names are literals and do not appear among the CLS_ButtonInfo columns that
        ''' GetTemplateFieldStruct passes to AddFields.
        ''' </summary>
        Public Const Button_ProcessTooltip As String = "ProcessTooltip"
        Public Const Button_OrderingClass As String = "OrderingClass"
        Public Const Button_TriggerEvent As String = "TriggerEvent"
        Public Const Button_GroupedByField As String = "GroupedByField"
        Public Const Button_VersionField As String = "VersionField"
        Public Const Button_OrderCriteria As String = "OrderCriteria"
        Public Const Button_LookupTable As String = "LookupTable"
        Public Const Button_LookupValue As String = "LookupValue"

        ''' <summary>
        ''' IsValidButtonData throws these three in order: program, then section, then prompt. It
        ''' wraps the message in ERROR_SAVING_PROCESS, and Save then wraps it again with
        ''' ERROR_SAVING_INTERNALBOOK.
        ''' </summary>
        Private Const ERR_PROGRAM_NAME_EMPTY As String = "Debe indicar el programa del proceso."
        Private Const ERR_PROGRAMSECTION_NAME_EMPTY As String = "Debe indicar la sección del programa del proceso."
        Private Const ERR_PROGRAM_PROMPT_EMPTY As String = "Debe indicar el texto del botón del proceso."
        ''' <summary>
        ''' Despite its prefix, this is used as the icon field's Description label and is never
        ''' thrown.
        ''' </summary>
        Private Const ERR_ICON_FILENAME_EMPTY As String = "Icono"
        Private Const DOC_IPROCESS_GROUPEDBYFIELD As String = "Campo por el que se agrupan los procesos de la sección."
        ''' <summary>
        ''' The {0} in these three formats receives the caught exception's Message.
        ''' </summary>
        Private Const ERROR_SAVING_PROCESS As String = "Error al validar el proceso: {0}"
        Private Const ERROR_COPY_RECORD As String = "Error al copiar el proceso: {0}"
        Private Const ERROR_GETTEMPLATE_STRUCT As String = "Error al construir la plantilla de procesos: {0}"
        ''' <summary>
        ''' Gets the schema-based BookName when CLS_Book.GetId returns 0 or less.
        ''' </summary>
        Private Const MSG_BOOK_NOT_FOUND As String = "No se encontró el libro {0}."
    End Class
End Namespace
