' Defines the book relating a subject to an experience: its name and a two-field entry template.
' The relation ID comes first and the experience key second, and both are mandatory. The
' m_BookName key and the "key|label" text from getBookName and BookName must stay identical.
Namespace eBook.BusinessLayer
Public Class CLS_RH_MAT_EXP : Inherits CLS_InternalBook
    ''' <summary>
    ''' The key alone; the two members below add a display label after a bar.
    ''' </summary>
    Public Const m_BookName As String = "RH_RelMatExp_Sist"
    Public Shared Function getBookName() As String
        Return "RH_RelMatExp_Sist|Libro Relación para Materia y Experiencia"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_RelMatExp_Sist|Libro Relación para Materia y Experiencia"
        End Get
    End Property
    ''' <summary>
    ''' Builds two mandatory Character fields of length 50 at Y 5 and 25, tab 0 and 4, on every
    ''' call.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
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
                ' Experience key; its second slot mirrors the career and course keys in the other
                ' relation books.
                .Description = "RH_Mat_Exp_Sist_ExpID|Experiencia"
                .FieldName = ("RH_Mat_Exp_Sist_ExpID")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Logs to the console, then rethrows.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
