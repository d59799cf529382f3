Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_TriggersSQL_BAL
        ''' <summary>
        ''' Being Const, its value is copied into code compiled against it.
        ''' </summary>
        Public Const m_Version As String = "1.1"
    End Class
End Namespace
