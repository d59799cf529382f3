' Defines the book relating a subject to a career: its name and a two-field template. The first
' field is the relation's own mandatory ID and the second is the career key. m_BookName,
' getBookName and BookName carry the same key, and the two methods return it with a display label
' after a bar.
Namespace eBook.BusinessLayer
Public Class CLS_RH_MAT_CAR : Inherits CLS_InternalBook
    ''' <summary>
    ''' Key part of the name; keep it in step with the two strings below.
    ''' </summary>
    Public Const m_BookName As String = "RH_RelMatCar_Sist"
    Public Shared Function getBookName() As String
        Return "RH_RelMatCar_Sist|Libro Relación para Materia y Carrera"
    End Function

    Public ReadOnly Property BookName() As String
        Get
            Return "RH_RelMatCar_Sist|Libro Relación para Materia y Carrera"
        End Get
    End Property
    ''' <summary>
    ''' Returns two mandatory Character fields of length 50 at Y 5 and Y 25, in tab order 0 then 4.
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
                ' Second key; its description follows the "field|label" pattern used for the ID
                ' above.
                .Description = "RH_Mat_Car_Sist_CarID|Carrera"
                .FieldName = ("RH_Mat_Car_Sist_CarID")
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
            ' Logs and rethrows, so a failure never yields a partial template.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
