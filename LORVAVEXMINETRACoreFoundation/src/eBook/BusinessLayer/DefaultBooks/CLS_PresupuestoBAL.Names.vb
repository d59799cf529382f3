Namespace eBook.BusinessLayer.DefaultBooks
    Partial Public Class CLS_PresupuestoBAL
        ''' <summary>Name of a budget book of some units: the book's name and the units' names.</summary>
        Private Const Replacements As String = "{0} {1}"
    End Class
End Namespace
