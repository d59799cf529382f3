Namespace Forms
''' <summary>
''' The subjects the questions are filed under (Classes.CLS_TEMA), for reference while asking.
''' </summary>
Partial Public Class frmFAQSubjects

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmFAQSubjects_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dgTemas.DataSource = Classes.CLS_TEMA.GetAllSubjects_()
    End Sub

End Class
End Namespace
