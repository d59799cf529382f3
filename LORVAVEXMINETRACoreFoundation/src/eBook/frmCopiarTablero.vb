Namespace eBook
    ''' <summary>
    ''' Nombre y archivo de configuración del tablero copiado (CLS_TableroControl).
    ''' </summary>
    Public Class frmCopiarTablero
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Public so the caller can read the two values after the dialog closes.
        ''' InitializeComponent limits the board name to 49 characters and the configuration file to
        ''' 19.
        ''' </summary>
        Public WithEvents txtNombreTablero As System.Windows.Forms.TextBox
        Public WithEvents txtArchivoConfiguracion As System.Windows.Forms.TextBox
        Friend WithEvents lblNombreTablero As System.Windows.Forms.Label
        Friend WithEvents lblArchivoConfiguracion As System.Windows.Forms.Label
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancelar As System.Windows.Forms.Button

        ''' <summary>
        ''' Stays False unless Aceptar passes the check in btnOK_Click. Cancelar, Esc or the
        ''' window's close box leave it False.
        ''' </summary>
        Private m_SeleccionOk As Boolean

        ''' <summary>
        ''' True cuando el usuario aceptó la copia.
        ''' </summary>
        Public ReadOnly Property SELECCIONOK As Boolean
            Get
                Return m_SeleccionOk
            End Get
        End Property

        ''' <summary>
        ''' The form's only setup is its layout; it loads no data.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.lblNombreTablero = New System.Windows.Forms.Label() With {.Text = "Nombre del tablero", .Location = New System.Drawing.Point(12, 15), .AutoSize = True}
            Me.txtNombreTablero = New System.Windows.Forms.TextBox() With {.Location = New System.Drawing.Point(150, 12), .Width = 260, .MaxLength = 49}
            Me.lblArchivoConfiguracion = New System.Windows.Forms.Label() With {.Text = "Archivo de configuración", .Location = New System.Drawing.Point(12, 45), .AutoSize = True}
            Me.txtArchivoConfiguracion = New System.Windows.Forms.TextBox() With {.Location = New System.Drawing.Point(150, 42), .Width = 260, .MaxLength = 19}
            Me.btnOK = New System.Windows.Forms.Button() With {.Text = "Aceptar", .Location = New System.Drawing.Point(254, 78)}
            Me.btnCancelar = New System.Windows.Forms.Button() With {.Text = "Cancelar", .Location = New System.Drawing.Point(335, 78), .DialogResult = System.Windows.Forms.DialogResult.Cancel}
            Me.SuspendLayout()
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblNombreTablero, Me.txtNombreTablero, Me.lblArchivoConfiguracion, Me.txtArchivoConfiguracion, Me.btnOK, Me.btnCancelar})
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancelar
            Me.ClientSize = New System.Drawing.Size(424, 114)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Copiar tablero"
            Me.ResumeLayout(False)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
            ' Text is trimmed only for this test. A value of only spaces is rejected, but an
            ' accepted value keeps its leading and trailing spaces.
            If Me.txtNombreTablero.Text.Trim = String.Empty OrElse Me.txtArchivoConfiguracion.Text.Trim = String.Empty Then
                MessageBox.Show("Indique el nombre del tablero y su archivo de configuración.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            m_SeleccionOk = True
            ' btnOK has no DialogResult, so closing a modal dialog this way returns
            ' DialogResult.Cancel even on accept. The caller must test SELECCIONOK, not the
            ' ShowDialog result.
            Me.Close()
        End Sub
    End Class
End Namespace
