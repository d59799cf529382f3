Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ' Field list of the returned-documents template ("name,description,type,length,base field,
    ' required,mode"), its types and the books its trigger reads.
    Partial Public Class CLS_CicloDocDevueltoBAL
        ''' <summary>
        ''' Seven placeholders, so String.Format must get seven arguments in that order, or it
        ''' throws a FormatException.
        ''' </summary>
        Private Const STR_DefaultTemplateStructure As String = "{0},{1},{2},{3},{4},{5},{6}"
        ''' <summary>
        ''' Written as the text "0", not as an empty or Nothing value.
        ''' </summary>
        Private Const NULL_STR_NULL As String = "0"
        Private Const STR_Hide_No As String = "N"
        ''' <summary>
        ''' "S" goes in the required column; the hide, required and mode values are single letters.
        ''' </summary>
        Private Const CampoRequerido As String = "S"
        ''' <summary>
        ''' "C" and "P" are the two mode values a field can carry.
        ''' </summary>
        Private Const STR_ModCompletable As String = "C"
        Private Const STR_ModProhibido As String = "P"
        ''' <summary>
        ''' Lengths are strings so they drop straight into the template format without conversion.
        ''' </summary>
        Private Const STR_LengthShort As String = "50"
        Private Const STR_LengthMedium As String = "250"
        Private Const STR_LengthLong As String = "500"

        ''' <summary>
        ''' These names differ from the stored type names below, which are the values written into
        ''' the template.
        ''' </summary>
        Private Const STR_ShortText As String = "ShortText"
        Private Const STR_LongText As String = "LongText"
        Private Const STR_Char As String = "Char"
        Private Const STR_Integer As String = "Integer"
        Private Const STR_Boolean As String = "Boolean"
        Private Const STR_Date As String = "FECHA"
        ''' <summary>
        ''' Varchar50, VarcharMax and Char_1 all map to "TEXTO", so only the length column tells
        ''' those fields apart.
        ''' </summary>
        Private Const STR_Varchar50 As String = "TEXTO"
        Private Const STR_VarcharMax As String = "TEXTO"
        Private Const STR_Char_1 As String = "TEXTO"
        Private Const STR_Int64 As String = "NUMERO"
        Private Const STR_Bit As String = "BOOLEAN"

        ''' <summary>
        ''' Every field name comes from the entity's FieldNames, so the template columns follow any
        ''' rename there.
        ''' </summary>
        Private Const CampoID As String = CLS_CicloDocDevueltoInfo.FieldNames.Id
        Private Const CampoBookId As String = CLS_CicloDocDevueltoInfo.FieldNames.BookId
        Private Const PaginaFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.Pagina
        Private Const TotalPaginasFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.TotalPaginas
        Private Const IdDocumentoFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.IdDocumento
        Private Const NumeroPaginaDocumentoFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.NumeroPaginaDocumento
        Private Const ComentarioFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.Comentario
        Private Const UsuarioDevuelveFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.UsuarioDevuelve
        Private Const FechaDevuelveFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.FechaDevuelve
        Private Const CostoDocumentoFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.CostoDocumento
        Private Const NumeroTomosFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.NumeroTomos
        Private Const CodigoBarrasFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.CodigoBarras
        Private Const ComentarioEstadoFIELD As String = CLS_CicloDocDevueltoInfo.FieldNames.ComentarioEstado
        Private Const CampoUsuario As String = CLS_CicloDocDevueltoInfo.FieldNames.Usuario

        ''' <summary>
        ''' One placeholder: formatting it with a code gives "TRG_" followed by that code.
        ''' </summary>
        Private Const STR_TriggerCode As String = "TRG_{0}"
        ''' <summary>Books the trigger reads: the update log, the documents' index and the documents.</summary>
        Private Const STR_BookAdmin As String = "ibActualizacion"
        Private Const STR_BookIbDocumento As String = "ibDocumento"
        Private Const STR_BookDoc As String = "iCicloDocumento"

        ''' <summary>
        ''' The {0} receives the error detail; MSG_CicloDocDevueltoInvalid has no placeholder and is
        ''' used as is.
        ''' </summary>
        Private Const MSG_ExceptionGenericGetData As String = "Error al leer el documento devuelto: {0}"
        Private Const MSG_ExceptionGenericSaveData As String = "Error al guardar el documento devuelto: {0}"
        Private Const MSG_CicloDocDevueltoInvalid As String = "No se indicó el documento devuelto."
    End Class
End Namespace
