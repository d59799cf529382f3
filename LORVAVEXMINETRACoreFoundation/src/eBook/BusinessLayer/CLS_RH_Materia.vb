' Defines the subjects book: its name and a five-field entry template. The fields are an ID, a
' subject name, a language name, notes and a subject type. The three language-related field names
' are the same ones the language book uses for its name and notes. The name is held as the
' m_BookName key and as "key|label" text in getBookName and BookName, and the copies must match.
' GetTemplateFieldStruct returns a newly built collection on each call, in tab order.
Namespace eBook.BusinessLayer
Public Class CLS_RH_Materia : Inherits CLS_InternalBook
    ''' <summary>
    ''' Key only; keep it equal to the part before the bar in the two strings below.
    ''' </summary>
    Public Const m_BookName As String = "RH_Materia_Sist"

    Public Shared Function getBookName() As String
        Return "RH_Materia_Sist|Libro de Materias"
    End Function

    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Materia_Sist|Libro de Materias"
        End Get
    End Property
    ''' <summary>
    ''' Five fields step 20 down Coord_Y and 4 along TabIndex. For example, the fifth field is at Y
    ''' 5 + 4*20 = 85, tab 4*4 = 16. A sixth field would follow at Y 105, tab 20.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                ' Same field name and description as the ID in the subject relation books.
                .Description = "RH_Mat_Car_Sist_ID|ID"
                .FieldName = ("RH_Mat_Car_Sist_ID")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 25
                ' Subject name is mandatory, like the ID; the three fields after it are optional.
                .Description = "RH_Mat_Sist_Nom|Nombre de la Materia"
                .FieldName = ("RH_Mat_Sist_Nom")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            ' Fields three and four reuse the language book's RH_Idiomas_Sist and
            ' RH_Idiomas_Sist_Obs names and descriptions. Both are Character_Extended fields of
            ' length 250.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "RH_Idiomas_Sist|Nombre del Idioma"
                .FieldName = ("RH_Idiomas_Sist")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "RH_Idiomas_Sist_Obs"
                .FieldName = ("RH_Idiomas_Sist_Obs")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 85
                ' Subject type is an optional Character field of length 50.
                .Description = "RH_Materia_Sist_Tip|Tipo de Materia"
                .FieldName = ("RH_Materia_Sist_Tip")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Logs and rethrows, so no partial five-field collection escapes.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
