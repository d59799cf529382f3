' Holds one book's spreadsheet import settings as plain read/write properties loaded through
' CLS_FILE_VIRTUAL_CNF_DATA. Each constructor first builds the data object, either with its
' default constructor or for a given book id, and then calls datainit to copy every value into
' this object's backing fields. After that, scalar values are independent copies. Reloading from
' storage means building a new instance, because nothing re-reads the data object later.
Option Strict On
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer


Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Holds one book's spreadsheet import settings, copied from a CLS_FILE_VIRTUAL_CNF_DATA when
    ''' the object is built. Setters only change this object's fields and never write back to m_StoredConfig.
    ''' </summary>
    Public Class CLS_FILE_VIRTUAL_CNF_LOGIC
        ''' <summary>
        ''' Dim at class level makes this private. It is assigned only in the constructors and read
        ''' only by datainit, so it serves as the one-time source of the values below.
        ''' </summary>
        Dim m_StoredConfig As CLS_FILE_VIRTUAL_CNF_DATA

        Private WorkSheetNameJ As String
        Private BookNameJ As String
        ''' <summary>
        ''' No null or length checks are done on the arrays. An array the data object leaves as
        ''' Nothing stays Nothing here, and nothing in this class makes the arrays match in length.
        ''' </summary>
        Private IncludeColumnJ As String()
        Private KeyColumnJ As String()
        Private ColumnNameJ As String()
        Private ColumnTypeJ As String()
        Private ColumnCodeJ As Integer()
        Private bookCodeJ As Integer
        Private templateCodeJ As Integer
        ''' <summary>
        ''' DateTime is a value type, so this is never Nothing. If nothing is copied in, it holds
        ''' DateTime.MinValue.
        ''' </summary>
        Private lastImportDateJ As DateTime
        Private lastFileImportedJ As String
        Private OriginalNameJ As String()

        ''' <summary>
        ''' Shared, so it is read from PROCNASA.GLOBAL.CONFIG once, when the class is first
        ''' initialized, and every instance uses that same reference.
        ''' </summary>
        Shared Config As CLS_Config99 = PROCNASA.GLOBAL.CONFIG

        Property lastImportDate As DateTime
            Get
                Return Me.lastImportDateJ
            End Get
            Set(value As DateTime)
                Me.lastImportDateJ = value
            End Set
        End Property


        Property lastFileImported As String
            Get
                Return Me.lastFileImportedJ
            End Get
            Set(value As String)
                Me.lastFileImportedJ = value
            End Set
        End Property

        Property bookCode As Integer
            Get
                Return Me.bookCodeJ
            End Get
            Set(value As Integer)
                Me.bookCodeJ = value
            End Set
        End Property

        Property templateCode As Integer
            Get
                Return Me.templateCodeJ
            End Get
            Set(value As Integer)
                Me.templateCodeJ = value
            End Set
        End Property

        Property WorkSheetName As String
            Get
                Return Me.WorkSheetNameJ
            End Get
            Set(value As String)
                Me.WorkSheetNameJ = value
            End Set
        End Property

        Property BookName As String
            Get
                Return Me.BookNameJ
            End Get
            Set(value As String)
                Me.BookNameJ = value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the stored array itself, not a copy. Changing an element through
        ''' the returned array changes this object's state without calling the setter. The same
        ''' holds for the other array properties.
        ''' </summary>
        Property IncludeColumn As String()
            Get
                Return Me.IncludeColumnJ
            End Get
            Set(value As String())
                Me.IncludeColumnJ = value
            End Set
        End Property

        Property KeyColumn As String()
            Get
                Return Me.KeyColumnJ
            End Get
            Set(value As String())
                Me.KeyColumnJ = value
            End Set
        End Property
        Property ColumnName As String()
            Get
                Return Me.ColumnNameJ
            End Get
            Set(value As String())
                Me.ColumnNameJ = value
            End Set
        End Property
        Property ColumnType As String()
            Get
                Return Me.ColumnTypeJ
            End Get
            Set(value As String())
                Me.ColumnTypeJ = value
            End Set
        End Property
        Property ColumnCode As Integer()
            Get
                Return Me.ColumnCodeJ
            End Get
            Set(value As Integer())
                Me.ColumnCodeJ = value
            End Set
        End Property
        Property OriginalName As String()
            Get
                Return Me.OriginalNameJ
            End Get
            Set(value As String())
                Me.OriginalNameJ = value
            End Set
        End Property
        ''' <summary>
        ''' What gets loaded depends entirely on the data object's parameterless constructor. This
        ''' class adds no defaults of its own.
        ''' </summary>
        Sub New()
            m_StoredConfig = New CLS_FILE_VIRTUAL_CNF_DATA()
            datainit()
        End Sub
        ''' <summary>
        ''' BookId is passed straight to the data object with no range check here, so zero or
        ''' negative ids reach the data layer unchanged.
        ''' </summary>
        Sub New(BookId As Integer)
            m_StoredConfig = New CLS_FILE_VIRTUAL_CNF_DATA(BookId)
            datainit()
        End Sub
        ''' <summary>
        ''' Arrays are assigned, not cloned, so this object holds the same array instances that m_StoredConfig's
        ''' properties return. Must run after m_StoredConfig is created, and both constructors call it last.
        ''' </summary>
        Private Sub datainit()
            ' Each assignment goes through the matching property setter, which only stores the
            ' value. The order of these lines therefore has no effect on the result.
            Me.bookCode = m_StoredConfig.bookCode
            Me.BookName = m_StoredConfig.BookName
            Me.ColumnCode = m_StoredConfig.ColumnCode
            Me.ColumnName = m_StoredConfig.ColumnName
            Me.ColumnType = m_StoredConfig.ColumnType
            Me.IncludeColumn = m_StoredConfig.IncludeColumn
            Me.KeyColumn = m_StoredConfig.KeyColumn
            Me.lastFileImported = m_StoredConfig.lastFileImported
            Me.lastImportDate = m_StoredConfig.lastImportDate
            Me.templateCode = m_StoredConfig.templateCode
            Me.WorkSheetName = m_StoredConfig.WorkSheetName
            Me.OriginalName = m_StoredConfig.OriginalName
        End Sub
    End Class

End Namespace
