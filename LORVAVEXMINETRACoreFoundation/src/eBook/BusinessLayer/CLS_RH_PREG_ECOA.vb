' Defines the book of school ECOA questions: its name and a five-field entry template. The fields
' are an ID, an academy, mandatory notes and two optional whole-number fields. The m_BookName key,
' getBookName and BookName hold the same name, and the last two add a display label after a bar.
' GetTemplateFieldStruct returns a newly built collection on every call.
Namespace eBook.BusinessLayer
Public Class CLS_RH_PREG_ECOA : Inherits CLS_InternalBook
    ''' <summary>
    ''' Keep this equal to the text before the bar in getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_PregECOA_Sist"
    Public Shared Function getBookName() As String
        Return "RH_PregECOA_Sist|Libro de Preguntas en ECOA en escuela"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_PregECOA_Sist|Libro de Preguntas en ECOA en escuela"
        End Get
    End Property
    ''' <summary>
    ''' Five fields at Coord_Y 5, 25, 45, 65, 85 with tab 0, 4, 8, 12, 16. For example, the fifth
    ''' field is at 5 + 4*20 = 85.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                ' The description prefix and the FieldName differ here, so code that matches on
                ' FieldName must use RH_PreguntaECOA_Sist_ID.
                .Description = "RH_PregECOA_Sist_ID|ID"
                .FieldName = ("RH_PreguntaECOA_Sist_ID")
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
                ' Notes are mandatory in this book, a Character_Extended field of length 250.
                .Description = "RH_PreguntaECOA_Sist_Obs|Observaciones"
                .FieldName = ("RH_PreguntaECOA_Sist_Obs")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = True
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
                .Description = "RH_PreguntaECOA_Sist_NoRep|No. Repetidas"
                .FieldName = ("RH_PreguntaECOA_Sist_NoRep")
                ' This field and the next are optional Integer_Number fields paired with Letter
                ' "N".
                .FieldType = E_FIELD_TYPES.Integer_Number
                .isMandatory = False
                .Length = 50
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "RH_PreguntaECOA_Sist_Val_Col|Validación por colegio"
                .FieldName = ("RH_PreguntaECOA_Sist_Val_Col")
                .FieldType = E_FIELD_TYPES.Integer_Number
                .isMandatory = False
                .Length = 50
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Logs to the console and rethrows, so callers never receive a partly built template.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
