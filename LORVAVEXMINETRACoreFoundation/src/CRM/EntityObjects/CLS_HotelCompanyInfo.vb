' Models a hotel company record whose setters normalize input before storing it: text is trimmed,
' upper-cased and cut with Mid to a fixed maximum length. Only CveCia and NomCia reject input,
' throwing an Exception when it is empty or too long. Every other string setter ignores Nothing or
' an empty string and keeps the previous value. Defaults come from the backing fields: empty
' strings, TypTab 'F' and OriEmp 1, with FolCed the only string starting as Nothing.
' CLS_HotelCompanyRelationInfo is a separate plain holder tying a company Id and code to a hotel.
Namespace CRM.EntityObjects
    Public Class CLS_HotelCompanyInfo

        ''' <summary>
        ''' The backing fields hold already-normalized values, and the string fields start empty, so
        ''' getters return String.Empty rather than Nothing before any assignment.
        ''' </summary>
        Private _CveCia As String = String.Empty
        Private _NomCia As String = String.Empty
        ''' <summary>
        ''' TypTab defaults to 'F' and keeps that value unless a caller assigns another character.
        ''' </summary>
        Private _TypTab As Char = "F"c
        Private _Direcc As String = String.Empty
        Private _Coloni As String = String.Empty
        Private _Ciudad As String = String.Empty
        Private _Estado As String = String.Empty
        Private _Pais As String = String.Empty
        Private _CodPos As String = String.Empty
        Private _Telefo As String = String.Empty
        Private _Fax As String = String.Empty
        Private _Email As String = String.Empty
        Private _RFC As String = String.Empty
        Private _RazonS As String = String.Empty
        Private _Conta1 As String = String.Empty
        Private _Conta2 As String = String.Empty
        Private _Conta3 As String = String.Empty
        Private _PuesC1 As String = String.Empty
        Private _PuesC2 As String = String.Empty
        Private _PuesC3 As String = String.Empty
        Private _Email1 As String = String.Empty
        Private _Email2 As String = String.Empty
        Private _Email3 As String = String.Empty
        Private _TelC1 As String = String.Empty
        Private _TelC2 As String = String.Empty
        Private _TelC3 As String = String.Empty
        Private _ExtC1 As String = String.Empty
        Private _ExtC2 As String = String.Empty
        Private _ExtC3 As String = String.Empty
        Private _CvSeme As String = String.Empty
        ''' <summary>
        ''' Unlike the other strings, _FolCed has no initializer, so FolCed reads Nothing until a
        ''' non-empty value is assigned.
        ''' </summary>
        Private _FolCed As String
        ''' <summary>
        ''' OriEmp starts at 1, not at the Integer default of 0.
        ''' </summary>
        Private _OriEmp As Integer = 1
        Private _Otro19 As String = String.Empty
        Private _Otro20 As String = String.Empty

        ''' <summary>
        ''' CveCia is validated strictly: invalid input throws instead of being ignored or
        ''' truncated.
        ''' </summary>
        Public Property CveCia As String
            Get
                Return _CveCia
            End Get
            Set(value As String)
                ' The length test runs on the raw value before Trim, so padding counts toward the
                ' limit. For example, " ab" (3 chars) is accepted and stored as "AB", while "abcd
                ' " (5 chars) throws.
                If Not String.IsNullOrEmpty(value) AndAlso value.Length > 0 AndAlso value.Length < 5 Then
                    Me._CveCia = value.Trim.ToUpper
                Else
                    ' A plain Exception with a Spanish message is raised, and the stored value
                    ' stays unchanged, so callers must catch Exception itself to handle it.
                    Throw New Exception("La clave de compañía es requerida. Debe tener de 1 a 4 caracteres de longitud.")
                End If
            End Set
        End Property

        Public Property NomCia As String
            Get
                Return _NomCia
            End Get
            Set(value As String)
                ' Up to 100 raw characters are accepted here (<=, against < 5 for CveCia). Longer
                ' names throw instead of being truncated the way the optional fields below are.
                If Not String.IsNullOrEmpty(value) AndAlso value.Length > 0 AndAlso value.Length <= 100 Then
                    Me._NomCia = value.Trim.ToUpper
                Else
                    Throw New Exception("El nombre de la compañía es requerido. Debe tener de 1 a 100 caracteres de longitud.")
                End If
            End Set
        End Property

        ''' <summary>
        ''' There is no validation or normalization here, so any Char, including a lowercase one, is
        ''' stored as given.
        ''' </summary>
        Public Property TypTab As Char
            Get
                Return _TypTab
            End Get
            Set(value As Char)
                Me._TypTab = value
            End Set
        End Property

        Public Property Direcc As String
            Get
                Return _Direcc
            End Get
            Set(value As String)
                ' The optional text setters all follow this pattern. Assigning Nothing or "" is
                ' skipped, so it can't clear the field, while a value of only spaces passes the
                ' check and trims to "", which does clear it.
                If Not String.IsNullOrEmpty(value) Then
                    ' Mid(s, 1, 100) keeps the first 100 characters and returns shorter strings
                    ' whole. Trimming first means a 105-character value with five leading spaces
                    ' keeps all 100 real characters.
                    Me._Direcc = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Coloni, Ciudad, Estado and Pais share the 50-character cap.
        ''' </summary>
        Public Property Coloni As String
            Get
                Return _Coloni
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Coloni = Mid(value.Trim.ToUpper, 1, 50)
                End If
            End Set
        End Property

        Public Property Ciudad As String
            Get
                Return _Ciudad
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Ciudad = Mid(value.Trim.ToUpper, 1, 50)
                End If
            End Set
        End Property

        Public Property Estado As String
            Get
                Return _Estado
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Estado = Mid(value.Trim.ToUpper, 1, 50)
                End If
            End Set
        End Property

        Public Property Pais As String
            Get
                Return _Pais
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Pais = Mid(value.Trim.ToUpper, 1, 50)
                End If
            End Set
        End Property

        ''' <summary>
        ''' CodPos keeps 10 characters. For example, " 12345-6789 x" trims and upper-cases to
        ''' "12345-6789 X" (12 chars), which is stored as "12345-6789".
        ''' </summary>
        Public Property CodPos As String
            Get
                Return _CodPos
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._CodPos = Mid(value.Trim.ToUpper, 1, 10)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Telefo, Fax and RFC are each capped at 20 characters.
        ''' </summary>
        Public Property Telefo As String
            Get
                Return _Telefo
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Telefo = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property Fax As String
            Get
                Return _Fax
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Fax = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Email is upper-cased like every other text field, so the stored address can differ in
        ''' case from what was assigned.
        ''' </summary>
        Public Property Email As String
            Get
                Return _Email
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Email = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property RFC As String
            Get
                Return _RFC
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._RFC = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        ''' <summary>
        ''' RazonS has the widest cap of any field, 200 characters.
        ''' </summary>
        Public Property RazonS As String
            Get
                Return _RazonS
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._RazonS = Mid(value.Trim.ToUpper, 1, 200)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Conta1 to Conta3, PuesC1 to PuesC3 and Email1 to Email3 are normalized identically, each
        ''' keeping at most 100 characters.
        ''' </summary>
        Public Property Conta1 As String
            Get
                Return _Conta1
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Conta1 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property Conta2 As String
            Get
                Return _Conta2
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Conta2 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property Conta3 As String
            Get
                Return _Conta3
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _Conta3 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property PuesC1 As String
            Get
                Return _PuesC1
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _PuesC1 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property PuesC2 As String
            Get
                Return _PuesC2
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _PuesC2 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property PuesC3 As String
            Get
                Return _PuesC3
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _PuesC3 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property Email1 As String
            Get
                Return _Email1
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _Email1 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property Email2 As String
            Get
                Return _Email2
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _Email2 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        Public Property Email3 As String
            Get
                Return _Email3
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _Email3 = Mid(value.Trim.ToUpper, 1, 100)
                End If
            End Set
        End Property

        ''' <summary>
        ''' TelC1 to TelC3 and ExtC1 to ExtC3 each keep at most 20 characters, the same as Telefo.
        ''' </summary>
        Public Property TelC1 As String
            Get
                Return _TelC1
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _TelC1 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property TelC2 As String
            Get
                Return _TelC2
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _TelC2 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property TelC3 As String
            Get
                Return _TelC3
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    _TelC3 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property ExtC1 As String
            Get
                Return _ExtC1
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._ExtC1 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property ExtC2 As String
            Get
                Return _ExtC2
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._ExtC2 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        Public Property ExtC3 As String
            Get
                Return _ExtC3
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._ExtC3 = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        ''' <summary>
        ''' CvSeme keeps only 4 characters, and longer codes are cut without an error: " abcde" is
        ''' stored as "ABCD".
        ''' </summary>
        Public Property CvSeme As String
            Get
                Return _CvSeme
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._CvSeme = Mid(value.Trim.ToUpper, 1, 4)
                End If
            End Set
        End Property

        ''' <summary>
        ''' FolCed keeps 20 characters. Because of its Nothing default, an ignored empty assignment
        ''' leaves it Nothing rather than empty.
        ''' </summary>
        Public Property FolCed As String
            Get
                Return _FolCed
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._FolCed = Mid(value.Trim.ToUpper, 1, 20)
                End If
            End Set
        End Property

        ''' <summary>
        ''' OriEmp accepts any Integer, including zero and negatives, with no range check.
        ''' </summary>
        Public Property OriEmp As Integer
            Get
                Return _OriEmp
            End Get
            Set(value As Integer)
                _OriEmp = value
            End Set
        End Property

        ''' <summary>
        ''' Otro19 and Otro20 are capped at 4 characters, like CvSeme.
        ''' </summary>
        Public Property Otro19 As String
            Get
                Return _Otro19
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Otro19 = Mid(value.Trim.ToUpper, 1, 4)
                End If
            End Set
        End Property

        Public Property Otro20 As String
            Get
                Return _Otro20
            End Get
            Set(value As String)
                If Not String.IsNullOrEmpty(value) Then
                    Me._Otro20 = Mid(value.Trim.ToUpper, 1, 4)
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A plain link record with auto-properties and no validation. CompanyCode starts as Nothing,
    ''' and Id and CompanyId are Long while HotelId is Integer.
    ''' </summary>
    Public Class CLS_HotelCompanyRelationInfo
        Public Property Id As Long
        Public Property CompanyId As Long
        Public Property HotelId As Integer
        Public Property CompanyCode As String
    End Class

End Namespace
