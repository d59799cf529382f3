' Builds a five-field, one-column form template. GetTemplateFieldStruct fills a new
' CLS_Template_Field_Collection with CLS_Template_Fields entries in tab order and returns it.
' getBookName and BookName both return p.a(1344463992). All five fields pass the same FieldType
' argument, so they differ only in position, texts, length and mandatory flag. No state outlives a
' call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace eBook.BusinessLayer
Public Class CLS_RH_Ctrl01 : Inherits CLS_InternalBook
    ''' <summary>
    ''' getBookName and BookName do not read this constant; both take their value from p.a.
    ''' </summary>
    Public Const m_BookName As String = "RH_Ctrl01"
    Public Shared Function getBookName() As String
        getBookName = p.a(1344463992)
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return p.a(1344463992)
        End Get
    End Property
    ''' <summary>
    ''' Each field is placed 20 units below the previous one, with TabIndex 4 higher. The fifth
    ''' field (n = 4) is at Y = 5 + 4 × 20 = 85 with tab 16.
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
                .Description = p.a(1344463944)
                .FieldName = p.a(1344463965)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
                tmpList.Add(FieldProperties)
                '------------------------
            End With

            '------------------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                '------------------------
                .Coord_X = 5
                .Coord_Y = 25
                .Description = p.a(1344463904)
                .FieldName = p.a(1344463924)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
                tmpList.Add(FieldProperties)
                '------------------------
            End With
            '------------------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                '------------------------
                .Coord_X = 5
                .Coord_Y = 45
                .Description = p.a(1344463898)
                .FieldName = p.a(1344427025)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                ' Length rises from 50 for the first two fields to 250 for the last three.
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                tmpList.Add(FieldProperties)
                '------------------------
            End With
            ' A fresh instance is created for each field, so no property value leaks from the
            ' previous entry.
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 65
                .Description = p.a(1344464362)
                .FieldName = p.a(1344464368)
                .FieldType = p.a(1344424361)
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                tmpList.Add(FieldProperties)
                '------------------------
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 85
                .Description = p.a(1344464324)
                .FieldName = p.a(1344464291)
                .FieldType = p.a(1344424361)
                ' The fifth field is the only optional one; the first four are mandatory.
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                tmpList.Add(FieldProperties)
                '------------------------
            End With

            Return tmpList
        Catch ex As Exception
            ' Writes the p.a result and the message to the console and rethrows the same exception
            ' object, so the caller never gets a partial list.
            Console.WriteLine(p.a(1344464311) & ex.Message)
            Throw ex
        End Try
    End Function
End Class
End Namespace
