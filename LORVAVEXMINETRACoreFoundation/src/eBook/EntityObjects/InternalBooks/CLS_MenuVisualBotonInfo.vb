' Describes one button on a visual menu: its parent menu and option numbers, key, name and
' description, its kind, its highlight colour and its X and Y position. Two nested enums limit the
' kind and the colour. A nested class of string constants gives the key name for each property,
' and every value sits in a private field behind a plain get/set property with no validation.
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_MenuVisualBotonInfo

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const IdMenuVisual As String = "IdMenuVisual"
            Public Const Clave As String = "Clave"
            Public Const Nombre As String = "Nombre"
            ''' <summary>
            ''' The key for Descripcion is the string Descricion, which differs from the property
            ''' name, so look it up through this constant.
            ''' </summary>
            Public Const Descripcion As String = "Descricion"
            Public Const TipoBoton As String = "TipoBoton"
            Public Const ColorFoco As String = "ColorFoco"
            Public Const CoordenadaX As String = "CoordenadaX"
            Public Const CoordenadaY As String = "CoordenadaY"
			Public Const IdOpcion As String = "IdOpcion"
        End Class


        ''' <summary>
        ''' Boton is 0, so a new instance is a Boton until TipoBoton is set.
        ''' </summary>
        Enum eTipoBoton
            Boton
            Foco
            Link
        End Enum

        ''' <summary>
        ''' The values run from Morado at 0 to Naranja at 7, and an unset ColorFoco reads Morado;
        ''' because it is an enum, it can still hold an integer outside this range if one is cast
        ''' in.
        ''' </summary>
        Enum eColorFoco
            Morado
            Rosa
            Amarillo
            Azul
            Gris
            Verde
            Rojo
            Naranja
        End Enum


        Private _Id As Integer
        Public Property Id() As Integer
            Get
                ' In Visual Basic, assigning to the property name inside Get sets its return
                ' value, so this works the same as Return _Id.
                Id = _Id
            End Get
            Set(value As Integer)
                _Id = value
            End Set
        End Property

        Private _IdMenuVisual As Integer
        Public Property IdMenuVisual() As Integer
            Get
                Return _IdMenuVisual
            End Get
            Set(value As Integer)
                _IdMenuVisual = value
            End Set
        End Property

        Private _Clave As String
        Public Property Clave As String
            Get
                Return _Clave
            End Get
            Set(value As String)
                _Clave = value
            End Set
        End Property

        Private _Nombre As String
        Public Property Nombre() As String
            Get
                Return _Nombre
            End Get
            Set(value As String)
                _Nombre = value
            End Set
        End Property

        Private _Descripcion As String
        Public Property Descripcion() As String
            Get
                Return _Descripcion
            End Get
            Set(value As String)
                _Descripcion = value
            End Set
        End Property

        Private _TipoBoton As eTipoBoton
        Public Property TipoBoton() As eTipoBoton
            Get
                Return _TipoBoton
            End Get
            Set(value As eTipoBoton)
                _TipoBoton = value
            End Set
        End Property

        Private _ColorFoco As eColorFoco
        Public Property ColorFoco() As eColorFoco
            Get
                Return _ColorFoco
            End Get
            Set(value As eColorFoco)
                _ColorFoco = value
            End Set
        End Property

        ''' <summary>
        ''' The coordinates accept any Integer, including negative values, and start at 0.
        ''' </summary>
        Private _CoordenadaX As Integer
        Public Property CoordenadaX() As Integer
            Get
                Return _CoordenadaX
            End Get
            Set(value As Integer)
                _CoordenadaX = value
            End Set
        End Property

        Private _CoordenadaY As Integer
        Public Property CoordenadaY() As Integer
            Get
                Return _CoordenadaY
            End Get
            Set(value As Integer)
                _CoordenadaY = value
            End Set
        End Property


		Private _IdOpcion As Integer
		Public Property IdOpcion As Integer
			Get
				Return _IdOpcion
			End Get
			Set(value As Integer)
				_IdOpcion = value
			End Set
		End Property

    End Class

End Namespace
