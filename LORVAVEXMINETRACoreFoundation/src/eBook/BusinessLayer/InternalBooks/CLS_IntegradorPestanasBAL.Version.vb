Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_IntegradorPestanasBAL
        ''' <summary>
        ''' This is the public version constant of the book, fixed at 1.0.
        ''' </summary>
        Public Const m_Version As String = "1.0"
        Private Const MSG_CLASE As String = "CLS_IntegradorPestanasBAL"
    End Class
End Namespace
