Namespace Forms
''' <summary>
''' Payments to the invoices of an account (Funciones.frmPagosAfacturas): shows the account, the
''' reference, the balance and the cut-off date it is opened for.
''' </summary>
Partial Public Class frmPagosAfactura

    Public Property CveCtaContable As String
    Public Property Referencia As String
    Public Property Saldo As String
    Public Property FhaCorte As Date
    Public Property lEsconderVentanaVacia As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmPagosAfactura_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblCuenta.Text = "Cuenta contable: " & CveCtaContable
        LblReferencia.Text = "Referencia: " & Referencia
        LblSaldo.Text = "Saldo: " & Saldo
        LblCorte.Text = "Fecha de corte: " & Format(FhaCorte, "dd/MM/yyyy")
    End Sub

End Class
End Namespace
