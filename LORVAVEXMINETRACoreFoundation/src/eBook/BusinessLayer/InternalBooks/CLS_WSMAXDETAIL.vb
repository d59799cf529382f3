' Combines an internal book definition with an entity that holds the maximum-detail settings of a
' working sheet: the sheet, the detail book, the detail view and the column used for the document
' number. The constructor that takes a sheet Id calls getWSMaxDetail, which loads a data-layer
' object for that sheet and copies its values into the properties when a record exists. Save
' writes the properties back through that same object and chooses update or insert from its Id. If
' no load has run, Save first creates a fresh data-layer object. Errors in loading, saving and
' building the template fields are written to the console and then rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Ebook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DAL_WSMAXDETAIL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_WSMAXDETAIL


Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_WSMAXDETAIL
    Inherits CLS_InternalBook
    Implements IInternalBook
    ''' <summary>
    ''' Keeps the data-layer object between getWSMaxDetail and Save, so a record that was loaded is
    ''' later updated instead of inserted again.
    ''' </summary>
    Private m_WSMAXDETAIL As DAL_WSMAXDETAIL

    Public Const m_FixedTableName As Boolean = True


#Region "Propiedades"

    ''' <summary>
    ''' Name and description are literal strings returned by the properties here, not constants as
    ''' in the other books.
    ''' </summary>
    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return "iWSMaxDetail"
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Tabla de Máximos Details de un Working sheet"
        End Get
    End Property


    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(ByVal value As Integer)
            m_Id = value
        End Set
    End Property

    Public Property WsId As Integer
        Get
            Return m_WsId
        End Get
        Set(ByVal value As Integer)
            m_WsId = value
        End Set
    End Property

    Public Property DetailBook As Integer
        Get
            Return m_DetailBook
        End Get
        Set(ByVal value As Integer)
            m_DetailBook = value
        End Set
    End Property

    Public Property DetailView As Integer
        Get
            Return m_DetailView
        End Get
        Set(ByVal value As Integer)
            m_DetailView = value
        End Set
    End Property

    Public Property NumDocColumn As String
        Get
            Return m_NumDocColumn
        End Get
        Set(ByVal value As String)
            m_NumDocColumn = value
        End Set
    End Property


    ''' <summary>
    ''' These Integer fields start at 0, and getWSMaxDetail and Save both treat a 0 Id as no stored
    ''' record.
    ''' </summary>
    Private m_Id As Integer
    Private m_WsId As Integer
    Private m_DetailBook As Integer
    Private m_DetailView As Integer
    Private m_NumDocColumn As String

#End Region

