' Defines the book of subjects a person can teach: its name and a four-field entry template. Every
' field is mandatory. The first three fields reuse names from other books: a rating ID, the
' academy field from the ECOA questions book and the subject name from the subjects book. The last
' field is a grade. The m_BookName key and the "key|label" text in getBookName and BookName must
' stay identical.
Namespace eBook.BusinessLayer
Public Class CLS_RH_POSIBILIDAD_IMPARTIR : Inherits CLS_InternalBook
    ''' <summary>
    ''' Key part; the strings below repeat it before the bar.
    ''' </summary>
    Public Const m_BookName As String = "RH_PosImp_Sist"
    Public Shared Function getBookName() As String
        Return "RH_PosImp_Sist|Libro de RH Posibilidad de Impartición"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_PosImp_Sist|Libro de RH Posibilidad de Impartición"
        End Get
    End Property
    ''' <summary>
    ''' Builds four mandatory fields on each call at Coord_Y 5 to 65 in steps of 20, tab 0 to 12 in
    ''' steps of 4.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                ' Field name RH_Calif_Sist_ID is paired here with a label about the teaching
                ' possibility.
                .Description = "RH_Calif_Sist_ID|Nombre de la Posibilidad de Impartición"
                .FieldName = ("RH_Calif_Sist_ID")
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
                ' Same name and description as the academy field in the ECOA questions book.
                .Description = "RH_PreguntaECOA_Sist_Academia|Academia"
                .FieldName = ("RH_PreguntaECOA_Sist_Academia")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 45
                ' Same name and description as the subject-name field in the subjects book.
                .Description = "RH_Mat_Sist_Nom|Nombre de la Materia"
                .FieldName = ("RH_Mat_Sist_Nom")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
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
                ' Grade is stored as Character_Extended text of length 50 rather than as an
                ' Integer_Number field.
                .Description = "RH_CalifSist_Val_Grado_Esc|Grado Escolar Impartible"
                .FieldName = ("RH_CalifSist_Val_Grado_Esc")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Console log and rethrow; nothing is returned when building fails.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
