Namespace eBOOK.DataLayer
    Partial Public Class CLS_HEADERDETAIL_IMPORT
        ''' <summary>
        ''' Has an empty body, so construction adds no setup of its own.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class
End Namespace