#Region "Constructores"

    ''' <summary>
    ''' Leaves the data-layer object as Nothing, so the first Save builds a new one whose Id decides
    ''' between update and insert.
    ''' </summary>
    Public Sub New()
        m_NumDocColumn = String.Empty
    End Sub


    ''' <summary>
    ''' Crea una entidad de propiedad según la entidad de la capa de datos
    ''' </summary>
    ''' <remarks>Es necesario qique el id exista para poder cargar la propieadad</remarks>
    Public Sub New(ByVal Ws_Id As Integer)
        ' NumDocColumn is set to empty before the load, so it stays empty when the sheet has no
        ' record.
        m_NumDocColumn = String.Empty
        getWSMaxDetail(Ws_Id)
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Each call replaces the stored data-layer object, so a later Save writes through the object
    ''' for the sheet loaded last.
    ''' </summary>
    Public Sub getWSMaxDetail(ByVal Ws_Id As Integer)
        Try
            Dim _tempDataObj As DAL_WSMAXDETAIL
            m_WSMAXDETAIL = New DAL_WSMAXDETAIL(Ws_Id)
            _tempDataObj = m_WSMAXDETAIL
            ' Values are copied only when a record exists (Id above 0). Otherwise WsId takes Ws_Id and
            ' the other properties keep their previous values, which on a new object are 0 and an empty NumDocColumn.
            If _tempDataObj.Id > 0 Then
                Id = _tempDataObj.Id
                WsId = _tempDataObj.WS_Id
                DetailBook = _tempDataObj.DetailBookId
                DetailView = _tempDataObj.DetailViewId
                NumDocColumn = _tempDataObj.NumDocColumn
            Else
                ' With no stored record, only the sheet Id is kept, so a later Save inserts a
                ' record for that sheet.
                WsId = Ws_Id
            End If
            ' Only the local reference is cleared; m_WSMAXDETAIL still holds the loaded object for
            ' Save.
            _tempDataObj = Nothing
        Catch ex As Exception
            ' The error is logged to the console and then rethrown unchanged, so callers still see
            ' the failure.
            Console.WriteLine("CLS_LineXWS.getWSMaxDetail => " & ex.TargetSite.Name & " : " & ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four editable values into the data-layer object, but not Id, which stays as
    ''' loaded. An object loaded for sheet 3 with record Id 9 is updated. An object for sheet 4 that
    ''' had no record is inserted with WS_Id 4. In both cases the data layer's return value is
    ''' returned.
    ''' </summary>
    Public Function Save() As Integer
        Dim _tempDataObj As DAL_WSMAXDETAIL
        Try
            If m_WSMAXDETAIL Is Nothing Then
                m_WSMAXDETAIL = New DAL_WSMAXDETAIL
            End If

            _tempDataObj = m_WSMAXDETAIL
            _tempDataObj.DetailBookId = m_DetailBook
            _tempDataObj.DetailViewId = m_DetailView
            _tempDataObj.NumDocColumn = m_NumDocColumn
            _tempDataObj.WS_Id = m_WsId

            If _tempDataObj.Id > 0 Then
                Return _tempDataObj.update
            Else
                Return _tempDataObj.insert
            End If

        Catch ex As Exception
            Console.WriteLine("CLS_LineXWS.save => " & ex.TargetSite.Name & " : " & ex.Message)
            Throw
        End Try

    End Function

#End Region

#Region "IInternalBook"

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return "4.0.9.6"
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        ' Builds four fields, all mandatory and read-only, at X 5 with Y from 5 to 65 and tab
        ' order 0, 4, 8 and 12.
        Dim _fields As CLS_Template_Field_Collection = Nothing
        Try
            _fields = New CLS_Template_Field_Collection
            Dim _Field As New CLS_Template_Fields
            With _Field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Working Sheet"
                .FieldName = "Maval"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Byte
                .isMandatory = True
                .Letter = AVAILABLE_FIELD_TYPE.x_Char
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 0
            End With
            _fields.Add(_Field)

            ' This field uses its own variable, typed CLS_Template_Fields by inference, while the
            ' others reuse _Field.
            Dim _DetailBook = New CLS_Template_Fields
            With _DetailBook
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Details Books"
                .FieldName = "Detalle"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Byte
                .isMandatory = True
                .Letter = AVAILABLE_FIELD_TYPE.x_Decimals
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 4
            End With
            _fields.Add(_DetailBook)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Details View"
                .FieldName = "DetalleVista"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Byte
                .isMandatory = True
                .Letter = AVAILABLE_FIELD_TYPE.x_Byte
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 8
            End With
            _fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Campo de valor para la Cons."
                .FieldName = "NumDocColumn"
                .FieldType = AVAILABLE_FIELD_TYPE.x_Char
                .isMandatory = True
                .Letter = String.Empty
                .Length = 50
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 12
            End With
            _fields.Add(_Field)
        Catch ex As Exception
            Console.WriteLine("Error en clase CLS_WSMAXDETAIL BAL : " & ex.Message)
            ' Throw ex starts the stack trace again at this method, unlike the bare Throw in the
            ' other methods of this class.
            Throw ex
        End Try


        ' This line runs only when no exception was raised, so the collection has already been
        ' created and holds the four fields.
        Return _fields
    End Function

#End Region
End Class
End Namespace
