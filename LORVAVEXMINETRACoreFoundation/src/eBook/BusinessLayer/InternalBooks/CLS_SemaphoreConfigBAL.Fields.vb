Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ' Version, field names, types and letters of the semaphore configuration template.
    Partial Public Class CLS_SemaphoreConfigBAL
        ''' <summary>
        ''' The template version is kept as the string "3.49", not as a number.
        ''' </summary>
        Private Const CON_INTERNAL_BOOK_VERSION_3_49 As String = "3.49"
        ''' <summary>
        ''' Both labels are taken from CLS_SemaphoreConfigDAL.LIST_TABLE_HEADER, so they always
        ''' match the headers that the data layer uses.
        ''' </summary>
        Private Const LABEL_NOMBRE As String = CLS_SemaphoreConfigDAL.LIST_TABLE_HEADER.name
        Private Const LABEL_CODE As String = CLS_SemaphoreConfigDAL.LIST_TABLE_HEADER.code
        Private Const FIELD_TYPE_STRING As String = "TEXTO"
        Private Const FIELD_TYPE_BIG_DECIMAL As String = "DECIMAL"
        ''' <summary>
        ''' Each template field gets one distinct letter from A to J. F to J repeat A to E in the
        ''' same order (client, supplier, article, piece model, others) for emission.
        ''' </summary>
        Private Const LETTER_CLIENT As String = "A"
        Private Const LETTER_SUPPLIER As String = "B"
        Private Const LETTER_ARTICLE As String = "C"
        Private Const LETTER_MODELAPIECE As String = "D"
        Private Const LETTER_OTROS As String = "E"
        Private Const LETTER_EMISION_CLIENT As String = "F"
        Private Const LETTER_EMISION_SUPPLIER As String = "G"
        Private Const LETTER_EMISION_ARTICLE As String = "H"
        Private Const LETTER_EMISION_MODELAPIECE As String = "I"
        Private Const LETTER_EMISION_OTROS As String = "J"
    End Class
End Namespace
