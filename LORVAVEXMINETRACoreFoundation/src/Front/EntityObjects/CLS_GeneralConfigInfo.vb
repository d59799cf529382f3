' Holds a set of integer identifiers as plain properties, next to string constants giving the
' stored name of each value and of the collection they belong to. Nothing here reads, writes or
' checks the values.
Namespace Front.EntityObjects
Public Class CLS_GeneralConfigInfo
    Public Const BookName As String = "iFrontGeneralConfig"

    ''' <summary>
    ''' The Id property is stored under "num_doc", not under a name matching the property, so any
    ''' code that maps fields by name must use this constant rather than assume the two agree.
    ''' </summary>
    Public Const Field_Id As String = "num_doc"
    Public Const Field_Tab_EstBookId As String = "Tab_EstBookId"
    Public Const Field_Tabcia73BookId As String = "Tabcia73BookId"
    Public Const Field_Db_DatosBookId As String = "Db_DatosBookId"
    Public Const Field_Db_CapctBookId As String = "Db_CapctBookId"
    Public Const Field_Tab_tcBookId As String = "Tab_tcBookId"
    Public Const Field_Tab_htBookId As String = "Tab_htBookId"
    Public Const Field_TabConfBookId As String = "TabConfBookId"
    Public Const Field_FR240010BookId As String = "FR240010BookId"

    Public Property Id As Integer

    Public Property Tab_EstBookId As Integer

    Public Property Tabcia73BookId As Integer

    Public Property Db_DatosBookId As Integer

    Public Property Db_CapctBookId As Integer

    Public Property Tab_tcBookId As Integer

    Public Property Tab_htBookId As Integer

    Public Property TabConfBookId As Integer


    Public Property FR240010BookId As Integer
End Class
End Namespace
