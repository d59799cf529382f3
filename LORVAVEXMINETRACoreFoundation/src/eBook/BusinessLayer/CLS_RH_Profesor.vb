Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Layout for a teacher's profile: 26 fields in three columns at X 5, 300 and 600. Each column
    ''' starts at Y 5 and steps down by 20. The first two columns hold ten fields each (Y 5 to 185)
    ''' and the third holds six (Y 5 to 105).
    ''' </summary>
    Public Class CLS_RH_Profesor
        Inherits CLS_InternalBook
        ''' <summary>
        ''' getBookName and BookName return this same literal; keep all three equal.
        ''' </summary>
        Public Const m_BookName As String = "RH_Profesor_Sist"

        ''' <summary>
        ''' Shared, so a caller can read the name without an instance of the class; it returns its
        ''' own copy of the literal rather than reading m_BookName.
        ''' </summary>
        Public Shared Function getBookName() As String
            Return "RH_Profesor_Sist"
        End Function

        ''' <summary>
        ''' Gives the same name through an instance; it has no setter and no backing field, so the
        ''' value cannot differ from one object to another.
        ''' </summary>
        Public ReadOnly Property BookName As String
            Get
                Return "RH_Profesor_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Builds a new collection on every call and either returns all 26 fields or throws. Fields
        ''' are added in tab order with TabIndex = 4 × position, so the 26th field (position 25)
        ''' gets 100.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Reassigned to a New instance before each With block, so setting properties for the
            ' next field never alters an object already passed to Add.
            Dim field As CLS_Template_Fields
            ' Declared before the Try with Nothing; the Catch never reads it, so its value at the
            ' moment of failure does not matter.
            Dim template As CLS_Template_Field_Collection = Nothing

            ' A failure at any step stops the build at once, and the fields added so far are
            ' dropped along with the collection.
            Try

                ' Created inside the Try, so a failure in the collection's constructor is also
                ' logged by the Catch below.
                template = New CLS_Template_Field_Collection
                field = New CLS_Template_Fields
                With field
                    ' Column one uses X 5, and its rows grow by 20 from Y 5: row r sits at Y = 5 +
                    ' 20 × r, so row 0 is at 5 and row 9 is at 185.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = "Calle"
                    ' The e-mail layout also opens with the key CA_Calle, at the same X 5 and Y 5,
                    ' with string type and Length 50, and it is required there too.
                    .FieldName = "CA_Calle"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    ' Street is the only required field in this layout; every other field has
                    ' isMandatory False.
                    .isMandatory = True
                    ' Every Length in this layout is either 50 or 250, and the field type does not
                    ' decide which one: text fields use both values.
                    .Length = 50
                    ' Letter is String.Empty on all 26 fields.
                    .Letter = String.Empty
                    ' Read_Only is False on all 26 fields.
                    .Read_Only = False
                    ' The c suffix makes 'E' a Char literal rather than a String; every field in
                    ' this layout uses SectionType E.
                    .SectionType = "E"c
                    ' Position 0 in add order, so TabIndex is 0 × 4 = 0.
                    .TabIndex = 0
                End With
                ' Fields are appended in ascending TabIndex, which keeps each field's place in the
                ' collection equal to TabIndex / 4.
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    ' Still column one; from one field to the next in a column, only Y changes.
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Observaciones"
                    ' The key is CAB_Observaciones, distinct from the CB_Observaciones and
                    ' CB_Observaciones2 keys used later in this layout.
                    .FieldName = "CAB_Observaciones"
                    ' Text type with Length 250; this is row 1 of column one, so Y = 5 + 20 × 1 =
                    ' 25.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 1, so TabIndex is 1 × 4 = 4.
                    .TabIndex = 4
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 45
                    ' From here on, several fields use the key itself as their label.
                    .Description = "CA_Tutor"
                    .FieldName = "CA_Tutor"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    ' A text field with Length 50, so text fields here are not tied to a length of
                    ' 250.
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = "CA_Titulo"
                    .FieldName = "CA_Titulo"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 3 and row 3: TabIndex is 3 × 4 = 12 and Y is 5 + 3 × 20 = 65.
                    .TabIndex = 12
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = "CA_Profesor"
                    .FieldName = "CA_Profesor"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = "Grado de Academia"
                    .FieldName = "CA_Grado_Academia"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = "Institución de Grado"
                    .FieldName = "CA_Institucion_Grado"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = "Grado Profesional"
                    .FieldName = "CA_Grado_Profesional"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 165
                    ' The label and the key are separate strings and are spelled differently; code
                    ' that finds a field must use FieldName, not Description.
                    .Description = "Diciplina"
                    .FieldName = "CA_Disciplina"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                End With
                template.Add(field)

                ' Last field of column one, at Y 185. Years of experience is the only
                ' integer-typed field in this layout; CN_TieEx_Meses, which follows it, is typed
                ' as text.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = "Tiempo de Experiencia (años)"
                    ' The key contains the letter ñ, so any lookup by key must match that
                    ' character exactly.
                    .FieldName = "CN_TieEx_Años"
                    ' Integer type but Length 50, the same length as the string fields around it.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_INTEGER
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 9: 9 × 4 = 36, the highest TabIndex in column one.
                    .TabIndex = 36
                End With
                template.Add(field)

                ' Column two starts here: X jumps to 300 and Y resets to 5, while TabIndex keeps
                ' rising from 36 to 40. Tabbing therefore moves from the bottom of column one to
                ' the top of column two.
                field = New CLS_Template_Fields
                With field
                    ' X 300 marks the second column; it sits 295 units from column one at X 5,
                    ' while column three at X 600 sits 300 units further on.
                    .Coord_X = 300
                    .Coord_Y = 5
                    .Description = "CN_TieEx_Meses"
                    .FieldName = "CN_TieEx_Meses"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 10, so TabIndex is 10 × 4 = 40.
                    .TabIndex = 40
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 25
                    .Description = "Lugar de Trabajo"
                    .FieldName = "CB_Lugar_de_Trabajo"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Row 1 of column two: Y is 5 + 20 = 25 and TabIndex is 11 × 4 = 44.
                    .TabIndex = 44
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 45
                    .Description = "Puesto Trabajo Anterior"
                    .FieldName = "CB_Puesto_Trabajo_Anterior"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 48
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 65
                    .Description = "Fecha de Ingreso"
                    ' This key starts with CD_, unlike the CA_, CB_ and CN_ keys around it.
                    .FieldName = "CD_Fecha_de_Ingreso"
                    ' Typed as a string of length 250, while the other string fields in this
                    ' layout are 50 long.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 13, so TabIndex is 13 × 4 = 52.
                    .TabIndex = 52
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 85
                    .Description = "Rama de Especialidad"
                    .FieldName = "CB_Rama_Especialidad"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 56
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 105
                    .Description = "CB_Observaciones"
                    ' CB_Observaciones is also the remarks key in the e-mail layout, where it is
                    ' required; here it is optional, so the same key follows different rules in
                    ' the two layouts.
                    .FieldName = "CB_Observaciones"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 15, which is row 5 of column two: TabIndex is 60 and Y is 5 + 5 ×
                    ' 20 = 105.
                    .TabIndex = 60
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 125
                    .Description = "Puesto Desempeñado"
                    ' Like CN_TieEx_Años, this key contains ñ, which must match exactly wherever
                    ' the key is looked up.
                    .FieldName = "CA_Puesto_Desempeñado"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 64
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 145
                    .Description = "Empresa Centro Trabajo"
                    .FieldName = "CA_Empresa_centro_trabajo"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 68
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 165
                    .Description = "CA_Motivo_egreso"
                    .FieldName = "CA_Motivo_egreso"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 72
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 300
                    .Coord_Y = 185
                    .Description = "CA_Fecha_fin"
                    .FieldName = "CA_Fecha_fin"
                    ' Text type with Length 250, while Fecha de Registro and Fecha Baja in column
                    ' three are strings of Length 50.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 19, which is row 9: TabIndex 76 and Y 185 put this field at the
                    ' bottom of column two, level with the bottom of column one.
                    .TabIndex = 76
                End With
                template.Add(field)

                ' Column three starts here: X 600, Y resets to 5, and TabIndex continues at 80
                ' after the last field of column two (76).
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 5
                    .Description = "CA_Fecha_Egreso"
                    .FieldName = "CA_Fecha_Egreso"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 80
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 25
                    .Description = "Lugar de Residencia"
                    .FieldName = "CA_Lugar_Residencia"
                    ' A string field of Length 50; column three mixes string and text types.
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 84
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 45
                    .Description = "Fecha de Registro"
                    .FieldName = "CA_Fecha_Registro"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 88
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 65
                    .Description = "Observaciones"
                    ' Its label, Observaciones, is the same as the label of CAB_Observaciones in
                    ' column one, so only the key tells the two fields apart.
                    .FieldName = "CB_Observaciones2"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    ' Position 23, so TabIndex is 23 × 4 = 92.
                    .TabIndex = 92
                End With
                template.Add(field)

                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 85
                    .Description = "Fecha Baja"
                    .FieldName = "CA_Fecha_Baja"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_STRING
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 96
                End With
                template.Add(field)

                ' Last field: Y 105 in column three, TabIndex 100. A field added after it keeps
                ' the pattern with Y 125 and TabIndex 104.
                field = New CLS_Template_Fields
                With field
                    .Coord_X = 600
                    .Coord_Y = 105
                    .Description = "Motivo de la Baja"
                    .FieldName = "CB_Motivo_Baja"
                    .FieldType = CLS_Template_Fields.FIELD_TYPE_TEXT
                    .isMandatory = False
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 100
                End With
                template.Add(field)

                ' Reached only after all 26 Add calls succeed; since each call builds its own
                ' collection, a caller that changes the result does not affect other callers.
                Return template
            Catch ex As Exception
                ' Logged to the console and rethrown, so no partial layout is returned.
                Console.WriteLine("GetTemplateFieldStruct - Error: " + ex.Message)
                ' Throw ex raises the same exception object again, but .NET restarts its stack
                ' trace at this line, so the trace shows this method as the origin.
                Throw ex
            End Try

        End Function

    End Class
End Namespace
