' Two internal books are defined here, each reporting a fixed name, description, version and
' fixed-header flag through IInternalBook, and each building a fresh list of template field
' definitions on every call to GetTemplateFieldStruct. The report book only describes read-only
' report header fields. The complementary-controls book also owns a data-layer object of the same
' class name: its ConnectionString, reads, lookups and saves are passed straight to that object.
' Setting ConnectionString here is the only way this class configures the data calls that follow.
' GetSourceName turns a control's source id into a display name by asking a book, view or report
' business object.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks

  ''' <summary>
  ''' Every identity value this book reports is a constant or literal, so all instances describe the
  ''' same book and hold no per-instance state.
  ''' </summary>
  Public Class CLS_CommonTemplateReportBook
    Inherits CLS_InternalBook
    Implements IInternalBook

    ''' <summary>
    ''' This constant is public and is what FixedHeaderTable returns, so changing it changes the
    ''' flag for every caller of this book.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True
    '
    Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
      Get
        Return "Report Header Fields"
      End Get
    End Property
    '
    Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
      Get
        Return "Fields used by Report Templates"
      End Get
    End Property
    '
    Public ReadOnly Property Version() As String Implements IInternalBook.Version
      Get
        ' Both classes in this file return the same version literal, so keep them in step if one
        ' changes.
        Return "V4.1.1.0"
      End Get
    End Property

    Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
      Get
        Return m_FixedTableName
      End Get
    End Property

    ''' <summary>
    ''' Nine header fields are built, all read-only, mandatory, Varchar except the logo, and in the
    ''' EnumeratedField section. X stays at 5 while Y rises by 20 and TabIndex by 4 per field, so
    ''' the ninth field (index 8) sits at Y = 5 + 8*20 = 165 with TabIndex 8*4 = 32. Keep that
    ''' spacing when inserting a field, or positions and tab order will overlap.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection   Implements IInternalBook.GetTemplateFieldStruct
      Try
        ' A new collection is made on every call, so a caller that edits the returned list does
        ' not change the list another call receives.
        Dim l_TemplateFieldStruct As New CLS_Template_Field_Collection
        ' One variable is reused for all fields, but each field gets a fresh instance before its
        ' With block, so no field's settings carry into the next one.
        Dim l_TemplateStruct As CLS_Template_Fields
        '
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 5
          .Description = "Report Name"
          .FieldName = "Report_Name"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 0
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 25
          .Description = "Report Version"
          .FieldName = "Report_Version"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          ' The Letter here is "Version" where the other text fields use "t"; it is kept as given.
          .Letter = "Version"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 4
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 45
          .Description = "Report Created Date"
          .FieldName = "Report_Created_Date"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 8
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 65
          .Description = "Signature"
          .FieldName = "Report_Created_Signature"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 12
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 85
          .Description = "Report Print By"
          .FieldName = "Report_Printed_By"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 16
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 105
          .Description = "Report Print Date"
          .FieldName = "Report_Print_Date"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 20
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 125
          .Description = "System version"
          .FieldName = "System_Version"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 24
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 145
          .Description = "Product_Number"
          .FieldName = "Product_Number"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 28
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)
        '

        ' Display DB logo
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 165
          .Description = "Print_logo"
          .FieldName = "Print_logo"
          ' The logo entry is the only Number field in this list and has an empty Letter, although
          ' it keeps the same Length of 50 as the text fields.
          .FieldType = TemplateFieldType.Number
          .isMandatory = True
          .Length = 50
          .Letter = ""
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 32
        End With
        l_TemplateFieldStruct.Add(l_TemplateStruct)

        Return l_TemplateFieldStruct
      Catch ex As Exception
        ' The error is written to the console and then rethrown, so no partial collection is ever
        ' returned and the caller still sees the failure.
        Console.WriteLine("Error GetTemplateFieldStruct: " & ex.Message)
        Throw ex
      End Try
    End Function


  End Class

  ''' <summary>
  ''' Business wrapper for complementary template controls: data access goes through the owned
  ''' data-layer object, while GetSourceName combines other business classes to resolve names.
  ''' </summary>
  Public Class CLS_ComplementaryTemplateControls
    Inherits CLS_InternalBook
    Implements IInternalBook

    ''' <summary>
    ''' Unlike the report book, name and description are kept in private fields, though nothing in
    ''' this class changes them after initialisation.
    ''' </summary>
    Private m_BookName As String = "EBComplementary Template Control"
    Private m_BookDescription As String = "A Complementary Template Control"
    ''' <summary>
    ''' Each instance creates and owns its own data-layer object, so two instances can point at
    ''' different connection strings.
    ''' </summary>
    Private m_ComplementaryTemplateControlDAL As New DataLayer.InternalBooks.CLS_ComplementaryTemplateControls

    Public Const m_FixedTableName As Boolean = True

    Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
      Get
        Return m_BookName
      End Get
    End Property

    Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
      Get
        Return m_BookDescription
      End Get
    End Property

    ''' <summary>
    ''' No copy of the connection string is kept here; reading and writing go straight to the
    ''' data-layer object.
    ''' </summary>
    Public Property ConnectionString() As String
      Get
        Return m_ComplementaryTemplateControlDAL.ConnectionString
      End Get
      Set(value As String)
        m_ComplementaryTemplateControlDAL.ConnectionString = value
      End Set
    End Property

    Public Function GetEntityObject(Id As Integer) As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo
      Return m_ComplementaryTemplateControlDAL.GetEntityObject(Id)
    End Function

    Public Function GetControlRelations(Id As Integer) As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlRelationInfo)
      Return m_ComplementaryTemplateControlDAL.GetControlRelations(Id)
    End Function

    ''' <summary>
    ''' The Id decides the path: 0 means a new record and goes to Insert, and any other value,
    ''' including a negative one, goes to Update. For example, Id 0 calls Insert and Id 7 calls
    ''' Update. What the returned integer means is whatever the data layer returns for that call.
    ''' </summary>
    Public Function Save(ComplementaryControlInfo As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As Integer
      Dim l_Return_Value As Integer
      If (ComplementaryControlInfo.Id = 0) Then
        l_Return_Value = m_ComplementaryTemplateControlDAL.Insert(ComplementaryControlInfo)
      Else
        l_Return_Value = m_ComplementaryTemplateControlDAL.Update(ComplementaryControlInfo)
      End If
      Return l_Return_Value
    End Function


    ''' <summary>
    ''' The result is String.Empty unless the source id is positive and the control type is None. In
    ''' that case the source type picks the lookup: a book name, a view description or a report
    ''' name. Any other source type also leaves the result empty. For example, SourceId 0 returns ""
    ''' without any lookup, and SourceId 12 with type View returns the Description of a view built
    ''' from id 12.
    ''' </summary>
    Public Function GetSourceName(ComplementaryControlInfo As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As String
      Dim l_Return_Value As String = String.Empty
      Dim l_ComplementaryTemplateControlInfo As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo
      Dim l_ComplementaryTemplateControlBAL As BusinessLayer.CLS_Book
      Dim l_ComplementaryTemplateControlView As BusinessLayer.CLS_View
      Dim l_ReportBAL As BusinessLayer.CLS_ReportBAL
      Dim l_NotNullName As Boolean
      Try
        l_ComplementaryTemplateControlInfo = ComplementaryControlInfo

        ' Ids of 0 or below are treated as having no source, so no lookup object is created for
        ' them.
        l_NotNullName = l_ComplementaryTemplateControlInfo.SourceId > 0
        If (l_NotNullName = True) Then
          ' Controls whose type is anything other than None get an empty name here even when they
          ' have a valid source.
          If (l_ComplementaryTemplateControlInfo.ControlType = EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eTemplateComplementaryControlTypes.None) Then
            Select Case l_ComplementaryTemplateControlInfo.SourceType

              Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.Book

                ' Each lookup creates a new business object for this call only; none is cached
                ' between calls.
                l_ComplementaryTemplateControlBAL = New CLS_Book
                l_Return_Value = l_ComplementaryTemplateControlBAL.GetBookName(l_ComplementaryTemplateControlInfo.SourceId)

              Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.View
                ' The view is loaded by passing the id to its constructor, and its Description is
                ' used as the name, unlike books and reports, which are asked by a method call.
                l_ComplementaryTemplateControlView = New CLS_View(l_ComplementaryTemplateControlInfo.SourceId)
                l_Return_Value = l_ComplementaryTemplateControlView.Description


              Case EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo.eControlSourceTypes.Report
                l_ReportBAL = New CLS_ReportBAL
                l_Return_Value = l_ReportBAL.GetReportName(l_ComplementaryTemplateControlInfo.SourceId)

            End Select
          End If
        End If
        ' Only the local reference is cleared; the caller's object is not affected.
        l_ComplementaryTemplateControlInfo = Nothing
      Catch ex As Exception
        ' The failure is logged and rethrown, so the caller never receives a half-resolved empty
        ' name after an error.
        Console.WriteLine("Error : " & ex.Message)
        Throw ex
      End Try
      Return l_Return_Value
    End Function

    ''' <summary>
    ''' The passed object serves as the search criteria; which of its properties are matched is
    ''' decided by the data layer.
    ''' </summary>
    Public Function FindBy(Control As EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo)
      Return m_ComplementaryTemplateControlDAL.FindBy(Control)
    End Function

    Public ReadOnly Property Version() As String Implements IInternalBook.Version
      Get
        Return "V4.1.1.0"
      End Get
    End Property

    Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
      Get
        ' Returns this class's own constant, which has the same name and value as the one in the
        ' report book.
        Return m_FixedTableName
      End Get
    End Property


    ''' <summary>
    ''' Fourteen fields are built. The first twelve are in the EnumeratedField section at X 5, with
    ''' Y rising by 20 from 5 to 225 and TabIndex by 4 from 0 to 40, then 45 for the twelfth. The
    ''' last two are in the Detail section at position 0,0 with TabIndex 0 and 4. The order of
    ''' adding is the order callers receive.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection   Implements IInternalBook.GetTemplateFieldStruct
      Dim l_TemplateStruct As CLS_Template_Fields
      Try
        ' Despite its prefix, this is a local variable, and a new collection is built on each
        ' call.
        Dim m_TemplateFieldStruct As New CLS_Template_Field_Collection
        '
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 5
          .Description = "Name"
          .FieldName = "Name"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 0
          '
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 25
          .Description = "Control Type"
          .FieldName = "Template_Complementary_Control_Type_Id"
          ' Control Type is stored as a Number with an empty Letter, while the other header fields
          ' around it are Varchar.
          .FieldType = TemplateFieldType.Number
          .isMandatory = True
          .Length = 50
          .Letter = ""
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 4
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 45
          .Description = "Source Type"
          .FieldName = "Template_Complementary_Control_Source_Type_Id"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          ' Source Type carries the Letter "Version", like the version field in the report book;
          ' it is kept as given.
          .Letter = "Version"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 8
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 65
          .Description = "Source Name"
          .FieldName = "Source_Name"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 12
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 85
          .Description = "Source Id"
          .FieldName = "Source_Id"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 16
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 105
          .Description = "Complementary Control"
          .FieldName = "Complementary_Control"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 20
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 125
          .Description = "New Control"
          .FieldName = "New_Control"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 24
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 145
          .Description = "Complementary Control Type"
          .FieldName = "Template_Control_Type"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 28
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 165
          .Description = "Complementary Group"
          .FieldName = "Complementary_Group"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 32
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 185
          .Description = "IO Direction"
          .FieldName = "IO_Direction"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = True
          .Length = 50
          .Letter = "t"
          .Read_Only = True
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 36
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 205
          .Description = "Template Properties"
          .FieldName = "Template_Properties"
          .FieldType = TemplateFieldType.Number
          ' Template Properties and Control Properties are the only optional, editable fields in
          ' this list; every other field is mandatory and read-only.
          .isMandatory = False
          ' This field's Length of 1000 is larger than any other field's, even though its type is
          ' Number.
          .Length = 1000
          .Letter = ""
          .Read_Only = False
          .SectionType = TemplateSectionType.EnumeratedField
          .TabIndex = 40
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 5
          .Coord_Y = 225
          .Description = "Control Properties"
          .FieldName = "Control_Properties"
          .FieldType = TemplateFieldType.Varchar
          .isMandatory = False
          .Length = 100
          .Letter = "100 $"
          .Read_Only = False
          .SectionType = TemplateSectionType.EnumeratedField
          ' TabIndex jumps to 45 rather than the 44 the step of 4 would give; it still comes after
          ' 40, so the tab order stays the same.
          .TabIndex = 45
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          ' Detail-section fields are left at position 0,0, so only section and TabIndex tell them
          ' apart from each other.
          .Coord_X = 0
          .Coord_Y = 0
          .Description = "Control Relation Type Id"
          .FieldName = "Template_Complementary_Control_Relation_Type_Id"
          .FieldType = TemplateFieldType.Number
          .isMandatory = True
          .Length = 50
          .Letter = ""
          .Read_Only = True
          .SectionType = TemplateSectionType.Detail
          ' TabIndex starts again at 0 in the Detail section, so tab numbering is counted per
          ' section rather than across the whole list.
          .TabIndex = 0
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        '
        l_TemplateStruct = New CLS_Template_Fields()
        With l_TemplateStruct
          .Coord_X = 0
          .Coord_Y = 0
          .Description = "Relation_Type"
          .FieldName = "Relation_Type"
          .FieldType = TemplateFieldType.Number
          .isMandatory = True
          .Length = 50
          .Letter = ""
          .Read_Only = True
          .SectionType = TemplateSectionType.Detail
          .TabIndex = 4
        End With
        m_TemplateFieldStruct.Add(l_TemplateStruct)
        ' The returned collection holds twelve header fields followed by two detail fields, in the
        ' order they were added above.
        Return m_TemplateFieldStruct
      Catch ex As Exception
        ' As in the report book, the error is logged and rethrown, so callers get either the full
        ' list or an exception.
        Console.WriteLine("Error GetTemplateFieldStruct: " & ex.Message)
        Throw ex
      End Try
    End Function


  End Class


End Namespace
