' Holds the settings of one template field in an abstract base, so derived field classes inherit
' these values and can read or change the protected backing fields directly. Each property only
' stores and returns its field, with no checks, so any value, including Nothing, passes through
' unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.Procnasa.DataLayer
Imports Oracle.ManagedDataAccess.Client
Namespace eBOOK.DataLayer

    Public MustInherit Class CLS_BaseTemplateField


        Protected m_Cve_Doc As Integer
        Protected m_Tipo_Sec As Char = ""
        Protected m_Nombre As String = String.Empty
        ''' <summary>
        ''' Typed as Object so a default of any type can be kept; it stays Nothing until set.
        ''' </summary>
        Protected m_DefValue As Object
        Protected m_EnvironmentVariable As Integer
        ''' <summary>
        ''' The string "0" narrows to the character '0', not the number zero, so comparisons must
        ''' use the character.
        ''' </summary>
        Protected m_Unico As Char = "0"
        Protected m_DisplayFormat As String = String.Empty
        Public Property Cve_Doc As Integer
            Get
                Return m_Cve_Doc
            End Get
            Set(ByVal Value As Integer)
                m_Cve_Doc = Value
            End Set
        End Property

        Public Property Tipo_Sec As Char
            Get
                Return m_Tipo_Sec
            End Get
            Set(ByVal Value As Char)
                m_Tipo_Sec = Value
            End Set
        End Property

        Public Property Nombre As String
            Get
                Return m_Nombre
            End Get
            Set(ByVal Value As String)
                m_Nombre = Value
            End Set
        End Property

        Public Property DefValue() As Object
            Get
                Return m_DefValue
            End Get
            Set(ByVal value As Object)
                m_DefValue = value
            End Set
        End Property

        Public Property EnvironmentVariable As Integer
            Get
                Return m_EnvironmentVariable
            End Get
            Set(ByVal Value As Integer)
                m_EnvironmentVariable = Value
            End Set
        End Property

        Public Property Unico As Char
            Get
                Return m_Unico
            End Get
            Set(ByVal Value As Char)
                m_Unico = Value
            End Set
        End Property

        Public Property DisplayFormat As String
            Get
                Return m_DisplayFormat
            End Get
            Set(ByVal Value As String)
                m_DisplayFormat = Value
            End Set
        End Property

        ''' <summary>
        ''' Both parameter strings start empty rather than Nothing, so callers can read them before
        ''' any assignment.
        ''' </summary>
        Public Property FunctionInParameters As String = String.Empty
        Public Property FunctionOutParameters As String = String.Empty
        ''' <summary>
        ''' CType reads the string "0" as the number zero, so the default is False.
        ''' </summary>
        Public Property ActualizaChecka As Boolean = CType("0", Boolean)

    End Class

End Namespace
