' Describes a visual menu with its key, name, description and image, and keeps the list of
' CLS_MenuVisualBotonInfo buttons placed on it. Each value is a private field behind a plain
' get/set property. The nested key class covers Id and the text fields but has no entry for Imagen
' or Botones.
Namespace eBook.EntityObjects.InternalBooks

    Public Class CLS_MenuVisualInfo

        Public Class FieldName
            Public Const Id As String = "NUM_DOC"
            Public Const Clave As String = "Clave"
            Public Const Nombre As String = "Nombre"
            Public Const Descripcion As String = "Descripcion"
            Public Const NombreImagen As String = "NombreImagen"
        End Class


        Private _Id As Integer
        Public Property Id() As Integer
            Get
                ' As in the button class, assigning to Id inside Get sets the return value.
                Id = _Id
            End Get
            Set(value As Integer)
                _Id = value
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

        Private _NombreImagen As String
        Public Property NombreImagen() As String
            Get
                Return _NombreImagen
            End Get
            Set(value As String)
                _NombreImagen = value
            End Set
        End Property

        ''' <summary>
        ''' The array is stored and returned by reference, so any change a caller makes to its bytes
        ''' shows through this property.
        ''' </summary>
        Private _Imagen As Byte()
        Public Property Imagen() As Byte()
            Get
                Return _Imagen
            End Get
            Set(value As Byte())
                _Imagen = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing creates this list, so it is Nothing until assigned and must be set before
        ''' buttons are added; the setter keeps the caller's list, not a copy.
        ''' </summary>
        Private _Botones As List(Of CLS_MenuVisualBotonInfo)
        Public Property Botones() As List(Of CLS_MenuVisualBotonInfo)
            Get
                Return _Botones
            End Get
            Set(value As List(Of CLS_MenuVisualBotonInfo))
                _Botones = value
            End Set
        End Property

    End Class

End Namespace
