' Defines the study-levels book: its name and a four-field entry template. The template starts
' with a mandatory level name instead of an ID. It then reuses the language book's name and notes
' fields and ends with an extended level field. m_BookName, getBookName and BookName carry the
' same key, and the methods append a display label after a bar. GetTemplateFieldStruct builds a
' new collection on each call.
Namespace eBook.BusinessLayer
Public Class CLS_RH_Nivel_Est : Inherits CLS_InternalBook
    ''' <summary>
    ''' Must equal the text before the bar returned by getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_Nivel_Est_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Nivel_Est_Sist|Libro de Niveles de Estudios"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Nivel_Est_Sist|Libro de Niveles de Estudios"
        End Get
    End Property
    ''' <summary>
    ''' Lays four fields at Coord_Y 5, 25, 45, 65 and tab 0, 4, 8, 12. For example, the fourth field
    ''' is at Y 5 + 3*20 = 65.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                ' The first field is the mandatory level name; this template has no separate ID
                ' field.
                .Description = "RH_Nivel_Est_Sist_nom|Nombre"
                .FieldName = ("RH_Nivel_Est_Sist_nom")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            oCol.Add(o)
            ' The second and third fields reuse the language book's field names and descriptions.
            ' Both are optional Character_Extended fields of length 250.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "RH_Idiomas_Sist|Nombre del Idioma"
                .FieldName = ("RH_Idiomas_Sist")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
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
                .Description = "RH_Idiomas_Sist_Obs"
                .FieldName = ("RH_Idiomas_Sist_Obs")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            oCol.Add(o)
            ' Last field is Character_Extended with length 50, not the 250 of the two extended
            ' fields above, and its description has no bar label.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "RH_Nivel_Est_Sist"
                .FieldName = ("RH_Nivel_Est_Sist")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Logs the message, then rethrows to the caller.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
