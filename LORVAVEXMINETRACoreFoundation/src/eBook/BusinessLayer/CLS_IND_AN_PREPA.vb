' Defines the internal book IND_AN_PREPA and the form layout its template is built from, matching
' field for field the layout of IND_AN_POS. The book name is held in a constant, a shared function
' and an overriding property that all return the same literal, so they must stay in step.
' GetTemplateFieldStruct is shared and returns a newly built collection of eight field definitions
' on each call.
Namespace eBook.BusinessLayer
Public Class CLS_IND_AN_PREPA
    Inherits CLS_InternalBook
    ''' <summary>
    ''' Must equal the literal returned by getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "IND_AN_PREPA"
    Public Shared Function getBookName() As String
        getBookName = "IND_AN_PREPA"
    End Function

    ''' <summary>
    ''' Declared Overrides, so code holding a CLS_InternalBook reference to this object gets
    ''' "IND_AN_PREPA".
    ''' </summary>
    Public Overrides ReadOnly Property BookName() As String
        Get
            Return "IND_AN_PREPA"
        End Get
    End Property

    ''' <summary>
    ''' Entries go in tab order across a two-column grid: X 5 on the left and X 305 on the right,
    ''' rows at Y 5, 25, 45 and 65. TabIndex climbs by 4 from 0 to 28, left column first, leaving
    ''' gaps between values.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim lcollTemplateFields As New CLS_Template_Field_Collection
            Dim loTemplateField As New CLS_Template_Fields
            ' Left-column entries are mandatory, with an empty Letter; TEXTO fields allow 50
            ' characters and TEXTOLARGO fields allow 250.
            With loTemplateField
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Número o Clave"
                .FieldName = "NUMERO"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            lcollTemplateFields.Add(loTemplateField)

            ' A new object is created before each block, so reusing the variable does not alter
            ' fields already added.
            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Folio"
                .FieldName = "FOLIO"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            lcollTemplateFields.Add(loTemplateField)

            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Observaciones"
                .FieldName = "OBSERVACIONES"
                .FieldType = "TEXTOLARGO"
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            lcollTemplateFields.Add(loTemplateField)

            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Asunto"
                .FieldName = "ASUNTO"
                .FieldType = "TEXTOLARGO"
                .isMandatory = True
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            lcollTemplateFields.Add(loTemplateField)
            'RENGLON SECUNDARIO

            loTemplateField = New CLS_Template_Fields
            ' The right column's four RADIOBUTTONLIST fields are optional, length 50, each with
            ' its own non-empty Letter value.
            With loTemplateField
                .Coord_X = 305
                .Coord_Y = 5
                .Description = "Categoría"
                .FieldName = "CATEGORIA"
                .FieldType = "RADIOBUTTONLIST"
                .isMandatory = False
                .Length = 50
                .Letter = "INVERSIONES"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            lcollTemplateFields.Add(loTemplateField)

            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 305
                .Coord_Y = 25
                .Description = "Categoría de Posibilidad de Cobro"
                .FieldName = "CATEGORIA_POSIBILIDAD"
                .FieldType = "RADIOBUTTONLIST"
                .isMandatory = False
                .Length = 50
                .Letter = "CUENTAS POR COBRAR"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With
            lcollTemplateFields.Add(loTemplateField)

            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 305
                .Coord_Y = 45
                .Description = "Indicador"
                .FieldName = "INDICADOR"
                .FieldType = "RADIOBUTTONLIST"
                .isMandatory = False
                .Length = 50
                .Letter = "SI"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
            End With
            lcollTemplateFields.Add(loTemplateField)
            loTemplateField = New CLS_Template_Fields
            With loTemplateField
                .Coord_X = 305
                .Coord_Y = 65
                .Description = "SubCategoria"
                .FieldName = "SUBCATEGORIA"
                .FieldType = "RADIOBUTTONLIST"
                .isMandatory = False
                .Length = 50
                .Letter = "ELIMINADO"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 28
            End With
            lcollTemplateFields.Add(loTemplateField)

            ' Built fresh per call, so callers may edit the returned collection freely.
            Return lcollTemplateFields
        Catch ex As Exception
            ' Errors are written to the console and rethrown as the same object; Throw ex resets
            ' the stack trace to this point.
            System.Console.WriteLine("Error al cargar la estructura de la plantilla. Message: " & ex.Message)
            Throw ex
        End Try

    End Function

End Class
End Namespace
