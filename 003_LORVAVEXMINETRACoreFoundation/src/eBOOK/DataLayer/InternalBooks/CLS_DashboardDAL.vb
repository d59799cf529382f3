Namespace eBook.DataLayer.InternalBooks
Public Class CLS_DashboardDAL
End Class
End Namespace
