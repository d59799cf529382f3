Namespace eBook.EntityObjects
    Partial Public Class CLS_FileAttachInfo
        ' Columnas de la tabla FileAttach.
        Public Const COL_ID As String = "Id"
        Public Const COL_FILENAME As String = "FileName"
        Public Const COL_FILESIZE As String = "FileSize"
        ''' <summary>
        ''' FileData is the one column omitted from SPECIFIC_FIELDS. A query using that list gets
        ''' each attachment's metadata without its contents.
        ''' </summary>
        Public Const COL_FILEDATA As String = "FileData"
        Public Const COL_CONTENTTYPE As String = "ContentType"
        Public Const COL_PROGRAMSEC As String = "ProgramSec"
        Public Const COL_IDSEC As String = "IdSec"
        ''' <summary>
        ''' SPECIFIC_FIELDS is a comma list with no spaces, fixed at compile time. A new column must
        ''' be added to it by hand before it is selected.
        ''' </summary>
        Public Const COL_ATTACHDATE As String = "AttachDate"
        ''' <summary>
        ''' Todas las columnas salvo FileData.
        ''' </summary>
        Public Const SPECIFIC_FIELDS As String = COL_ID & "," & COL_FILENAME & "," & COL_FILESIZE & "," & COL_CONTENTTYPE & "," & COL_PROGRAMSEC & "," & COL_IDSEC & "," & COL_ATTACHDATE
    End Class
End Namespace
