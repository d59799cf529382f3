' Holds one log entry as typed properties, with string constants giving the column names for those
' values; Message starts empty rather than Nothing.
Namespace eBook.EntityObjects
Public Class CLS_Bitacora_Info

#Region "Constructores"

    Public Sub New()
    End Sub

#End Region

#Region "Constantes"

    ''' <summary>
    ''' Column names kept as constants so rows can be read by name.
    ''' </summary>
    Public Const Field_Id As String = "Id"
    Public Const Field_UserId As String = "UserBita"
    Public Const Field_Date As String = "fhabita"
    Public Const Field_Type As String = "tipobita"
    Public Const Field_Message As String = "descbita"

#End Region

#Region "Propiedades"

    Public Property Id() As Integer

    Public Property UserId() As Integer

    Public Property LogDate() As DateTime

    Public Property LogType() As Integer

    Public Property Message() As String = String.Empty

#End Region

End Class
End Namespace
