Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A SQL trigger kept in the iTriggersSQL book: its script and the book table it is created on.
''' </summary>
Public Class CLS_TriggersSQL_Info
    ''' <summary>
    ''' The record key of this book is the NUM_DOC column, not the CVE_ENC column that the other
    ''' internal books shown here use.
    ''' </summary>
    Public Const ID_COLUMN As String = "NUM_DOC"
    Public Const CODE_COLUMN As String = "Codigo"
    Public Const NAME_COLUMN As String = "Nombre"
    Public Const DESCRIPTION_COLUMN As String = "Descripcion"
    Public Const SCRIPT_COLUMN As String = "TriggerSQLScript"
    ''' <summary>
    ''' Column with the name of the book table the trigger belongs to. It fills BookNameTrigger.
    ''' </summary>
    Public Const BOOK_NAME_TRIGGER_COLUMN As String = "Tabla"
    ''' <summary>
    ''' Three separate columns, EsInsert, EsUpdate and EsDelete. They fill IsTriggerInserted,
    ''' IsTriggerUpdated and IsTriggerDeleted, and they are independent booleans, so one record may
    ''' mark several operations at once or none.
    ''' </summary>
    Public Const IS_TRIGGER_INSERT_SECUENCE_COLUMN As String = "EsInsert"
    Public Const IS_TRIGGER_UPDATE_SECUENCE_COLUMN As String = "EsUpdate"
    Public Const IS_TRIGGER_DELETE_SECUENCE_COLUMN As String = "EsDelete"

    Public Property Id As Integer
    Public Property Code As String = String.Empty
    Public Property Name As String = String.Empty
    Public Property Description As String = String.Empty
    ''' <summary>
    ''' SQL text of the trigger, read from the TriggerSQLScript column.
    ''' </summary>
    Public Property TriggerScript As String = String.Empty
    Public Property BookNameTrigger As String = String.Empty
    Public Property IsTriggerInserted As Boolean
    Public Property IsTriggerUpdated As Boolean
    Public Property IsTriggerDeleted As Boolean
End Class
End Namespace
