Imports LORVAVEX.MINETRA.CoreFoundation.CRM.EntityObjects

Namespace CRM.DataLayer
''' <summary>
''' Columns of the CRM general settings book (CRM_GeneralConfig): the entity's field names.
''' </summary>
Public Class CLS_CodeConfigDAL
    Public Const FieldClientNextCode As String = CLS_GeneralConfigInfo.Field_ClientNextCode
    Public Const FieldAllowFrontReplicate As String = CLS_GeneralConfigInfo.Field_AllowFrontReplication
End Class

''' <summary>
''' The CRM clients book, whose CODIGO and NOMBRE columns the client-group view reads.
''' </summary>
Public Class CLS_CustomerDAL
    Public Const BookName As String = "CRM_Clients"
End Class

''' <summary>
''' The book of the clients of each client group (ID_ClientSubset, ID_Customer).
''' </summary>
Public Class CLS_ClientSubsetDetailDAL
    Public Const BookName As String = "iCRM_ClientSubsetDetail"
End Class
End Namespace
