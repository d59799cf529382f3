Namespace eBook.DataLayer.InternalBooks
Public Class CLS_DashboardQuestionDAL
End Class
End Namespace
