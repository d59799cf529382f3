Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Names, descriptions and messages of the process-button (iProcess) and tree-field books.
    ''' </summary>
    Public Module DBEntities
        ''' <summary>
        ''' Kept as text, like the Version strings of the internal books.
        ''' </summary>
        Public Const VERSION_1 As String = "1"

        ''' <summary>
        ''' Pairs each internal book's name with its description. The button book's name is
        ''' CLS_Button.m_BookName, so it follows that class.
        ''' </summary>
        Public NotInheritable Class internalBookSchema
            Public Const button As String = CLS_Button.m_BookName
            Public Const Button_Desc As String = "Procesos (botones) de los programas"
            ''' <summary>
            ''' The tree-field book's name comes from the DataLayer class CLS_BookTreeStructFields,
            ''' which is qualified here by its namespace.
            ''' </summary>
            Public Const bookTreeStructField As String = DataLayer.InternalBooks.CLS_BookTreeStructFields.BookName
            Public Const TreeCfg_BookTreeStructFieldDesc As String = "Campos de las estructuras de árbol de los libros"
        End Class

        ''' <summary>Template field types.</summary>
        Public NotInheritable Class FieldTypeCodes
            ''' <summary>
            ''' These equal ModTemplateFieldTypes.AVAILABLE_FIELD_TYPE.x_Char and x_Byte ("TEXTO"
            ''' and "NUMERO"), so both spellings must change together.
            ''' </summary>
            Public Const VarcharCode As String = "TEXTO"
            Public Const LongIntegerCode As String = "NUMERO"
        End Class

        ''' <summary>Letters (column names in the grid) of the fields by type.</summary>
        Public NotInheritable Class FieldTypeNames
            ''' <summary>
            ''' These pair with FieldTypeCodes by position: "T" goes with VarcharCode and "N" with
            ''' LongIntegerCode.
            ''' </summary>
            Public Const VarcharFieldTypeName As String = "T"
            Public Const LongIntegerFieldTypeName As String = "N"
        End Class

        ' Columns of the tree-field book (CLS_BookTreeStructFieldInfo.FieldNames).
        Public Const TREECFGID As String = CLS_BookTreeStructFieldInfo.FieldNames.TreeCfgId
        Public Const FIELDNAME As String = CLS_BookTreeStructFieldInfo.FieldNames.FieldName
        Public Const TREECFG_FIELDDESC As String = CLS_BookTreeStructFieldInfo.FieldNames.FieldDescription
        ''' <summary>
        ''' FIELDTYPE holds the Order field name and not a type field, which is why its caption
        ''' DESC_BOOKTREESTRUCTFIELD_FIELDTYPE reads "Orden".
        ''' </summary>
        Public Const FIELDTYPE As String = CLS_BookTreeStructFieldInfo.FieldNames.Order

        ''' <summary>
        ''' Each caption pairs by suffix with a column constant above. For example,
        ''' DESC_BOOKTREESTRUCTFIELD_FIELDNAME "Campo" labels FIELDNAME.
        ''' </summary>
        Public Const DESC_BOOKTREESTRUCTFIELD_TREECFGID As String = "Árbol"
        Public Const DESC_BOOKTREESTRUCTFIELD_FIELDNAME As String = "Campo"
        Public Const DESC_BOOKTREESTRUCTFIELD_FIELDDESC As String = "Descripción"
        Public Const DESC_BOOKTREESTRUCTFIELD_FIELDTYPE As String = "Orden"

        ''' <summary>
        ''' Captions of the process-button book's fields, named by the field each one labels.
        ''' </summary>
        Public Const DESC_PROGRAM_NAME As String = "Programa"
        Public Const DESC_PROGRAMSECTION_NAME As String = "Sección del programa"
        Public Const DESC_PROGRAM_PROMPT As String = "Texto del botón"
        Public Const DESC_MINETRADESKTOPMENUITEM_ID As String = "Opción del menú"
        Public Const DESC_PROCESSS_DISPLAYORDER As String = "Orden"
        Public Const DESC_PROCESSS_TOOLTIP As String = "Texto de ayuda"
        Public Const DESC_PROCESSS_ISVISIBLE As String = "Visible"
        Public Const DESC_PROCESSS_LABEL As String = "Etiqueta"
        Public Const DESC_PROCESSS_ORDERINGBACKMETHOD As String = "Método de ordenamiento"
        Public Const DESC_BUTTON_TRIGGERINGEVENT As String = "Evento que lo ejecuta"
        Public Const DESC_IPROCESS_GROUPEDBYFIELD As String = "Agrupado por"
        Public Const DESC_IPROCESS_VERSIONFIELD As String = "Versión"
        Public Const DESC_IPROCESS_GROUPORDERCRITERIA As String = "Criterio de orden del grupo"
        Public Const DESC_PROCESSS_LOOKUPTABLE As String = "Tabla de búsqueda"
        Public Const DESC_LOOKUPVALUE As String = "Valor de búsqueda"

        ''' <summary>
        ''' Each of the three ERROR_ messages has one {0} slot, filled through String.Format with
        ''' the detail of the failure.
        ''' </summary>
        Public Const ERROR_SAVING_INTERNALBOOK As String = "Error al guardar el registro del libro interno: {0}"
        Public Const ERROR_SAVING_LOOKUPTABLE As String = "Error al guardar el campo del árbol: {0}"
        Public Const ERROR_SAVING_BOOKTREESTRUCTFIELD As String = "Error al validar el campo del árbol: {0}"
        ''' <summary>
        ''' The ERR_ messages take no argument and are used as they stand.
        ''' </summary>
        Public Const ERR_LOOKUPTABLENAME_MANDATORY As String = "El nombre del campo es obligatorio."
        Public Const ERR_LOOKUPTABLEDESC_MANDATORY As String = "La descripción del campo es obligatoria."
        Public Const ERR_BOOKTREESTRUCTFIELD_TREECFGID_MANDATORY As String = "El campo debe pertenecer a un árbol."
    End Module
End Namespace
