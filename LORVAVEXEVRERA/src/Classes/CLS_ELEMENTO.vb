' Holds one element's schedule and settings: a level, a day range, start and end times, e-mail,
' phone, weekday flags, permissions and a creation date. The start and end times each live in a
' single DateTime, and their hour and minute are exposed as separate integer properties, so each
' setter rebuilds the time from the other part's current value. Weekday flags are stored twice: as
' Booleans, and as the seven-character Dias string that each weekday setter edits at that day's
' position. The default indexed property passes straight through to the Permisos object.
Namespace Classes

    Public Class CLS_ELEMENTO
        Protected m_NIVEL As Integer
        Protected m_DIAINI As Integer
        Protected m_DIAFIN As Integer
        ''' <summary>
        ''' Only Hour and Minute are read back from these. The date part comes from
        ''' Convert.ToDateTime parsing a time-only string, which yields the current date.
        ''' </summary>
        Protected m_HORAINI As DateTime
        Protected m_HORAFIN As DateTime
        Protected m_EMAIL As String
        Protected m_TELEFONO As String
        Protected m_LUNES As Boolean
        Protected m_MARTES As Boolean
        Protected m_MIERCOLES As Boolean
        Protected m_JUEVES As Boolean
        Protected m_VIERNES As Boolean
        Protected m_SABADO As Boolean
        Protected m_DOMINGO As Boolean
        ''' <summary>
        ''' Seven positions, Monday first through Sunday. Each holds "L" when that day is set and
        ''' "0" when it is cleared. It is written only by the weekday setters, so the Boolean fields
        ''' and this string agree only as far as those setters have run.
        ''' </summary>
        Protected m_DIAS As String

        Protected m_existe As Boolean
        Protected m_UseEmail As Integer
        Protected m_CreateDate As DateTime

        Protected m_PERMISOS As CLS_PERMISOS

        Protected row As DataRow

        Public Property UseEmail() As Integer
            Get
                Return m_UseEmail
            End Get
            Set(ByVal value As Integer)
                m_UseEmail = value
            End Set
        End Property
        Public Property Correo() As String
            Get
                Return m_EMAIL
            End Get
            Set(ByVal Value As String)
                m_EMAIL = Value
            End Set
        End Property
        Public Property Nivel() As Integer
            Get
                Return m_NIVEL
            End Get
            Set(ByVal Value As Integer)
                m_NIVEL = Value
            End Set
        End Property
        Public Property DiaInicio() As Integer
            Get
                Return m_DIAINI
            End Get
            Set(ByVal Value As Integer)
                m_DIAINI = Value
            End Set
        End Property
        Public Property DiaFin() As Integer
            Get
                Return m_DIAFIN
            End Get
            Set(ByVal Value As Integer)
                m_DIAFIN = Value
            End Set
        End Property
        Public Property HoraInicial() As Integer
            Get
                Return m_HORAINI.Hour
            End Get
            Set(ByVal Value As Integer)
                ' The minute comes from the current m_HORAINI. For example, with MinutoInicial at
                ' 30, setting 8 builds "8:30:00" and stores 08:30. An hour outside 0 to 23 makes
                ' the parse throw.
                Dim c As String = Format(Value, "0")
                c &= ":"
                c &= Format(MinutoInicial, "0")
                c &= ":00"

                m_HORAINI = Convert.ToDateTime(c)
            End Set
        End Property
        Public Property MinutoInicial() As Integer
            Get
                Return m_HORAINI.Minute
            End Get
            Set(ByVal Value As Integer)
                ' Keeps the current hour and replaces the minute. With HoraInicial at 8, setting
                ' 45 builds "8:45:00". A minute above 59 makes the parse throw.
                Dim c As String = Format(HoraInicial, "0")
                c &= ":"
                c &= Format(Value, "0")
                c &= ":00"

                m_HORAINI = Convert.ToDateTime(c)
            End Set
        End Property
        Public Property HoraFinal() As Integer
            Get
                Return m_HORAFIN.Hour
            End Get
            Set(ByVal Value As Integer)
                ' Same rebuild as HoraInicial, but against m_HORAFIN, so the end minute is
                ' preserved.
                Dim c As String = Format(Value, "0")
                c &= ":"
                c &= Format(MinutoFinal, "0")
                c &= ":00"

                m_HORAFIN = Convert.ToDateTime(c)
            End Set
        End Property
        Public Property MinutoFinal() As Integer
            Get
                Return m_HORAFIN.Minute
            End Get
            Set(ByVal Value As Integer)
                ' Same rebuild as MinutoInicial, but against m_HORAFIN, so the end hour is
                ' preserved.
                Dim c As String = Format(HoraFinal, "0")
                c &= ":"
                c &= Format(Value, "0")
                c &= ":00"

                m_HORAFIN = Convert.ToDateTime(c)
            End Set
        End Property
        Public Property Lunes() As Boolean
            Get
                Return m_LUNES
            End Get
            Set(ByVal value As Boolean)
                ' Replaces the first character and keeps the rest. On "0000000", setting True
                ' gives "L000000".
                m_DIAS = IIf(value, "L", "0") + Mid(m_DIAS, 2)
                m_LUNES = value
            End Set
        End Property
        Public Property Martes() As Boolean
            Get
                Return m_MARTES
            End Get
            Set(ByVal value As Boolean)
                ' Keeps one leading character, writes position 2 and keeps everything from
                ' position 3 on. On "0000000", setting True gives "0L00000". Positions line up
                ' only when m_DIAS already holds the earlier characters.
                m_DIAS = Mid(m_DIAS, 1, 1) + IIf(value, "L", "0") + Mid(m_DIAS, 3)
                m_MARTES = value
            End Set
        End Property
        Public Property Miercoles() As Boolean
            Get
                Return m_MIERCOLES
            End Get
            Set(ByVal value As Boolean)
                m_DIAS = Mid(m_DIAS, 1, 2) + IIf(value, "L", "0") + Mid(m_DIAS, 4)
                m_MIERCOLES = value
            End Set
        End Property
        Public Property Jueves() As Boolean
            Get
                Return m_JUEVES
            End Get
            Set(ByVal value As Boolean)
                m_DIAS = Mid(m_DIAS, 1, 3) + IIf(value, "L", "0") + Mid(m_DIAS, 5)
                m_JUEVES = value
            End Set
        End Property
        Public Property Viernes() As Boolean
            Get
                Return m_VIERNES
            End Get
            Set(ByVal value As Boolean)
                m_DIAS = Mid(m_DIAS, 1, 4) + IIf(value, "L", "0") + Mid(m_DIAS, 6)
                m_VIERNES = value
            End Set
        End Property
        Public Property Sabado() As Boolean
            Get
                Return m_SABADO
            End Get
            Set(ByVal value As Boolean)
                m_DIAS = Mid(m_DIAS, 1, 5) + IIf(value, "L", "0") + Mid(m_DIAS, 7)
                m_SABADO = value
            End Set
        End Property
        Public Property Domingo() As Boolean
            Get
                Return m_DOMINGO
            End Get
            Set(ByVal value As Boolean)
                ' Writes the seventh position and drops anything after it, so the string never
                ' grows past seven characters through this setter.
                m_DIAS = Mid(m_DIAS, 1, 6) + IIf(value, "L", "0")
                m_DOMINGO = value
            End Set
        End Property
        Public Property Existe() As Boolean
            Get
                Return m_existe
            End Get
            Set(ByVal value As Boolean)
                m_existe = value
            End Set
        End Property
        Public Property Permisos() As CLS_PERMISOS
            Get
                Return m_PERMISOS
            End Get
            Set(ByVal Value As CLS_PERMISOS)
                m_PERMISOS = Value
            End Set
        End Property
        Public Property CreateDate() As DateTime
            Get
                Return m_CreateDate
            End Get
            Set(ByVal Value As DateTime)
                m_CreateDate = Value
            End Set
        End Property
        Default Public Property Permiso(ByVal Index As Integer) As Boolean
            Get
                ' Indexing is forwarded to m_PERMISOS's default member, so Permisos must be
                ' assigned before Permiso is read or written, or the call fails on Nothing.
                Return m_PERMISOS(Index)
            End Get
            Set(ByVal value As Boolean)
                m_PERMISOS(Index) = value
            End Set
        End Property
        Public ReadOnly Property Dias() As String
            Get
                Return m_DIAS
            End Get
        End Property
        Public Property Telefono() As Object
            Get
                ' The property is typed Object but backed by a String field, so an assigned value
                ' is converted to String when stored, and the getter returns that string.
                Return m_TELEFONO
            End Get
            Set(ByVal Value As Object)
                m_TELEFONO = Value
            End Set
        End Property

    End Class 'CLS_ELEMENTO

End Namespace
