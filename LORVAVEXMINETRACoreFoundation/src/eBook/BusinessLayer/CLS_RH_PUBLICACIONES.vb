' Declares a book type with a fixed name string and a six-field entry template. The name literal
' appears in the constant, the shared getBookName and the instance BookName property.
' GetTemplateFieldStruct returns a new collection with the fields in tab order, placed in one
' column at X 5. Only three fields are mandatory: CA_Calle, CB_Observaciones and
' CA_Nombre_Beneficiario. The other three may be left empty. Errors are written to the console and
' rethrown.
Namespace eBook.BusinessLayer

    Public Class CLS_RH_PUBLICACIONES
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The same literal is hard-coded three times, in this constant, getBookName and BookName,
        ''' so any change must be made in all three places.
        ''' </summary>
        Public Const m_BookName As String = "RH_Publica_Sist"

        Public Shared Function getBookName() As String
            Return "RH_Publica_Sist"
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return "RH_Publica_Sist"
            End Get
        End Property

        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Dim field As CLS_Template_Fields
            Dim template As CLS_Template_Field_Collection = Nothing

            Try

                ' A new collection is created on every call, so a caller that changes the returned
                ' fields does not affect later calls.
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

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "CB_Observaciones"
                    .FieldName = "CB_Observaciones"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                template.Add(field)

                ' This field is the first optional one here. It breaks the run of mandatory
                ' fields, while the step stays the same: Y 45, TabIndex 8.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "Causa de la Baja"
                    .FieldName = "CB_Causa_Baja"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                template.Add(field)

                ' Mandatory again, and typed STRING with length 50, unlike the TEXT fields around
                ' it.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "Nombre de la Benificiario"
                    .FieldName = "CA_Nombre_Beneficiario"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                template.Add(field)

                ' This is the fifth field, at index 4. Coord_Y is 5 + 20 × 4 = 85 and TabIndex is
                ' 4 × 4 = 16. It is a TEXT field kept to length 50, not the 250 used by the other
                ' TEXT fields here.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "CA_Monto"
                    .FieldName = "CA_Monto"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                template.Add(field)

                ' This is the sixth and last field, at index 5. Coord_Y is 5 + 20 × 5 = 105 and
                ' TabIndex is 4 × 5 = 20. It is optional TEXT with length 50.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "CA_Fecha_Inicio"
                    .FieldName = "CA_Fecha_Inicio"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                template.Add(field)

                Return template
            Catch ex As Exception
                ' The error is logged with the method name and rethrown, so a caller sees the
                ' failure rather than a null or partial template.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                Throw ex
            End Try

        End Function

    End Class
End Namespace
