' Declares a book type with a fixed name string and a four-field entry template. The name literal
' appears in the constant, the shared getBookName and the instance BookName property.
' GetTemplateFieldStruct creates a new collection each call and adds the fields in tab order. Only
' CA_Calle is mandatory. The other three fields, two TEXT and one INTEGER, are optional.
Namespace eBook.BusinessLayer

    Public Class CLS_RH_RECONOCIMIENTOS
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The same literal is written out in getBookName and BookName too, so a rename must touch
        ''' all three.
        ''' </summary>
        Public Const m_BookName As String = "RH_Rec_Sist"

        Public Shared Function getBookName() As String
            Return "RH_Rec_Sist"
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return "RH_Rec_Sist"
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
                    .Description = "Calle"
                    .FieldName = "CA_Calle"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                template.Add(field)

                ' The key is CAB_Observaciones here, where the other books use CB_Observaciones.
                ' Any lookup by FieldName must use this exact spelling.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Observaciones"
                    .FieldName = "CAB_Observaciones"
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
                    .Description = "Fecha Reconocimiento"
                    .FieldName = "CA_Fecha_Rec"
                    ' This is the only INTEGER-typed field in these templates, though it carries
                    ' length 50 like the string fields.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_INTEGER
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                template.Add(field)


                ' This is the fourth field, at index 3. Coord_Y is 5 + 20 × 3 = 65 and TabIndex is
                ' 4 × 3 = 12. Its Description repeats the field name.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "C_Rec"
                    .FieldName = "C_Rec"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                template.Add(field)

                Return template
            Catch ex As Exception
                ' The error is written to the console and rethrown, so a failure while building
                ' the fields reaches the caller instead of a partial template.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                Throw ex
            End Try

        End Function

    End Class
End Namespace
