Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A scanned document attached to a document in a signing cycle (iDigitalizador_Doctos book).
''' </summary>
Public Class CLS_iDigitalizador_DoctosInfo
    Public Class FieldNames
        Public Const Id As String = "CVE_ENC"
        Public Const CicloId As String = "iCicloFirmaId"
        Public Const GrupoFirmanteId As String = "GrupoFirmanteId"
        ''' <summary>Id of the signed document.</summary>
        Public Const DocId As String = "Archivo"
        ''' <summary>Id of the book of the signed document.</summary>
        Public Const BookId As String = "Tipo"
        Public Const Longitud As String = "Longitud"
        Public Const MD5complete As String = "MD5complete"
        Public Const ArchivoNombre As String = "Archivo_Nombre"
        Public Const Enviar As String = "Enviar"
        Public Const Extension As String = "Extension"
        Public Const Eliminado As String = "Eliminado"
    End Class

    Public Property Id As Integer
    Public Property CicloId As Integer
    Public Property GrupoFirmanteId As Integer
    Public Property DocId As Integer
    Public Property BookId As Integer
    Public Property Longitud As Integer
    Public Property MD5complete As Integer
    Public Property ArchivoNombre As String = String.Empty
    Public Property Enviar As String = String.Empty
    Public Property Extension As String = String.Empty
    Public Property Eliminado As Boolean
End Class
End Namespace
