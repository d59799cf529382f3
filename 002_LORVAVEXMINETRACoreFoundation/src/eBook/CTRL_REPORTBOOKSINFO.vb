Namespace eBook
    Public Class CTRL_REPORTBOOKSINFO
        Inherits System.Windows.Forms.UserControl
    End Class
End Namespace
