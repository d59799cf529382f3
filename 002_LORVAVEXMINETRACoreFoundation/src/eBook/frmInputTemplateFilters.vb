Namespace eBook
    Public Class frmInputTemplateFilters
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
