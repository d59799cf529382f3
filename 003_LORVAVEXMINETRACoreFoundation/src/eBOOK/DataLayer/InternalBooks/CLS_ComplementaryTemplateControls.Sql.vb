Namespace eBook.DataLayer.InternalBooks
    Partial Public Class CLS_ComplementaryTemplateControls
        ''' <summary>
        ''' The administrator (first user): its login marks the control rows, its initials the
        ''' relation rows.
        ''' </summary>
        Private Const KEY_SQL_ADMIN As String = "SELECT TOP 1 Login AS LOGIN, Iniciales AS USUARIO FROM USERS ORDER BY Id"
    End Class
End Namespace
