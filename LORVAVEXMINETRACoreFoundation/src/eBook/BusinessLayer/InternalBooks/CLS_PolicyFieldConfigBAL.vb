' Describes a fixed internal book of policy field configuration to code that works through
' IInternalBook. Four read-only properties return literal identity values, and
' GetTemplateFieldStruct builds the book's field layout. The layout is a
' CLS_Template_Field_Collection of ten CLS_Template_Fields entries stacked in one column, each
' read-only and in section "E". A new collection is built on every call. No state is kept between
' calls, so the properties and the template can be read in any order.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The class derives from CLS_InternalBook and fills in the IInternalBook members, each with a
    ''' fixed value.
    ''' </summary>
    Public Class CLS_PolicyFieldConfigBAL
        Inherits CLS_InternalBook
        Implements IInternalBook


        ''' <summary>
        ''' Public constant set to True. FixedHeaderTable below returns its own literal True rather
        ''' than reading this constant, so changing one does not change the other.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#Region "IInternalBook"

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "PolicyFieldConfig"
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Configuracion Policy Fields"
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                ' Version is a plain string literal, not read from the assembly, so it stays the
                ' same whatever the build version is.
                Return "4.0.71.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Builds the list in a fixed order. Every entry sits at X 5, with Y rising by 20 from 5 to
        ''' 185 and TabIndex rising by 4 from 0 to 36. The tenth entry, FieldPrefix, lands at Y 5 +
        ''' 9 × 20 = 185 with TabIndex 9 × 4 = 36. A field inserted in the middle needs the later Y
        ''' and TabIndex values shifted to keep the column and the tab order consistent.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Try
                Dim objTemplates As New CLS_Template_Field_Collection
                ' The first entry uses the instance declared here. Every later entry gets its own
                ' New instance before its With block, so each collection item is a distinct
                ' object.
                Dim CurrentField As New CLS_Template_Fields
                'Nombre
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Nombre"
                    .FieldName = "Nombre"
                    .FieldType = "Cadena de Caracteres"
                    .isMandatory = True
                    .Length = 50
                    ' Letter stays empty for this entry. For others it carries a literal such as
                    ' "en-us", "BPM", "3" or "PLC".
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                objTemplates.Add(CurrentField)

                'BaseCulture
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "BaseCulture"
                    .FieldName = "BaseCulture"
                    .FieldType = "Cadena de Caracteres"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "en-us"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                objTemplates.Add(CurrentField)

                'BaseCultureForFields
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "BaseCultureForFields"
                    .FieldName = "BaseCultureForFields"
                    .FieldType = "Cadena de Caracteres"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "en-us"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                objTemplates.Add(CurrentField)

                'LeftCaption
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "LeftCaption"
                    .FieldName = "LeftCaption"
                    .FieldType = "Cadena de Caracteres"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "BPM"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                objTemplates.Add(CurrentField)

                'TopCaption
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "TopCaption"
                    .FieldName = "TopCaption"
                    ' From TopCaption through ItemsMargin the type is "Numérico Decimal", and
                    ' TopCaption's Letter "3" is numeric text to match.
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "3"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                objTemplates.Add(CurrentField)

                'ItemsVerticalAlignment
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "ItemsVerticalAlignment"
                    .FieldName = "ItemsVerticalAlignment"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                objTemplates.Add(CurrentField)

                'ItemsHorizontalAlignment
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "ItemsHorizontalAlignment"
                    .FieldName = "ItemsHorizontalAlignment"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                objTemplates.Add(CurrentField)

                'ItemsPadding
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "ItemsPadding"
                    .FieldName = "ItemsPadding"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                objTemplates.Add(CurrentField)

                'ItemsMargin
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = "ItemsMargin"
                    .FieldName = "ItemsMargin"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 32
                End With
                objTemplates.Add(CurrentField)
                'FieldPrefix
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "FieldPrefix"
                    .FieldName = "FieldPrefix"
                    .FieldType = "Cadena de Caracteres"
                    ' FieldPrefix is the only entry with isMandatory False; the other nine are
                    ' mandatory.
                    .isMandatory = False
                    .Length = 50
                    .Letter = "PLC"
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 36
                End With
                objTemplates.Add(CurrentField)

                ' Assigning to the function name sets the value returned at End Function. It is
                ' reached only when every Add succeeds.
                GetTemplateFieldStruct = objTemplates
            Catch ex As Exception
                ' On any failure the message is written to the console and the exception is
                ' rethrown, so the caller never receives a partial collection.
                Console.WriteLine("[CLS_Terceros::GetTemplateFieldStruct]-Error: " & ex.Message)
                Throw ex
            End Try
        End Function

#End Region

    End Class
End Namespace
