' Defines five book types derived from CLS_InternalBook. They differ only in a fixed book name and
' in the list of general fields that the shared GetTemplateFieldStruct returns. Each class exposes
' its name twice: the shared getBookName for callers that have no instance, and the overridden
' BookName property for code that holds a CLS_InternalBook reference. Both read the same public
' constant, so they always agree. GetTemplateFieldStruct builds a new
' CLS_Template_Field_Collection on every call, filling one CLS_Template_Fields per field and
' adding them in increasing TabIndex order. Every field uses section type "E" and none is
' read-only; no class keeps state between calls.
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Common
Namespace eBook.BusinessLayer

    ''' <summary>
    ''' This class define all field for each book without using section and subsection, 
    ''' just general fields
    ''' </summary>
    ''' 18-06-2007
    Public Class CLS_IND_AN_PROF
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Book identifier read by both getBookName and BookName. As a public constant it can also
        ''' be read as CLS_IND_AN_PROF.m_BookName without an instance. Its value is compiled into
        ''' callers that use it, so after a change those callers must be rebuilt to see the new
        ''' name.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_PROF"

        ''' <summary>
        ''' Shared accessor for the constant, for code that needs the book name before, or without,
        ''' creating an instance.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

        ''' <summary>
        ''' Override of the base-class name, so code that works through a CLS_InternalBook reference
        ''' gets "IND_AN_PROF" from an instance of this class.
        ''' </summary>
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Return the template structure for this Book.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' The Try only reports a failure on the console and rethrows it, so callers still
            ' receive the exception; no error is swallowed and no partial collection is returned.
            Try

                ' A new collection is created on each call, so a caller may change the returned
                ' collection without affecting what later calls return.
                Dim result As New CLS_Template_Field_Collection
                Dim template_field As New CLS_Template_Fields

                'field1
                With template_field
                    ' The layout has two columns. Fields 1 to 4 sit at Coord_X 5 and fields 5 to 8
                    ' at Coord_X 305, 300 units to the right. In each column Coord_Y steps by 20,
                    ' giving 5, 25, 45 and 65.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del sitio"
                    .FieldName = "raz_soc"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' TabIndex rises by 4 per field, from 0 here to 28 on the eighth. Focus
                    ' therefore moves down the left column (0, 4, 8, 12) and then down the right
                    ' (16, 20, 24, 28). The three unused values between neighbours allow a field
                    ' to be slotted in without renumbering.
                    .TabIndex = 0
                End With
                result.Add(template_field)

                'field2
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Link al sitio"
                    .FieldName = "link_sitio"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                result.Add(template_field)

                'field3
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Introducción"
                    .FieldName = "introd"
                    ' introd and objetivo are the only CoreType_12 fields in this book and the
                    ' only ones with Length 250; the other six use 50.
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With
                result.Add(template_field)

                'field4
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Objetivo"
                    .FieldName = "objetivo"
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With
                result.Add(template_field)

                'field5
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Comentario estructura"
                    .FieldName = "com_estr"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    ' The four right-hand fields are the only optional ones in this book and the
                    ' only ones given a NORMALetter value, Letter0 to Letter3 in the order they
                    ' are added. The four mandatory left-hand fields keep Letter as String.Empty.
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter0
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                result.Add(template_field)

                'field6
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Comentario dominio"
                    .FieldName = "com_dom"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter1
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                result.Add(template_field)

                'field7
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Comentario estatus"
                    .FieldName = "com_est"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter2
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                End With
                result.Add(template_field)

                'field8
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "Comentario búsq. fechas"
                    .FieldName = "com_b_f"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter3
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                End With
                result.Add(template_field)

                ' Eight fields are returned, ordered as their TabIndex values 0 to 28.
                Return result
            Catch ex As Exception
                Console.WriteLine("An error was ocurred getting the Template Fields Struct. " & ex.Message)
                Throw ex
            End Try

        End Function
    End Class
    ''' <summary>
    ''' This class define all field for each book without using section and subsection, 
    ''' just general fields
    ''' </summary>
    ''' 18-06-2007
    Public Class CLS_IND_AN_TOTAL
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Only this constant distinguishes the class from CLS_IND_AN_PROF. The template below
        ''' builds the same eight fields with the same names, positions, types, lengths, letters and
        ''' tab indexes. A layout change made to one of the two books therefore has to be repeated
        ''' here if they are to stay alike.
        ''' </summary>
        Public Const m_BookName As String = "IND_AN_TOTAL"

        ''' <summary>
        ''' Shared accessor returning "IND_AN_TOTAL" without an instance.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

        ''' <summary>
        ''' Returns the same constant through the base-class property, so shared and instance access
        ''' agree.
        ''' </summary>
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Return the template structure for this Book.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Failures are written to the console and rethrown, as in the other books.
            Try

                ' Each call starts from an empty collection, so fields never accumulate across
                ' calls.
                Dim result As New CLS_Template_Field_Collection
                Dim template_field As New CLS_Template_Fields

                'field1
                With template_field
                    ' Left column at Coord_X 5, rows 20 apart from Coord_Y 5, as in
                    ' CLS_IND_AN_PROF.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del sitio"
                    .FieldName = "raz_soc"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                result.Add(template_field)

                'field2
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Link al sitio"
                    .FieldName = "link_sitio"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                result.Add(template_field)

                'field3
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Introducción"
                    .FieldName = "introd"
                    ' CoreType_12 with Length 250 again marks the two longer text fields, introd
                    ' and objetivo.
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With
                result.Add(template_field)

                'field4
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Objetivo"
                    .FieldName = "objetivo"
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With
                result.Add(template_field)

                'field5
                template_field = New CLS_Template_Fields
                With template_field
                    ' The right column starts here at Coord_X 305 and reuses the row heights 5,
                    ' 25, 45 and 65 of the left column.
                    .Coord_X = 305
                    .Coord_Y = 5
                    .Description = "Comentario estructura"
                    .FieldName = "com_estr"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    ' From here on the fields are optional and each receives its own letter,
                    ' Letter0 for com_estr through Letter3 for com_b_f.
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter0
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                result.Add(template_field)


                'field6
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 25
                    .Description = "Comentario dominio"
                    .FieldName = "com_dom"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter1
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                End With
                result.Add(template_field)

                'field7
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Comentario estatus"
                    .FieldName = "com_est"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter2
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                End With
                result.Add(template_field)

                'field8
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "Comentario búsq. fechas"
                    .FieldName = "com_b_f"
                    .FieldType = NORMAFieldTypes.CoreType_1
                    .isMandatory = False
                    .Length = 50
                    .Letter = NORMALetter.Letter3
                    .Read_Only = False
                    .SectionType = "E"
                    ' Highest tab index of this book: 28 = 7 fields before it × 4.
                    .TabIndex = 28
                End With
                result.Add(template_field)

                ' Eight fields are returned, matching CLS_IND_AN_PROF one for one.
                Return result
            Catch ex As Exception
                Console.WriteLine("An error was ocurred getting the Template Fields Struct. " & ex.Message)
                Throw ex
            End Try

        End Function
    End Class
    ''' <summary>
    ''' This class define all field for each book without using section and subsection, 
    ''' just general fields
    ''' </summary>
    ''' 18-06-2007
    Public Class CLS_IND_CONF_HIST01
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Identifier of the first single-column book; its template has five fields and none of the
        ''' optional comment fields.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST01"

        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

        ''' <summary>
        ''' Returns "IND_CONF_HIST01" to code holding a base-class reference.
        ''' </summary>
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Return the template structure for this Book.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try

                ' New collection per call; an exception in any step is logged and rethrown by the
                ' Catch below.
                Dim result As New CLS_Template_Field_Collection
                Dim template_field As New CLS_Template_Fields

                'field1
                With template_field
                    ' All five fields share Coord_X 5, so they form one column, Coord_Y running 5,
                    ' 25, 45, 65, 85 and TabIndex 0, 4, 8, 12, 16.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del sitio"
                    .FieldName = "raz_soc"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                result.Add(template_field)

                'field2
                template_field = New CLS_Template_Fields
                ' New instance before filling, so no value from raz_soc is kept.
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre del sitio y %"
                    ' raz_soc_por is the only field that sets this book apart from
                    ' CLS_IND_CONF_HIST02, which puts raz_soc_num in the same slot.
                    .FieldName = "raz_soc_por"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                result.Add(template_field)

                'field3
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Comentario período 1"
                    .FieldName = "com_t1"
                    ' com_t1 is the only CoreType_12 field here and the only one with Length 250;
                    ' the other four are CoreType_10 with Length 50.
                    .FieldType = NORMAFieldTypes.CoreType_12
                    ' Every field of this book is mandatory and each leaves Letter as
                    ' String.Empty, unlike the optional lettered fields of the two-column books.
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With
                result.Add(template_field)

                'field4
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Dias año actual."
                    .FieldName = "num_dias_an"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With
                result.Add(template_field)

                'field5
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    ' Lowest row of the column: 85 = 5 + 4 × 20.
                    .Coord_Y = 85
                    .Description = "Meses init. consulta actual."
                    .FieldName = "num_mes_ini_an"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                result.Add(template_field)

                ' Five fields are returned in tab order 0 to 16.
                Return result
            Catch ex As Exception
                Console.WriteLine("An error was ocurred getting the Template Fields Struct. " & ex.Message)
                Throw ex
            End Try

        End Function
    End Class
    ''' <summary>
    ''' This class define all field for each book without using section and subsection, 
    ''' just general fields
    ''' </summary>
    ''' 18-06-2007
    Public Class CLS_IND_CONF_HIST02
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Identifier of the second single-column book, whose template mirrors CLS_IND_CONF_HIST01
        ''' except for the second field.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST02"

        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

        ''' <summary>
        ''' Base-class view of the same constant.
        ''' </summary>
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Return the template structure for this Book.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try

                ' Built fresh on each call; a failure is reported on the console and rethrown.
                Dim result As New CLS_Template_Field_Collection
                Dim template_field As New CLS_Template_Fields

                'field1
                With template_field
                    ' Same single column as CLS_IND_CONF_HIST01: Coord_X 5, rows 20 apart from
                    ' Coord_Y 5.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre del sitio"
                    .FieldName = "raz_soc"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                End With
                result.Add(template_field)

                'field2
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 25
                    ' This slot holds raz_soc_num where CLS_IND_CONF_HIST01 has raz_soc_por.
                    ' Position, type, length and tab index 4 are the same in both.
                    .Description = "Nombre del sitio y N°"
                    .FieldName = "raz_soc_num"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 4
                End With
                result.Add(template_field)

                'field3
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Comentario período 1"
                    .FieldName = "com_t1"
                    ' com_t1 keeps CoreType_12 and Length 250, as in CLS_IND_CONF_HIST01.
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With
                result.Add(template_field)

                'field4
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Dias año actual."
                    ' num_dias_an and num_mes_ini_an are mandatory CoreType_10 fields of Length
                    ' 50, identical to those of CLS_IND_CONF_HIST01.
                    .FieldName = "num_dias_an"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With
                result.Add(template_field)

                'field5
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Meses init. consulta actual."
                    .FieldName = "num_mes_ini_an"
                    .FieldType = NORMAFieldTypes.CoreType_10
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                result.Add(template_field)

                ' Returns five fields, tab indexes 0 to 16.
                Return result
            Catch ex As Exception
                Console.WriteLine("An error was ocurred getting the Template Fields Struct. " & ex.Message)
                Throw ex
            End Try

        End Function
    End Class
    ''' <summary>
    ''' This class define all field for each book without using section and subsection, 
    ''' just general fields
    ''' </summary>
    ''' 18-06-2007
    Public Class CLS_IND_CONF_HIST3
        Inherits CLS_InternalBook

        ''' <summary>
        ''' Identifier of a book that has no raz_soc field; its four fields are all long text.
        ''' </summary>
        Public Const m_BookName As String = "IND_CONF_HIST3"

        Public Shared Function getBookName() As String
            Return m_BookName
        End Function

        ''' <summary>
        ''' Returns "IND_CONF_HIST3" through the base-class property.
        ''' </summary>
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>
        ''' Return the template structure for this Book.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try

                ' New collection per call; errors follow the same log-and-rethrow path as the
                ' other books.
                Dim result As New CLS_Template_Field_Collection
                Dim template_field As New CLS_Template_Fields

                'field1
                With template_field
                    ' The column starts at Coord_Y 45 with TabIndex 8, the same position and index
                    ' introd has in the two-column books, so the rows at 5 and 25 stay empty.
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Introducción"
                    .FieldName = "introd"
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                End With
                result.Add(template_field)

                'field3
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Objetivo"
                    .FieldName = "objetivo"
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                End With
                result.Add(template_field)

                'field4
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Comentario estatus"
                    .FieldName = "com_est"
                    ' Here com_est and com_b_f are CoreType_12, mandatory, of Length 250 and
                    ' without a letter. In CLS_IND_AN_PROF and CLS_IND_AN_TOTAL the same names are
                    ' optional CoreType_1 fields of Length 50 that carry Letter2 and Letter3.
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                End With
                result.Add(template_field)

                'field5
                template_field = New CLS_Template_Fields
                With template_field
                    .Coord_X = 5
                    ' Lowest row of this book: 105 = 45 + 3 × 20.
                    .Coord_Y = 105
                    .Description = "Comentario búsq. fechas"
                    .FieldName = "com_b_f"
                    .FieldType = NORMAFieldTypes.CoreType_12
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' This TabIndex is 18, two above the previous field's 16, where every earlier
                    ' step in the file is 4. The order is still increasing, so focus still reaches
                    ' this field last.
                    .TabIndex = 18
                End With
                result.Add(template_field)

                ' Four fields are returned in the order introd, objetivo, com_est, com_b_f.
                Return result
            Catch ex As Exception
                Console.WriteLine("An error was ocurred getting the Template Fields Struct. " & ex.Message)
                ' The exception reaches the caller after its message is printed, so a failed build
                ' never yields an empty or partial template.
                Throw ex
            End Try

        End Function
    End Class
End Namespace
