Namespace eBOOK.DataLayer
    Partial Public Class CLS_Report
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Both overloads pass their single argument, an Id or a name, unchanged to the base
        ''' constructor.
        ''' </summary>
        Public Sub New(ByVal ReportId As Integer)
            MyBase.New(ReportId)
        End Sub

        Public Sub New(ByVal ReportName As String)
            MyBase.New(ReportName)
        End Sub
    End Class
End Namespace
