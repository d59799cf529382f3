' Defines the book relating a subject to a course: its name and a three-field entry template. The
' fields are the relation ID, a course key and an optional whole-number grade. The book name is
' kept as the bare m_BookName key and as "key|label" text in getBookName and BookName, and all
' three must agree. Each call to GetTemplateFieldStruct returns a newly built collection.
Namespace eBook.BusinessLayer
Public Class CLS_RH_MAT_CUR : Inherits CLS_InternalBook
    ''' <summary>
    ''' Must match the text before the bar in both getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_RelMatCur_Sist"
    Public Shared Function getBookName() As String
        Return "RH_RelMatCur_Sist|Libro Relación para Materia y Curso"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_RelMatCur_Sist|Libro Relación para Materia y Curso"
        End Get
    End Property
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                ' Uses the same field name and description, RH_Mat_Car_Sist_ID, as the
                ' subject-career relation book.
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
                .Description = "RH_Mat_Cur_Sist_CurID|Curso"
                .FieldName = ("RH_Mat_Cur_Sist_CurID")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            ' Third field: 20 below the second on Coord_Y and 4 later in tab order, giving Y 45
            ' and tab 8.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "RH_Mat_Cur_Sist_Grado_Esc"
                .FieldName = ("RH_Mat_Cur_Sist_Grado_Esc")
                ' The one numeric field here. It is an Integer_Number with Letter "N", the pairing
                ' every Integer_Number field in these books uses. Unlike the two keys, it is
                ' optional.
                .FieldType = E_FIELD_TYPES.Integer_Number
                .isMandatory = False
                .Length = 50
                .Letter = "N"
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Console log and rethrow; the caller receives the exception instead of a collection.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
