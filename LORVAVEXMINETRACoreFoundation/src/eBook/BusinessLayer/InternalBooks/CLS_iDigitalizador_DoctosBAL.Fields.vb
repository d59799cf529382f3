Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_iDigitalizador_DoctosBAL
        ''' <summary>
        ''' Each constant copies a CLS_iDigitalizador_DoctosInfo.FieldNames entry, so renaming a
        ''' field in the entity renames it here.
        ''' </summary>
        Private Const c_iDigitalizador_DoctosId As String = CLS_iDigitalizador_DoctosInfo.FieldNames.Id
        Private Const c_iCicloFirmaId As String = CLS_iDigitalizador_DoctosInfo.FieldNames.CicloId
        Private Const c_GrupoFirmanteId As String = CLS_iDigitalizador_DoctosInfo.FieldNames.GrupoFirmanteId
        ''' <summary>
        ''' c_Archivo holds the DocId field name and not a file-name column; the file name is
        ''' c_Archivo_Nombre.
        ''' </summary>
        Private Const c_Archivo As String = CLS_iDigitalizador_DoctosInfo.FieldNames.DocId
        ''' <summary>
        ''' c_Tipo holds the BookId field name, so code that reads "Tipo" works with the book id.
        ''' </summary>
        Private Const c_Tipo As String = CLS_iDigitalizador_DoctosInfo.FieldNames.BookId
        Private Const c_Longitud As String = CLS_iDigitalizador_DoctosInfo.FieldNames.Longitud
        Private Const c_MD5complete As String = CLS_iDigitalizador_DoctosInfo.FieldNames.MD5complete
        Private Const c_Archivo_Nombre As String = CLS_iDigitalizador_DoctosInfo.FieldNames.ArchivoNombre
        Private Const c_Enviar As String = CLS_iDigitalizador_DoctosInfo.FieldNames.Enviar
        Private Const c_Extension As String = CLS_iDigitalizador_DoctosInfo.FieldNames.Extension
    End Class
End Namespace
