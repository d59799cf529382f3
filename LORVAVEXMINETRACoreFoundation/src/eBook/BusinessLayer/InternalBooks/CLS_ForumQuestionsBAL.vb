' Describes one internal book to the rest of the eBook layer. A data-layer object held per
' instance supplies both the connection string and the help table. The IInternalBook members
' report the book's name, description and version, and say that its header table is fixed.
' GetTemplateFieldStruct builds the field layout anew on every call, so each caller gets its own
' collection.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ForumQuestionsBAL
    Inherits CLS_InternalBook
    Implements InternalBooks.IInternalBook
    Public Const m_BookName As String = "iQuestions"
    Public Const m_BookDescription = "Preguntas y Respuestas"
    ''' <summary>
    ''' Created with the instance and never replaced, so the ConnectionString property and
    ''' GetSimpleHelpTable always work against this same object.
    ''' </summary>
    Dim m_ForumQuestion As DataLayer.InternalBooks.CLS_ForumQuestionDAL = New DataLayer.InternalBooks.CLS_ForumQuestionDAL()
    Public Const m_FixedTableName As Boolean = True
    ''' <summary>
    ''' Keeps no value of its own: get and set both pass straight through to m_ForumQuestion.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_ForumQuestion.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ForumQuestion.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the data layer's table as it comes, with no filtering or checks at this level.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        GetSimpleHelpTable = m_ForumQuestion.GetSimpleHelpTable()
    End Function
#Region "InformacionLibro"
    Public ReadOnly Property BookName() As String Implements InternalBooks.IInternalBook.BookName
        Get
            Return CStr(p.a(1344527778))

        End Get
    End Property
    Public ReadOnly Property BookDescription() As String Implements InternalBooks.IInternalBook.BookDescription
        Get
            Return CStr(p.a(1344527795))

        End Get
    End Property
    Public ReadOnly Property Version() As String Implements InternalBooks.IInternalBook.Version
        Get
            Return CStr(p.a(1344489977))
        End Get
    End Property
    Public ReadOnly Property FixedHeaderTable() As Boolean Implements InternalBooks.IInternalBook.FixedHeaderTable
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Builds five mandatory single-line entries stacked in one column at X 0, with Y stepping by
    ''' 20 from 20 to 100. All five share the same FieldType key, width 112 and TabIndex 0. Their
    ''' lengths differ per field: 100, 500, 50, 500, 50.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements InternalBooks.IInternalBook.GetTemplateFieldStruct
        Dim m_TemplCol As New CLS_Template_Field_Collection
        Dim m_structField As New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 0
            .Coord_Y = 20
            .Description = CStr(p.a(1344527772))
            .FieldName = CStr(p.a(1344527723))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 0
            .Width = 112
            .Length = 100
        End With
        m_TemplCol.Add(m_structField)
        ' Each field starts from a fresh object, so no setting from the previous field carries
        ' over into this one.
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 0
            .Coord_Y = 40
            .Description = CStr(p.a(1344428044))
            .FieldName = CStr(p.a(1344422059))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 0
            .Width = 112
            .Length = 500
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 0
            .Coord_Y = 60
            .Description = CStr(p.a(1344520275))
            .FieldName = CStr(p.a(1344520236))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "E"c
            .TabIndex = 0
            .Width = 112
            .Length = 50
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 0
            .Coord_Y = 80
            .Description = CStr(p.a(1344527719))
            .FieldName = CStr(p.a(1344527733))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            ' The section switches here: this field and the next go to "D" while the three above
            ' are "E", yet Coord_Y keeps counting on from the fields above.
            .SectionType = "D"c
            .TabIndex = 0
            .Width = 112
            .Length = 500
        End With
        m_TemplCol.Add(m_structField)
        m_structField = New CLS_Template_Fields
        With m_structField
            .BaseField = 0
            .Coord_X = 0
            .Coord_Y = 100
            .Description = CStr(p.a(1344527684))
            .FieldName = CStr(p.a(1344527696))
            .FieldType = CStr(p.a(1344424361))
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "D"c
            .TabIndex = 0
            .Width = 112
            .Length = 50
        End With
        m_TemplCol.Add(m_structField)
        Return m_TemplCol
    End Function
#End Region
End Class
End Namespace
