' Declares a book type with a fixed name string and a three-field entry template. The name literal
' appears in the constant, the shared getBookName and the instance BookName property.
' GetTemplateFieldStruct builds a new collection on each call and adds the fields in tab order.
' Only CA_Afiliacion is mandatory. The two TEXT fields are optional and hold up to 250 characters.
Namespace eBook.BusinessLayer

    Public Class CLS_RH_Programas
        Inherits CLS_InternalBook
        ''' <summary>
        ''' getBookName and BookName repeat this literal instead of using the constant, so the three
        ''' must be kept identical by hand.
        ''' </summary>
        Public Const m_BookName As String = "RH_Prog_Sist"

        Public Shared Function getBookName() As String
            Return "RH_Prog_Sist"
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return "RH_Prog_Sist"
            End Get
        End Property

        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields
            Dim template As CLS_Template_Field_Collection = Nothing

            Try

                template = New CLS_Template_Field_Collection
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Afiliación"
                    .FieldName = "CA_Afiliacion"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                template.Add(field)

                ' This field is 20 units below the first (Y 25) and at TabIndex 4. The third
                ' follows at Y 45 and TabIndex 8.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Nombre de la UR"
                    .FieldName = "CA_Nombre_UR"
                    ' Typed TEXT with length 250 and optional, where the first field is a
                    ' mandatory 50-character STRING.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "CB_Observaciones"
                    .FieldName = "CB_Observaciones"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                template.Add(field)

                Return template
            Catch ex As Exception
                ' The message is logged to the console and the exception is rethrown, so a caller
                ' never receives an incomplete collection.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                Throw ex
            End Try

        End Function

    End Class
End Namespace
