Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>Monthly ledger by department.</summary>
    Public Class CLS_AuxiliarMensualConDeptoBAL
        ''' <summary>What the ledger report totals (its option question's value).</summary>
        Public Enum eFiltroOpcion
            TotalesGenerales = 1
        End Enum
    End Class
End Namespace
