Namespace eBook
    Public Class frmInputReportQuestions
        Inherits System.Windows.Forms.Form
    End Class
End Namespace
