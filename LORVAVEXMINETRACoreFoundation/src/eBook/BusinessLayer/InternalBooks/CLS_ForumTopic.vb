' Describes the topics book and can seed it with starting data. InstallDefaultTopics reads the
' help table through the per-instance data-layer object, and when that comes back empty it writes
' two starter rows through a CLS_BookDataset opened by BookName. The template holds a single
' mandatory text field. Its FieldName key is the same column key the seeding rows fill, so the two
' must change together.
Imports System.Linq
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ForumTopic
    Inherits CLS_InternalBook
    Implements InternalBooks.IInternalBook
    Public Const m_BookName As String = "iForumTopic"
    Public Const m_BookDescription = "Temas de Preguntas y Respuestas"
    Dim m_ForumTopic As DataLayer.InternalBooks.CLS_ForumTopic = New DataLayer.InternalBooks.CLS_ForumTopic()
    Public Const m_FixedTableName As Boolean = True
    Public Property ConnectionString() As String
        Get
            Return m_ForumTopic.ConnectionString
        End Get
        Set(ByVal value As String)
            m_ForumTopic.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Inserts only when the help table is Nothing or has zero rows, so any existing row makes this
    ''' a no-op. If CLS_BookDataset has no HeaderTable, it also skips without error.
    ''' </summary>
    Public Sub InstallDefaultTopics()
        Dim dtHelpTable As DataTable = GetSimpleHelpTable()
        If dtHelpTable Is Nothing OrElse Not dtHelpTable.Rows.Count > 0 Then
            Dim cls_Book As New CLS_BookDataset(Me.BookName)
            If cls_Book IsNot Nothing AndAlso cls_Book.HeaderTable IsNot Nothing Then
                ' Each new row sets only the column keyed like the template's FieldName, and other
                ' columns keep what NewRow gives them. Both rows are added first and then saved by
                ' a single Update call.
                Dim rDR As DataRow = cls_Book.HeaderTable.NewRow()
                rDR(CStr(p.a(1344527723))) = CStr(p.a(1344527661))
                cls_Book.HeaderTable.Rows.Add(rDR)
                rDR = cls_Book.HeaderTable.NewRow()
                rDR(CStr(p.a(1344527723))) = CStr(p.a(1344527671))
                cls_Book.HeaderTable.Rows.Add(rDR)
                cls_Book.Update()
            End If
        End If
    End Sub
    Public Function GetSimpleHelpTable() As DataTable
        GetSimpleHelpTable = m_ForumTopic.GetSimpleHelpTable()
    End Function
#Region "InformacionLibro"
    Public ReadOnly Property BookName() As String Implements InternalBooks.IInternalBook.BookName
        Get
            Return CStr(p.a(1344527647))
        End Get
    End Property
    Public ReadOnly Property BookDescription() As String Implements InternalBooks.IInternalBook.BookDescription
        Get
            Return CStr(p.a(1344528109))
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
    ''' This is the same first field as the questions book: same description, name and type keys, Y
    ''' 20, width 112 and length 100. The difference is BaseField, which is 1 here instead of 0.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements InternalBooks.IInternalBook.GetTemplateFieldStruct
        Dim m_TemplCol As New CLS_Template_Field_Collection
        Dim m_structField As New CLS_Template_Fields
        With m_structField
            .BaseField = 1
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
        Return m_TemplCol
    End Function
#End Region
End Class
End Namespace
