' Holds one row keyed by NUM_DOC with document, book, cancel and folio columns. FieldNames maps
' the columns, and the two Properties regions differ only in layout.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_CicloDocDevueltoDETInfo

#Region "Regiones"
#Region "[ Fields and Constants ]"

    Public Class FieldNames
        Public Const Id As String = "NUM_DOC"
        Public Const IdDocto As String = "IdDocto"
        Public Const BookNumId As String = "BookNumId"
        Public Const Cancelado As String = "Cancelado"
        Public Const FolioSerieDevuelto As String = "FolioSerieDevuelto"

    End Class

#End Region

#End Region

#Region "[Properties]"
    Public Property Id As Integer

    ''' <summary>
    ''' IdDocto, BookNumId and FolioSerieDevuelto are Double while Id is Integer, so comparing them
    ''' with Integer ids involves a numeric conversion.
    ''' </summary>
    Public Property IdDocto As Double

#End Region

#Region "[Properties]"

    Public Property BookNumId As Double

    ''' <summary>
    ''' Typed Integer rather than Boolean.
    ''' </summary>
    Public Property Cancelado As Integer

    Public Property FolioSerieDevuelto As Double

#End Region


End Class
End Namespace
