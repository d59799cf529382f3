' Describes a fixed internal book named "CLS_Position" through IInternalBook, using literal
' identity properties plus GetTemplateFieldStruct. Each call to GetTemplateFieldStruct returns a
' new collection of four read-only, mandatory entries, and nothing is stored between calls.
Namespace eBook.BusinessLayer.InternalBooks

    Public Class CLS_Position
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Public constant set to True. FixedHeaderTable returns its own literal rather than this
        ''' value, so the two must be kept in step by hand.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True

#Region "IInternalBook"

        Public ReadOnly Property BookName() As String Implements IInternalBook.BookName
            Get
                Return "CLS_Position"
            End Get
        End Property

        Public ReadOnly Property BookDescription() As String Implements IInternalBook.BookDescription
            Get
                Return "Posicion"
            End Get
        End Property

        Public ReadOnly Property Version() As String Implements IInternalBook.Version
            Get
                Return "4.0.71.0"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable() As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property


        ''' <summary>
        ''' Entries are laid out in one column at X 5, with Y stepping by 20 (5, 25, 45, 65) and
        ''' TabIndex stepping by 4 (0, 4, 8, 12). The fourth entry, Field4, sits at Y 5 + 3 × 20 =
        ''' 65. All four have Length 50 and an empty Letter.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Try

                Dim objTemplates As New CLS_Template_Field_Collection
                Dim CurrentField As New CLS_Template_Fields
                'Name
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 5
                    ' FieldName and Description are set independently. This entry is stored as
                    ' "Name" but described as "Code", and the next entry is stored as "Code" with
                    ' a different description.
                    .Description = "Code"
                    .FieldName = "Name"
                    .FieldType = "Cadena de Caracteres"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                objTemplates.Add(CurrentField)
                'Code
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Codigo Hawb"
                    .FieldName = "Code"
                    ' Code, Categorie and Field4 are typed "Numérico Decimal", leaving the first
                    ' entry as the only character string.
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                objTemplates.Add(CurrentField)
                'Categorie
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "CLS_Position"
                    .FieldName = "Categorie"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                objTemplates.Add(CurrentField)
                'Field4
                CurrentField = New CLS_Template_Fields
                With CurrentField
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Field4"
                    .FieldName = "Field4"
                    .FieldType = "Numérico Decimal"
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                objTemplates.Add(CurrentField)

                ' The assignment to the function name is the value returned at End Function. On
                ' failure the Catch below logs to the console and rethrows, so no partial
                ' collection is returned.
                GetTemplateFieldStruct = objTemplates

            Catch ex As Exception
                Console.WriteLine("[CLS_CommerceCodeAdapter::GetTemplateFieldStruct]-Error: " & ex.Message)
                Throw ex
            End Try
        End Function

#End Region


    End Class
End Namespace
