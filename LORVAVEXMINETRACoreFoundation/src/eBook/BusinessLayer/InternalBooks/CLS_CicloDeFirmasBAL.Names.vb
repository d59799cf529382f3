Namespace eBook.BusinessLayer.InternalBooks
    Partial Public Class CLS_CicloDeFirmasBAL
        ''' <summary>Reports (and their subsets) a signing cycle builds over its documents.</summary>
        Public Enum eCicloDeFirmasReporte
            MaestraEnIncorporacion = 0
            FirmasAnteriores = 1
            FirmasRechazadas = 2
            FirmasPendientes = 3
        End Enum

        ''' <summary>Index of each permission of the signing-cycle system.</summary>
        Private NotInheritable Class CLS_SystemPermission
            Public Enum ePermission
                Admin = 0
                Add = 1
                Edit = 2
                Remove = 3
            End Enum
        End Class
    End Class
End Namespace
