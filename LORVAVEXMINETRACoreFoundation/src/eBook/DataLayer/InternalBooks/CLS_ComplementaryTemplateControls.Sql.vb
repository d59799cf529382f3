Namespace eBook.DataLayer.InternalBooks
    Partial Public Class CLS_ComplementaryTemplateControls
        ''' <summary>
        ''' The administrator (first user): its login marks the control rows, its initials the
        ''' relation rows. It is read on the class's (eBook) connection from the users of the
        ''' project's Pass database.
        ''' </summary>
        Private ReadOnly Property KEY_SQL_ADMIN As String
            Get
                Return "SELECT TOP 1 LOGIN, INICIALES AS USUARIO FROM [" & PROCNASA.GLOBAL.CONFIG.DbPass & "].dbo.USUARIO ORDER BY ID"
            End Get
        End Property
    End Class
End Namespace
