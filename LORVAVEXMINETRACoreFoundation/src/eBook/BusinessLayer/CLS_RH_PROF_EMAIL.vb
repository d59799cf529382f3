' Declares a book type with a fixed name string and a three-field entry template. The name is
' exposed three ways: the constant, the shared getBookName and the instance BookName property.
' GetTemplateFieldStruct creates a new collection on every call and adds the fields in tab order.
' All three fields are mandatory and belong to section "E". Any failure is logged to the console
' and rethrown.
Namespace eBook.BusinessLayer

    Public Class CLS_RH_PROF_EMAIL
        Inherits CLS_InternalBook
        ''' <summary>
        ''' This literal is repeated in getBookName and BookName rather than referenced, so all
        ''' three must be edited together to stay equal.
        ''' </summary>
        Public Const m_BookName As String = "RH_Prof_Email_Sist"

        Public Shared Function getBookName() As String
            Return "RH_Prof_Email_Sist"
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return "RH_Prof_Email_Sist"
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

                ' Each added field moves 20 units down and 4 tab stops on. The second field sits
                ' at Y 25 with TabIndex 4, and the third at Y 45 with TabIndex 8.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Correo Electrónico"
                    .FieldName = "CA_Correo_Electronico"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                template.Add(field)

                ' Unlike the two 50-character string fields, this one is a TEXT field of length
                ' 250. Its Description is the field name itself rather than a label.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = "CB_Observaciones"
                    .FieldName = "CB_Observaciones"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                template.Add(field)

                Return template
            Catch ex As Exception
                ' The exception is logged and rethrown, so a caller never gets a partly built
                ' collection.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                Throw ex
            End Try

        End Function

    End Class
End Namespace
