' Builds a three-field, one-column form template. GetTemplateFieldStruct returns a new
' CLS_Template_Field_Collection of CLS_Template_Fields entries. getBookName and BookName return
' p.a(1344464120) for shared and instance callers. Each call creates its list anew and keeps no
' state between calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace eBook.BusinessLayer
Public Class CLS_RH_Campos_Expertise : Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_Expertise_Sist"
    Public Shared Function getBookName() As String
        getBookName = p.a(1344464120)
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return p.a(1344464120)
        End Get
    End Property
    ''' <summary>
    ''' Fields sit at X 5, with Y = 5 + 20 × n and TabIndex = 4 × n, so the third field (n = 2)
    ''' lands at Y 45 with tab 8.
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
                .Description = p.a(1344464064)
                .FieldName = p.a(1344464044)
                .FieldType = p.a(1344423740)
                ' Only the first field is mandatory.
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

            Return tmpList
        Catch ex As Exception
            ' Writes the p.a result and the exception message to the console, then rethrows, so no
            ' list reaches the caller.
            Console.WriteLine(p.a(1344464049) & ex.Message)
            Throw ex
        End Try
    End Function
End Class
End Namespace
