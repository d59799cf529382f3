' Holds one uploaded file's bytes and metadata together with a book id, section type, row id and
' field name. Each public property reads and writes its own protected backing field and does no
' checks or conversion. Because the fields are protected, a derived class can change the state
' without going through the properties.
Namespace eBook.EntityObjects
Public Class CLS_FileFieldAttachInfo

    Protected m_Id As Integer
    Protected m_FileName As String = String.Empty
    ''' <summary>
    ''' FileSize is a Double here, while CLS_FileAttachInfo stores its size as an Integer, so
    ''' copying a size from here into that class narrows the value.
    ''' </summary>
    Protected m_FileSize As Double
    Protected m_FileData As Byte()
    ''' <summary>
    ''' m_UploadDate has no initializer, so it holds Date's default, midnight on 1 January of year
    ''' 1, until it is set; CLS_FileAttachInfo instead starts its date at today.
    ''' </summary>
    Protected m_UploadDate As Date
    Protected m_ContentType As String = String.Empty
    Protected m_BookId As Integer
    Protected m_SectionType As String = String.Empty
    Protected m_RowId As Integer
    Protected m_UserInitials As String = String.Empty
    Protected m_FieldName As String = String.Empty

#Region "Properties"
    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(Value As Integer)
            m_Id = Value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return m_FileName
        End Get
        Set(Value As String)
            m_FileName = Value
        End Set
    End Property

    Public Property FileSize As Double
        Get
            Return m_FileSize
        End Get
        Set(Value As Double)
            m_FileSize = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter hand over the array reference itself, so changing the bytes of a
    ''' returned or assigned array also changes what this object holds.
    ''' </summary>
    Public Property FileData As Byte()
        Get
            Return m_FileData
        End Get
        Set(Value As Byte())
            m_FileData = Value
        End Set
    End Property

    Public Property UploadDate As Date
        Get
            Return m_UploadDate
        End Get
        Set(Value As Date)
            m_UploadDate = Value
        End Set
    End Property

    Public Property ContentType As String
        Get
            Return m_ContentType
        End Get
        Set(Value As String)
            m_ContentType = Value
        End Set
    End Property

    Public Property BookId As Integer
        Get
            Return m_BookId
        End Get
        Set(Value As Integer)
            m_BookId = Value
        End Set
    End Property

    Public Property SectionType As String
        Get
            Return m_SectionType
        End Get
        Set(Value As String)
            m_SectionType = Value
        End Set
    End Property

    Public Property RowId As Integer
        Get
            Return m_RowId
        End Get
        Set(Value As Integer)
            m_RowId = Value
        End Set
    End Property

    Public Property UserInitials As String
        Get
            Return m_UserInitials
        End Get
        Set(Value As String)
            m_UserInitials = Value
        End Set
    End Property

    Public Property FieldName As String
        Get
            Return m_FieldName
        End Get
        Set(Value As String)
            m_FieldName = Value
        End Set
    End Property

#End Region
End Class
End Namespace
