Partial Public Class Frm_RterTexto

End Class
