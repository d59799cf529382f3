Namespace Forms
''' <summary>
''' Lets the user tick several rows of DataSource, shown by the column Display; Valores holds the
''' values of the column Valor of the ticked rows, or Nothing when the dialog is cancelled.
''' </summary>
Partial Public Class ayudaMultiple

    Public Property DataSource As DataTable
    Public Property Display As String
    Public Property Valor As String
    Public ReadOnly Property Valores As Array

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ayudaMultiple_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DataSource Is Nothing Then Return
        For Each row As DataRow In DataSource.Rows
            LstOpciones.Items.Add(row(Display).ToString.Trim)
        Next
    End Sub

    Private Sub BtnAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAceptar.Click
        Dim seleccion As New List(Of Object)
        For Each indice As Integer In LstOpciones.CheckedIndices
            seleccion.Add(DataSource.Rows(indice)(Valor))
        Next
        _Valores = seleccion.ToArray()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
