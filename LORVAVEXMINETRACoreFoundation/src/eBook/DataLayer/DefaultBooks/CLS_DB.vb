Namespace eBook.DataLayer.DefaultBooks
    ''' <summary>
    ''' Objects the account verification uses: the general configuration book that keeps the special
    ''' accounts, and the procedure that looks accounts up by code and level.
    ''' </summary>
    Public NotInheritable Class CLS_DB
        ''' <summary>The Sinf general configuration book (CLS_GeneralConfigDAL).</summary>
        Public Const tbCatCuentasContables As String = Sinf.CLS_GeneralConfigDAL.BookName
        Public Const spActCtasBan As String = "spActCtasBan"
        ''' <summary>Parameters of spActCtasBan: filter column and value, match column and value, level.</summary>
        Public Const CtaCtasBan_par1 As String = "@FilterName"
        Public Const CtaCtasBan_par2 As String = "@FilterValue"
        Public Const CtaCtasBan_par3 As String = "@MatchName"
        Public Const CtaCtasBan_par4 As String = "@MatchValue"
        Public Const CtaCtasBan_par5 As String = "@ConsultaNivel"

        ''' <summary>Columns of the procedure's result and of the configuration row.</summary>
        Public NotInheritable Class bdCatCuentasContables
            Public Const Cve_Cta_Contable As String = "Cve_Cta_Contable"
            Public Const Cve_Cta_Contable_DOLARES As String = "Cve_Cta_Contable_DOLARES"
            Public Const Cve_Cta_Contable_CLIENTES_DOLARES As String = "Cve_Cta_Contable_CLIENTES_DOLARES"
            Public Const Cve_Cta_Contable_UTILIDAD_CAMBIARIA As String = "Cve_Cta_Contable_UTILIDAD_CAMBIARIA"
            Public Const Cve_Cta_Contable_PERDIDA_CAMBIARIA As String = "Cve_Cta_Contable_PERDIDA_CAMBIARIA"
        End Class
    End Class
End Namespace
