' Business-layer lookup of a group by code: the code goes to CLS_Group_DAL unchanged, and its
' CLS_GROUP comes back.
Imports LORVAVEX.MINETRA.CoreFoundation.Corp.DataLayer

Namespace Corp.BusinessLayer
Public Class CLS_Group_BAL

    Public Shared Function GetGroupByCode(ByVal Code As String) As PROCNASA.Classes.CLS_GROUP
        GetGroupByCode = CLS_Group_DAL.GetGroupByCode(Code)
    End Function

End Class
End Namespace
