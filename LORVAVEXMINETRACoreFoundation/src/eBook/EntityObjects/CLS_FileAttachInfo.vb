' Carries one attached file's bytes and metadata; FileData starts as Nothing and AttachDate as
' today's date until a caller sets them.
Namespace eBook.EntityObjects
Public Class CLS_FileAttachInfo

#Region " Properties "
    Public Property Id As Integer
    Public Property FileName As String = String.Empty
    Public Property FileData As Byte()
    Public Property FileSize As Integer
    Public Property AttachDate As Date = Today
    Public Property ContentType As String = String.Empty
    Public Property ProgramSec As String = String.Empty
    Public Property IdSec As Integer
#End Region
End Class
End Namespace
