Namespace eBook.BusinessLayer
    Partial Public Class CLS_View
        ''' <summary>
        ''' Leaves every property at its default, which FindBy uses as the unset baseline.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal ViewId As Integer)
            ' Copies the fields of the data-layer view built from ViewId, through Initiate.
            Initiate(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_VIEW(ViewId))
        End Sub
    End Class
End Namespace
