Namespace eBook.EntityObjects.Sinf
    ''' <summary>
    ''' General configuration of the financial information system (eConfigGral book, one row).
    ''' </summary>
    Public Class CLS_GeneralConfigInfo
        Public Class FieldNames
            Public Const Id As String = "CVE_ENC"
            Public Const CtaBajaCoparmex As String = "CtaBajaCoparmex"
        End Class

        Public Property Id As Integer
        ''' <summary>Account of the COPARMEX fee, excluded from the reports.</summary>
        Public Property CtaBajaCoparmex As String = String.Empty
    End Class
End Namespace
