Namespace eBook
    Public Class frmRemplaceBooksinWS
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
