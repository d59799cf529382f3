' Carries one currency's identifier, name, currency text and exchange rate as simple properties
' with no checks. The nested FieldName constants pair each property with its own string name.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_CurrencyInfo

    Private _Id As Integer
    Private _Name As String = String.Empty
    Private _Currency As String = String.Empty
    ''' <summary>
    ''' Starts at 0.0, and any Double is accepted, including negative or NaN values.
    ''' </summary>
    Private _ExchangeRate As Double = 0.0

    Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property

    Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Property Currency As String
        Get
            Return _Currency
        End Get
        Set(value As String)
            _Currency = value
        End Set
    End Property

    Property ExchangeRate As Double
        Get
            Return _ExchangeRate
        End Get
        Set(value As Double)
            _ExchangeRate = value
        End Set
    End Property

    ''' <summary>
    ''' Apart from Id's "num_doc", each value is the property name with "05" appended, for example
    ''' Name to "Name05".
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const Name As String = "Name05"
        Public Const Currency As String = "Currency05"
        Public Const ExchangeRate As String = "ExchangeRate05"
    End Class
End Class
End Namespace
