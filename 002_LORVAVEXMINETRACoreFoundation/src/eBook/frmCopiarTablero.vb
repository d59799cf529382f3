Namespace eBook
    Public Class frmCopiarTablero
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
