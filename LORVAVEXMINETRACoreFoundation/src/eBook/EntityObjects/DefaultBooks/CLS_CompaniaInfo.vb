' Holds a company's identity, phone and fiscal address, and returns the RFC in a normalized form
' on every read.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_CompaniaInfo

    Public Property Id As Integer = 0
    Private _rfc As String = String.Empty
    Public Property Rfc As String
        Get
            ' The raw setter value stays in _rfc; reads trim it and drop hyphens and underscores,
            ' so " ABC-12_3 " yields "ABC123", while Nothing or empty is returned unchanged.
            Dim rfcValue As String = ParseRfcString(_rfc)
            Return rfcValue
        End Get
        Set(value As String)
            _rfc = value
        End Set
    End Property
    Public Property NombreComercial As String = String.Empty
    Public Property RazonSocial As String = String.Empty
    Public Property DomicilioFical As New CLS_DomicilioInfo
    Public Property Telefono As String = String.Empty

    Public Function ParseRfcString(Rfc As String) As String
        Dim _rfc As String = Rfc
        If Not String.IsNullOrEmpty(Rfc) Then
            _rfc = Rfc.Trim()
            _rfc = Replace(_rfc, "-", String.Empty)
            _rfc = Replace(_rfc, "_", String.Empty)
        End If

        Return _rfc
    End Function

End Class
End Namespace
