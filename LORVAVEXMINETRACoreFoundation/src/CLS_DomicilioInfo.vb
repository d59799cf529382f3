''' <summary>
''' Holds a postal address whose setters replace an empty value with a fixed placeholder, so that
''' once assigned, each part reads as text rather than blank. The backing fields start empty, so a
''' placeholder appears only after a setter runs.
''' </summary>
Public Class CLS_DomicilioInfo
#Region "Properties"
  Private _calle As String = String.Empty
  Public Property Calle() As String
    Get
      Return _calle
    End Get
    Set(ByVal Value As String)
      ' In Visual Basic, = treats Nothing as equal to an empty string, so assigning Nothing also
      ' stores the placeholder. Whitespace, such as a single space, does not match and is kept as
      ' given.
      _calle = IIf(Value = String.Empty, "SIN CALLE", Value)
    End Set
  End Property
  Private _noExterior As String = String.Empty
  Public Property noExterior() As String
    Get
      Return _noExterior
    End Get
    Set(ByVal Value As String)
      ' noExterior, noInterior and CodigoPostal all fall back to the same S/N text, so that value
      ' alone does not show which part was empty.
      _noExterior = IIf(Value = String.Empty, "S/N", Value)
    End Set
  End Property
  Private _noInterior As String = String.Empty
  Public Property noInterior() As String
    Get
      Return _noInterior
    End Get
    Set(ByVal Value As String)
      _noInterior = IIf(Value = String.Empty, "S/N", Value)
    End Set
  End Property
  Private _colonia As String = String.Empty
  Public Property Colonia() As String
    Get
      Return _colonia
    End Get
    Set(ByVal Value As String)
      _colonia = IIf(Value = String.Empty, "SIN COLONIA", Value)
    End Set
  End Property
  Private _localidad As String = String.Empty
  Public Property Localidad() As String
    Get
      Return _localidad
    End Get
    Set(ByVal Value As String)
      _localidad = IIf(Value = String.Empty, "SIN LOCALIDAD", Value)
    End Set
  End Property
  Private _referencia As String = String.Empty
  Public Property Referencia() As String
    Get
      Return _referencia
    End Get
    Set(ByVal Value As String)
      _referencia = IIf(Value = String.Empty, "SIN REFERENCIA", Value)
    End Set
  End Property
  Private _municipio As String = String.Empty
  Public Property Municipio() As String
    Get
      Return _municipio
    End Get
    Set(ByVal Value As String)
      _municipio = IIf(Value = String.Empty, "SIN MUNICIPIO", Value)
    End Set
  End Property
  Private _estado As String = String.Empty
  Public Property Estado() As String
    Get
      Return _estado
    End Get
    Set(ByVal Value As String)
      _estado = IIf(Value = String.Empty, "SIN ESTADO", Value)
    End Set
  End Property
  Private _pais As String = String.Empty
  Public Property Pais() As String
    Get
      Return _pais
    End Get
    Set(ByVal Value As String)
      ' Unlike the other parts, the fallback here is a country name: setting Pais to an empty
      ' string and then reading it returns MEXICO, not a SIN marker.
      _pais = IIf(Value = String.Empty, "MEXICO", Value)
    End Set
  End Property
  Private _codigopostal As String = String.Empty
  Public Property CodigoPostal() As String
    Get
      Return _codigopostal
    End Get
    Set(ByVal Value As String)
      _codigopostal = IIf(Value = String.Empty, "S/N", Value)
    End Set
  End Property
#End Region
End Class
