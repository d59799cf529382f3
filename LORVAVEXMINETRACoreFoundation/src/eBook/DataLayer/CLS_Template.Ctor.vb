Namespace eBook.DataLayer
    Partial Public Class CLS_Template
        ''' <summary>
        ''' FindBy compares each search probe against an instance built here, so its defaults mean
        ''' "no criterion".
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal Cve_Doc As Integer)
            ' FindBy builds each result through this overload from the row's Cve_Doc.
            MyBase.New(Cve_Doc)
        End Sub

        Public Sub New(ByVal Desc_Doc As String)
            MyBase.New(Desc_Doc)
        End Sub
    End Class
End Namespace
