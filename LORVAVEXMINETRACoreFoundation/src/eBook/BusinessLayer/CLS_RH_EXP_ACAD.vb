' Defines the entry layout for the book named RH_Exp_Acad_Sist: three mandatory text boxes
' (Descripcion, NombreInstituto, GradoAcademico) followed by two optional start/end date pairs.
' Text fields carry an empty Letter. The date fields set FieldType to gc_FT_Date_Opcional and
' Letter to gc_FT_Element_Date_YYYYMMDD, so the two kinds differ in both properties. As in the
' sibling books, a constant, a shared function and an instance property give the same name.
' GetTemplateFieldStruct builds a fresh collection on each call.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_EXP_ACAD
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_Exp_Acad_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Exp_Acad_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Exp_Acad_Sist"
        End Get
    End Property
    ''' <summary>
    ''' The seven fields follow the step rule Coord_Y = 5 + 20n and TabIndex = 4n, so FecFinal2 at n
    ''' = 6 sits at Y = 125 with tab 24. On any exception the method logs and rethrows instead of
    ''' returning.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim FieldCollection As CLS_Template_Field_Collection = Nothing

        Try
            Dim Coll As New CLS_Template_Field_Collection
            ' fld is reassigned with New before each later block, giving each added entry its own
            ' object.
            Dim fld As New CLS_Template_Fields

            With fld
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Descripcion"
                .FieldName = "Descripcion"
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                ' The Description carries a space while the FieldName does not, so the two values
                ' are set separately and must not be assumed equal.
                .Description = "Nombre Instituto"
                .FieldName = "NombreInstituto"
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Grado Academico"
                .FieldName = "GradoAcademico"
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Fecha Inicio1"
                .FieldName = "FecInicio1"
                ' Dates come as Inicio/Final pairs numbered 1 and 2. Each date is optional on its
                ' own, and nothing here checks that a start precedes its end.
                .FieldType = gc_FT_Date_Opcional
                .isMandatory = False
                .Length = 50
                .Letter = gc_FT_Element_Date_YYYYMMDD
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Fecha Final1"
                .FieldName = "FecFinal1"
                .FieldType = gc_FT_Date_Opcional
                .isMandatory = False
                .Length = 50
                .Letter = gc_FT_Element_Date_YYYYMMDD
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Fecha Inicio2"
                .FieldName = "FecInicio2"
                .FieldType = gc_FT_Date_Opcional
                .isMandatory = False
                .Length = 50
                .Letter = gc_FT_Element_Date_YYYYMMDD
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Fecha Final2"
                .FieldName = "FecFinal2"
                .FieldType = gc_FT_Date_Opcional
                .isMandatory = False
                .Length = 50
                .Letter = gc_FT_Element_Date_YYYYMMDD
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
            End With
            Coll.Add(fld)

            FieldCollection = Coll

        Catch ex As System.Exception
            ' Logs with a colon-separated prefix before rethrowing, so the caller still receives
            ' the exception.
            Console.WriteLine("CLS_RH_Exp_Acad_Sist:Error al Consultar:" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function
End Class
End Namespace
