Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks

    ''' <summary>
    ''' Contacts of the "eEndUser" book that belong to a supplier: the same columns as CLS_EndUserDAL,
    ''' with the supplier's key in ClaveProveedor.
    ''' </summary>
    Public Class CLS_EndUserSupplierDAL
        Inherits CLS_EndUserDAL

        Protected Overrides ReadOnly Property ClientKeyField As String
            Get
                Return "ClaveProveedor"
            End Get
        End Property

        Public Function GetContactInfoByClaveSupplier(ClaveSupplier As Integer) As CLS_ContactUserInfo
            Return GetContactInfoByClaveCliente(ClaveSupplier)
        End Function

    End Class

End Namespace
