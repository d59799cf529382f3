Namespace Utils
    ''' <summary>
    ''' Constantes de los filtros de las plantillas.
    ''' </summary>
    Public Class STATICS
        ''' <summary>
        ''' Prefijo del nombre de un control de filtro (se le agrega su Id).
        ''' </summary>
        Public Const SECTION_FILTER As String = "FILTRO_"
        ''' <summary>
        ''' Sección de encabezado (tipoSec).
        ''' </summary>
        Public Const LINE_ENC As String = "E"
        ' Valores distintos de un campo: STR_SELECT campo STR_FROM tabla STR_GROUP_BY campo.
        Public Const STR_SELECT As String = "SELECT "
        Public Const STR_FROM As String = " FROM "
        Public Const STR_GROUP_BY As String = " GROUP BY "
        ' Operadores de los filtros.
        Public Const LIKE_VL As String = "LIKE"
        Public Const BETWEEN_VL As String = "BETWEEN"
    End Class

    Public Class FORMS_MESSAGES
        Public Const MSG_TITLE As String = "Filtros"
    End Class

    Public Module ModUtilsTexts
        Public Const STR_SEPARADOR_DPOINT As String = ": "
    End Module
End Namespace

Namespace eBook
    ''' <summary>
    ''' Tipos de campo y operadores SQL de los filtros de plantilla (CLS_TEMPLATEFILTERS).
    ''' </summary>
    Public Module ModFilterTexts
        Public Const Type_Char As String = "CHAR"
        Public Const Type_VarChar As String = "VARCHAR"
        Public Const Type_Date As String = "DATE"
        Public Const sqlOpLike As String = Utils.STATICS.LIKE_VL
        Public Const sqlOpAnd As String = "AND"
        Public Const sqlOpOr As String = "OR"
    End Module
End Namespace
