' Defines the internal book "IND_METASEM" and the fixed template of four header fields that
' describes its data. The shared GetTemplateFieldStruct builds that template in code and returns a
' new collection on every call. The name constant serves both the shared getBookName and the
' instance BookName override, so both always report the same name. The template holds a key, a
' description, a decimal commitment value and an optional integer faculty key, all in the header
' section.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace eBook.BusinessLayer
    Public Class CLS_IND_METASEM
        Inherits CLS_InternalBook
        ''' <summary>
        ''' This is the lookup key for the book. When this name is passed to VerifyBookStruct and no
        ''' book with that name is stored yet, a new template, book record and tables are created.
        ''' </summary>
        Public Const m_BookName As String = "IND_METASEM"
        Public Shared Function getBookName() As String
            Return m_BookName
        End Function
        Public Overrides ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property
        ''' <summary>
        ''' Fields go down one column at X=5. Y starts at 5 and grows by 20 for each field (5, 25,
        ''' 45, 65), and TabIndex grows by 4 (0, 4, 8, 12). The order in which fields are added
        ''' follows the same sequence. Any exception is written to the console with the class name
        ''' and then rethrown.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim Fields As New CLS_Template_Field_Collection
                Dim F As New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Indice"
                    .FieldName = "IND_CLAVE"
                    ' FieldType stores the type's full name as text, here "System.String", not the
                    ' Type object itself.
                    .FieldType = GetType(System.String).ToString
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 0
                End With
                Fields.Add(F)
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Descripción"
                    .FieldName = "IND_DESC"
                    .FieldType = GetType(System.String).ToString
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 4
                End With
                Fields.Add(F)
                'Compromiso
                F = New CLS_Template_Fields
                With F
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Compromiso"
                    .FieldName = "COMPROMISO"
                    .FieldType = GetType(System.Decimal).ToString
                    ' The first three fields are mandatory. Only Cve_Comp_Facultad below is
                    ' optional.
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
                    .Description = "Clave de Compromiso de la Facultad"
                    .FieldName = "Cve_Comp_Facultad"
                    .FieldType = GetType(System.Int32).ToString
                    .isMandatory = False
                    .Length = 50
                    ' Unlike the three fields above, Letter is set from the eLetters enumeration
                    ' here rather than to an empty string.
                    .Letter = CLS_Template_Fields.eLetters.Undefined
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 12
                End With
                Fields.Add(F)
                Return Fields
            Catch ex As Exception
                Console.WriteLine("CLS_IND_METASEM " + ex.Message)
                Throw ex
            End Try
        End Function
    End Class
End Namespace
