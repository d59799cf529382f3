' Defines the internal book "IND_META_ANUAL", whose template is six header fields built in code by
' the shared GetTemplateFieldStruct. The fields are laid out in two columns: description, unit
' description, commitment and goal on the left, and year and a validity flag on the right. The
' book name is held in one constant that both the shared getBookName and the BookName override
' return. Every call to GetTemplateFieldStruct builds a new collection, and any error is written
' to the console and then rethrown.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace eBook.BusinessLayer
    Public Class CLS_IND_META_ANUAL
        Inherits CLS_InternalBook
        ''' <summary>
        ''' This name identifies the stored book. If it reaches VerifyBookStruct and no book with
        ''' this name exists yet, a new template, book record and tables are created.
        ''' </summary>
        Public Const m_BookName As String = "IND_META_ANUAL"
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
        ''' <summary>
        ''' The left column sits at X=5 with Y at 25, 45, 65 and 85 and TabIndex at 4, 8, 12 and 16.
        ''' The right column sits at X=305 with Y at 45 and 65 and TabIndex at 32 and 36, so tab
        ''' order runs down the left column before it moves right.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                ' There is no key field at Y=5 / TabIndex 0. The first field starts at the
                ' position and tab index that IND_DESC also uses in the IND_METASEM template.
                Dim F As New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Descripción"
                    .FieldName = "IND_DESC"
                    .FieldType = GetType(System.String).ToString
                    ' Description, unit description and commitment are mandatory. Meta, Año and
                    ' válido are optional.
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 4
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Desc_MU_Indice"
                    .FieldName = "IND_MU_DESC"
                    .FieldType = GetType(System.String).ToString
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 8
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Compromiso"
                    .FieldName = "COMPROMISO"
                    .FieldType = GetType(System.Decimal).ToString
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 12
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "Meta"
                    .FieldName = "META"
                    ' META and COMPROMISO are both stored as System.Decimal, so their FieldType
                    ' text is "System.Decimal".
                    .FieldType = GetType(System.Decimal).ToString
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 16
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    ' This starts the second column. Its Y values line up with the unit
                    ' description and commitment rows on the left.
                    .Coord_X = 305
                    .Coord_Y = 45
                    .Description = "Año"
                    .FieldName = "Año"
                    .FieldType = GetType(System.Int32).ToString
                    .isMandatory = False
                    .Length = 50
                    .Letter = CLS_Template_Fields.eLetters.Undefined
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 32
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 305
                    .Coord_Y = 65
                    .Description = "válido"
                    .FieldName = "válido"
                    .FieldType = GetType(System.Int32).ToString
                    .isMandatory = False
                    .Length = 50
                    ' FieldType is Int32 here, but Letter is set to String_Numbers, while Año uses
                    ' Undefined.
                    .Letter = CLS_Template_Fields.eLetters.String_Numbers
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 36
                End With
                Fields.Add(F)

                ' The collection is returned in the order the fields were added, which matches the
                ' TabIndex order.
                Return Fields
            Catch ex As Exception
                Console.WriteLine("CLS_IND_META_ANUAL " + ex.Message)
                Throw ex
            End Try
        End Function
    End Class
End Namespace
