Namespace eBOOK.DataLayer
    Partial Public Class CLS_VIEW
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes the document key to the CLS_CONF_DOC base constructor; FindBy builds each of its
        ''' results this way.
        ''' </summary>
        Public Sub New(ByVal Cve_Doc As Integer)
            MyBase.New(Cve_Doc)
        End Sub
    End Class
End Namespace
