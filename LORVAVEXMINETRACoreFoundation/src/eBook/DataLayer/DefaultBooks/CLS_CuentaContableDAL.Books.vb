Namespace eBook.DataLayer.DefaultBooks
    Partial Public Class CLS_CuentaContableDAL
        ''' <summary>Books the account deletion looks into.</summary>
        Private NotInheritable Class TypeBook
            ''' <summary>Accounting catalogues of the budgets (each row names one in CveCatalogoContable).</summary>
            Public Const ContableAnteriorPresupuestos As String = "eCatContPresup"
        End Class
    End Class

    ''' <summary>Stored procedures of the account books.</summary>
    Friend Module MODPROC
        Public Const ActualizaNiveles As String = "Sys_ActualizaNivelesCuenta"
    End Module

    ''' <summary>Scripts the account data access runs.</summary>
    Friend Module SqlManager
        ''' <summary>Creates the procedure that fills each account's levels from its parent.</summary>
        Friend Function ctUpdateNivelesCuentaCatalogoContable() As String
            Return My.Resources.UIModule.MINETRA_ACTUALIZA_NIVELES
        End Function

        ''' <summary>
        ''' Adds, under the major account ctCveCtaMayor, one level-8 account per client whose number
        ''' is in ctFoliosClientes (account code = major code + client number, as
        ''' CLS_CuentaContableBAL.AltaCuenta_Automatica2 numbers them), skipping codes that exist.
        ''' </summary>
        Friend Function ctAltaCuentasProcESR() As String
            Return "INSERT INTO [" & CLS_CuentaContableDAL.HeaderTableName & "] (CveCtaContable, Descripcion, TipoCuenta, NivelSum, CategoriaCuenta, IdCuentaPadre) " &
                   "SELECT CAST(CAST(M.CveCtaContable AS bigint) + C.num_doc AS nvarchar(50)), C.RazonSocial, CAST(LEFT(M.CveCtaContable, 1) AS int), 8, 'Deudora', M.Id " &
                   "FROM [" & CLS_ClientDAL.BookName & "] C CROSS JOIN [" & CLS_CuentaContableDAL.HeaderTableName & "] M " &
                   "WHERE M.CveCtaContable = 'ctCveCtaMayor' AND C.num_doc IN (ctFoliosClientes) " &
                   "AND NOT EXISTS (SELECT 1 FROM [" & CLS_CuentaContableDAL.HeaderTableName & "] X WHERE X.CveCtaContable = CAST(CAST(M.CveCtaContable AS bigint) + C.num_doc AS nvarchar(50)))"
        End Function
    End Module
End Namespace
