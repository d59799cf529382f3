' Declares a book type that identifies itself by one fixed name string and describes its entry
' template as two fields. Callers can read the name through the constant, the shared getBookName
' or the instance BookName property. GetTemplateFieldStruct builds a new field collection on each
' call, so callers never share one instance. Both fields are mandatory 50-character strings in
' section "E".
Namespace eBook.BusinessLayer

    Public Class CLS_RH_PROF_DOMICILIO
        Inherits CLS_InternalBook
        ''' <summary>
        ''' The constant, getBookName and BookName each repeat the same literal instead of referring
        ''' to one another, so a rename must change all three or they will disagree.
        ''' </summary>
        Public Const m_BookName As String = "RH_ProfDom_Sist"

        Public Shared Function getBookName() As String
            Return "RH_ProfDom_Sist"
        End Function

        Public ReadOnly Property BookName As String
            Get
                Return "RH_ProfDom_Sist"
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

                ' The second field keeps X at 5 and moves Y from 5 to 25 and TabIndex from 0 to 4,
                ' the step the other book templates also use.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Colonia"
                    .FieldName = "CA_Colonia"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With
                template.Add(field)

                Return template
            Catch ex As Exception
                ' The error is written to the console and then thrown again, so a caller still
                ' sees the failure and never receives a partial template.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                Throw ex
            End Try

        End Function

    End Class
End Namespace
