' Describes a one-column form template of four fields. The shared GetTemplateFieldStruct creates a
' new CLS_Template_Field_Collection, fills one CLS_Template_Fields per field with position, texts,
' type, length, mandatory flag and tab order, and returns the list. The shared getBookName and the
' instance BookName both return p.a(1344465655), so callers with or without an instance pass the
' same argument. Nothing is kept between calls, because each call builds its list from scratch.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace eBook.BusinessLayer
Public Class CLS_RH_CAT_SECCIONES : Inherits CLS_InternalBook
    ''' <summary>
    ''' Changing this constant does not affect getBookName or BookName, because both return a p.a
    ''' result and neither reads it.
    ''' </summary>
    Public Const m_BookName As String = "RH_CatSecc_Sist"
    Public Shared Function getBookName() As String
        getBookName = p.a(1344465655)
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return p.a(1344465655)
        End Get
    End Property
    ''' <summary>
    ''' Every field sits at X 5. Y grows by 20 per field (5, 25, 45, 65) and TabIndex grows by 4 (0,
    ''' 4, 8, 12), so the fourth field is at Y = 5 + 3 × 20 = 65 with tab 12. A field added after it
    ''' would follow at Y 85 with tab 16.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim tmpList As CLS_Template_Field_Collection = Nothing
        Try
            tmpList = New CLS_Template_Field_Collection
            '------------------------
            Dim FieldProperties As New CLS_Template_Fields
            With FieldProperties
                '------------------------
                .Coord_X = 5
                .Coord_Y = 5
                .Description = p.a(1344465625)
                .FieldName = p.a(1344465581)
                .FieldType = p.a(1344423740)
                ' Only this first field is mandatory; the other three accept an empty value.
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                tmpList.Add(FieldProperties)
                '------------------------
            End With
            '----------01--------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 25
                .Description = p.a(1344465083)
                .FieldName = p.a(1344465038)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                tmpList.Add(FieldProperties)
            End With
            '----------01--------------
            '-------------------------------------------------------------
            '----------02--------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 45
                .Description = p.a(1344428044)
                .FieldName = p.a(1344428044)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                tmpList.Add(FieldProperties)
            End With
            '----------02--------------
            '-------------------------------------------------------------
            '-------------------------------------------------------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 65
                .Description = p.a(1344465597)
                .FieldName = p.a(1344465597)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                tmpList.Add(FieldProperties)
            End With
            '----------02--------------
            Return tmpList
        Catch ex As Exception
            ' The p.a result is used as the format string for the exception message. The same
            ' exception object is then rethrown, so the caller never receives a partly built list.
            Console.WriteLine(String.Format(p.a(1344465544), ex.Message))
            Throw ex
        End Try
    End Function
End Class
End Namespace
