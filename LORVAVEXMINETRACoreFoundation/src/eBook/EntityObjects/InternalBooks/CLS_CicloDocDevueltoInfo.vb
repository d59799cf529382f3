Namespace eBook.EntityObjects.InternalBooks
''' <summary>
''' A document returned (devuelto) in its signing cycle: who returned it, when, and the pages
''' concerned.
''' </summary>
Public Class CLS_CicloDocDevueltoInfo
    ''' <summary>
    ''' Each constant's value equals its property name except Id, whose column is spelled "ID" in
    ''' upper case.
    ''' </summary>
    Public Class FieldNames
        Public Const Id As String = "ID"
        Public Const BookId As String = "BookId"
        Public Const Pagina As String = "Pagina"
        Public Const TotalPaginas As String = "TotalPaginas"
        Public Const IdDocumento As String = "IdDocumento"
        Public Const NumeroPaginaDocumento As String = "NumeroPaginaDocumento"
        Public Const Comentario As String = "Comentario"
        Public Const UsuarioDevuelve As String = "UsuarioDevuelve"
        Public Const FechaDevuelve As String = "FechaDevuelve"
        Public Const CostoDocumento As String = "CostoDocumento"
        Public Const NumeroTomos As String = "NumeroTomos"
        Public Const CodigoBarras As String = "CodigoBarras"
        Public Const ComentarioEstado As String = "ComentarioEstado"
        Public Const Usuario As String = "Usuario"
    End Class

    Public Property Id As Integer
    Public Property BookId As Integer
    Public Property Pagina As Integer
    Public Property TotalPaginas As Integer
    Public Property IdDocumento As Integer
    Public Property NumeroPaginaDocumento As Integer
    ''' <summary>
    ''' The string properties start as String.Empty, so they are never Nothing unless assigned.
    ''' </summary>
    Public Property Comentario As String = String.Empty
    Public Property UsuarioDevuelve As String = String.Empty
    ''' <summary>
    ''' Now is evaluated each time an instance is constructed. Unless it is set, FechaDevuelve holds
    ''' the local time the object was created, not the time the document was returned.
    ''' </summary>
    Public Property FechaDevuelve As Date = Now
    ''' <summary>
    ''' CostoDocumento is an Integer, so any fractional cost cannot be represented in this property.
    ''' </summary>
    Public Property CostoDocumento As Integer
    Public Property NumeroTomos As Integer
    Public Property CodigoBarras As String = String.Empty
    Public Property ComentarioEstado As String = String.Empty
    Public Property Usuario As String = String.Empty
End Class
End Namespace
