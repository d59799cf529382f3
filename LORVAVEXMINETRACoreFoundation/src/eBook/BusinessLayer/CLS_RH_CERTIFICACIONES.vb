' Builds a form template of thirteen fields in two columns. GetTemplateFieldStruct creates a new
' CLS_Template_Field_Collection, adds one CLS_Template_Fields per field in rising tab order and
' returns the list. The shared getBookName and the instance BookName both return p.a(1344465523).
' Ten fields fill the left column and three fill the right one. TabIndex runs 0 to 36 on the left
' and keeps rising from 40 to 48 on the right. Each call makes a new list, so a caller may change
' it without affecting later calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Namespace eBook.BusinessLayer
Public Class CLS_RH_CERTIFICACIONES : Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_Cert_Sist"
    Public Shared Function getBookName() As String
        getBookName = p.a(1344465523)
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return p.a(1344465523)
        End Get
    End Property
    ''' <summary>
    ''' In the left column each field sits at X 5, with Y = 5 + 20 × n and TabIndex = 4 × n for the
    ''' n-th field counted from 0, so the tenth field (n = 9) lands at Y 185 with tab 36. The right
    ''' column moves to X 305, restarts Y at 5 and continues the tab sequence at 40.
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
                .Description = p.a(1344466415)
                .FieldName = p.a(1344466416)
                .FieldType = p.a(1344423740)
                ' The mandatory fields in this list are the first three and the eighth (Y 145);
                ' all the others accept empty input.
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
                .Description = p.a(1344465478)
                .FieldName = p.a(1344465361)
                .FieldType = p.a(1344423740)
                .isMandatory = True
                .Length = 50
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
                .Description = p.a(1344465452)
                .FieldName = p.a(1344465458)
                .FieldType = p.a(1344423740)
                .isMandatory = True
                ' This field has Length 250, while the two fields before it have 50, although all
                ' three pass the same FieldType argument. Length is therefore set per field and
                ' does not follow from the type.
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
                tmpList.Add(FieldProperties)
            End With
            '----------02--------------
            '-------------------------------------------------------------
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 65
                .Description = p.a(1344465421)
                .FieldName = p.a(1344465424)
                ' The fourth and fifth fields are the only ones in this list that pass argument
                ' 1344424032 for FieldType.
                .FieldType = p.a(1344424032)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
                tmpList.Add(FieldProperties)
            End With
            ' The variable is reused, but each field gets a fresh instance, so the previous
            ' field's settings, such as its Letter, do not carry over.
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 85
                .Description = p.a(1344466296)
                .FieldName = p.a(1344466254)
                .FieldType = p.a(1344424032)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 105
                .Description = p.a(1344465894)
                .FieldName = p.a(1344465869)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 125
                .Description = p.a(1344465872)
                .FieldName = p.a(1344465872)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 145
                .Description = p.a(1344465313)
                .FieldName = p.a(1344465291)
                .FieldType = p.a(1344423740)
                ' This eighth field is mandatory although the four fields above it are optional;
                ' fields are not grouped by mandatory flag.
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 28
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 165
                .Description = p.a(1344465825)
                .FieldName = p.a(1344465803)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 32
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 5
                .Coord_Y = 185
                .Description = p.a(1344465817)
                .FieldName = p.a(1344465817)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 36
                tmpList.Add(FieldProperties)
            End With

            ' This is the first field of the right column. X jumps from 5 to 305 and Y restarts at
            ' 5, while TabIndex continues at 40 after the left column's last value of 36.
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 305
                .Coord_Y = 5
                .Description = p.a(1344465762)
                .FieldName = p.a(1344465762)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Length = 250
                ' Only the two fields whose FieldType uses p.a(1344421894) set Letter from a p.a
                ' call; every other field in this list keeps String.Empty.
                .Letter = p.a(1344421907)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 40
                tmpList.Add(FieldProperties)
            End With
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 305
                .Coord_Y = 25
                .Description = p.a(1344465788)
                .FieldName = p.a(1344465731)
                .FieldType = p.a(1344421894)
                .isMandatory = False
                .Length = 50
                .Letter = p.a(1344422762)
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 44
                tmpList.Add(FieldProperties)
            End With
            ' This last field has Y 45 and TabIndex 48, the highest tab value in the list. A
            ' further field in the right column would take Y 65 and TabIndex 52.
            FieldProperties = New CLS_Template_Fields
            With FieldProperties
                .Coord_X = 305
                .Coord_Y = 45
                .Description = p.a(1344465746)
                .FieldName = p.a(1344465702)
                .FieldType = p.a(1344424361)
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 48
                tmpList.Add(FieldProperties)
            End With

            Return tmpList
        Catch ex As Exception
            ' Writes the p.a result followed by the exception message to the console, then
            ' rethrows the same exception object, so the caller never receives a partly built
            ' list.
            Console.WriteLine(p.a(1344465718) & ex.Message)
            Throw ex
        End Try
    End Function
End Class
End Namespace
