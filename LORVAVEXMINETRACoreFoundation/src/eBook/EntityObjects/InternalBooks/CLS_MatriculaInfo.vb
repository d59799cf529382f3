' Holds one series record: its Integer key, its series identifier, its description and its next
' folio number, each in a private field behind a get/set property, with a nested class naming the
' key for each.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_MatriculaInfo
        Public Class DatabaseFieldNames
            Public Const Id As String = "Num_Doc"
            Public Const Serie As String = "Serie"
            Public Const Descripcion As String = "Descripcion"
            Public Const NextFol As String = "NextFol"
        End Class
        ''' <summary>
        ''' The backing field is named _SerieNextFol although the property is NextFol; nothing here
        ''' advances the number, so whoever sets it must supply the next value.
        ''' </summary>
        Private _SerieNextFol As Integer
        Public Property NextFol As Integer
            Get
                Return _SerieNextFol
            End Get
            Set(ByVal value As Integer)
                _SerieNextFol = value
            End Set
        End Property

        ''' <summary>
        ''' Nombre de la serie
        ''' </summary>
        Private _Descripcion As String
        Public Property Descripcion As String
            Get
                Return _Descripcion
            End Get
            Set(value As String)
                _Descripcion = value
            End Set
        End Property

        ''' <summary>
        ''' Identificador major de la serie
        ''' </summary>
        Private _SerieId As String
        ''' <summary>
        ''' Serie reads and writes _SerieId, a String, while Id is the separate Integer key.
        ''' </summary>
        Public Property Serie As String
            Get
                Return _SerieId
            End Get
            Set(ByVal value As String)
                _SerieId = value
            End Set
        End Property

        Private _Id As Integer
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

    End Class
End Namespace
