' Describes one tab page attached to a book: its name and description, whether it relates to its
' parent one-to-one or one-to-many, the field that carries that relation, and configuration, view
' and ordering numbers. Each value sits in a private field behind a plain get/set property. A
' nested class of string constants gives the key name for each property.
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_IntegradorPestanasInfo

		''' <summary>
		''' OneToOne is 0, so a new instance reports OneToOne until RelationType is set.
		''' </summary>
		Public Enum eRelationType
			OneToOne
			OneToMany
		End Enum

        Public Class FieldName
            ''' <summary>
            ''' The Id key here is lowercase num_doc, unlike NUM_DOC in the neighbouring classes, so
            ''' take it from this constant rather than retyping it.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const BookId As String = "BookId"
            Public Const PageName As String = "PageName"
            Public Const PageDescription As String = "PageDescription"
            Public Const RelationType As String = "RelationType"
            ''' <summary>
            ''' The key for RelationFieldName is RelationField, not the property name.
            ''' </summary>
            Public Const RelationFieldName As String = "RelationField"
			Public Const IdConfiguracion As String = "IdConfiguracion"
			Public Const ViewId As String = "ViewId"
            Public Const OrderIndex As String = "OrderIndex"
            Public Const CampoPadreRelacional As String = "CampoPadreRelacional"

        End Class
        ''' <summary>
        ''' Starts the three main text properties at String.Empty so they can be read without a
        ''' Nothing check; CampoPadreRelacional is not set here and stays Nothing until assigned,
        ''' and the integer properties start at 0.
        ''' </summary>
        Public Sub New()
            _PageName = String.Empty
            _PageDescription = String.Empty
            _RelationFieldName = String.Empty
        End Sub

        Private _Id As Integer
        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        Private _BookId As Integer
        Public Property BookId() As Integer
            Get
                Return _BookId
            End Get
            Set(value As Integer)
                _BookId = value
            End Set
        End Property

        Private _PageName As String
        Public Property PageName() As String
            Get
                Return _PageName
            End Get
            Set(value As String)
                _PageName = value
            End Set
        End Property

        Private _PageDescription As String
        Public Property PageDescription() As String
            Get
                Return _PageDescription
            End Get
            Set(value As String)
                _PageDescription = value
            End Set
        End Property

        Private _RelationType As eRelationType
        Public Property RelationType() As eRelationType
            Get
                Return _RelationType
            End Get
            Set(value As eRelationType)
                _RelationType = value
            End Set
        End Property

        Private _RelationFieldName As String
        Public Property RelationFieldName() As String
            Get
                Return _RelationFieldName
            End Get
            Set(value As String)
                _RelationFieldName = value
            End Set
        End Property

		Private _IdConfiguracion As Integer
		Public Property IdConfiguracion() As Integer
			Get
				Return _IdConfiguracion
			End Get
			Set(value As Integer)
				_IdConfiguracion = value
			End Set
		End Property

        Private _ViewId As Integer
        Public Property ViewId As Integer
            Get
                Return _ViewId
            End Get
            Set(value As Integer)
                _ViewId = value
            End Set
        End Property
        ''' <summary>
        ''' OrderIndex has no range check, so any Integer is stored as given, including a negative
        ''' value or one that another page already uses.
        ''' </summary>
        Private _OrderIndex As Integer
        Public Property OrderIndex As Integer
            Get
                Return _OrderIndex
            End Get
            Set(value As Integer)
                _OrderIndex = value
            End Set
        End Property

        Private _CampoPadreRelacional As String
        Public Property CampoPadreRelacional As String
            Get
                Return _CampoPadreRelacional
            End Get
            Set(value As String)
                _CampoPadreRelacional = value
            End Set
        End Property
    End Class


End Namespace
