Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CRM.BusinessLayer

Namespace Front.BusinessLayer
    ''' <summary>
    ''' Book of the front-office general settings: the books the statistics reports read.
    ''' </summary>
    Public Class CLS_GeneralConfigBAL
        ''' <summary>
        ''' Describes the front-office general-settings book for AssemblyName. It passes the book
        ''' name from CLS_GeneralConfigInfo, a Spanish title and eight fields. Each field names one
        ''' Field_*BookId constant together with the column text of the same name.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' All eight fields are passed the same "NUMERO" text and the same value 4, in the
            ' order listed. A new book id added to CLS_GeneralConfigInfo needs its own NewField
            ' entry in this call.
            Return NewBookStructure(AssemblyName, Front.EntityObjects.CLS_GeneralConfigInfo.BookName, "Configuración general del Front",
                                    NewField(CLS_GeneralConfigInfo.Field_Tab_EstBookId, "Tab_EstBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_Tabcia73BookId, "Tabcia73BookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_Db_DatosBookId, "Db_DatosBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_Db_CapctBookId, "Db_CapctBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_Tab_tcBookId, "Tab_tcBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_Tab_htBookId, "Tab_htBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_TabConfBookId, "TabConfBookId", "NUMERO", 4),
                                    NewField(CLS_GeneralConfigInfo.Field_FR240010BookId, "FR240010BookId", "NUMERO", 4))
        End Function
    End Class
End Namespace
