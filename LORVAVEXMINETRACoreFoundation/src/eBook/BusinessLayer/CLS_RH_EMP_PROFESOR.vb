' Describes the entry layout for the book named RH_EmpProf_Sist as nine fields in a single column
' at X = 5. Codigo and Descripcion are the only mandatory entries. The four Curso fields and
' Laborable are optional 250-character text boxes, while Clasificacion and CodTipoNom use
' gc_FT_Textbox_Unico with a 50-character length but are not mandatory. The constant, the shared
' getBookName and the instance BookName property all return the same name. GetTemplateFieldStruct
' is shared, so no instance is needed to obtain the layout.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_EMP_PROFESOR
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_EmpProf_Sist"
    Public Shared Function getBookName() As String
        Return "RH_EmpProf_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_EmpProf_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Each field is placed by a fixed step: the nth field, counting from zero, sits at Coord_Y = 5
    ''' + 20n with TabIndex = 4n. The last one, Laborable at n = 8, lands at Y = 165 with tab 32.
    ''' Inserting a field mid-list means shifting every later Coord_Y and TabIndex by hand.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        ' Stays Nothing until every field has been added. Because the Catch rethrows, the Return
        ' below is reached only after this variable has been assigned.
        Dim FieldCollection As CLS_Template_Field_Collection = Nothing

        Try
            Dim Coll As New CLS_Template_Field_Collection
            Dim fld As New CLS_Template_Fields

            With fld
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Codigo"
                .FieldName = "Codigo"
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Coll.Add(fld)

            ' A new field object is created before each With block, so each entry added to Coll is
            ' a separate object with its own settings.
            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Descripcion"
                .FieldName = "Descripcion"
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
                .Description = "Curso1"
                .FieldName = "Curso1"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                ' Optional text boxes in this layout get Length 250, five times the 50 used by the
                ' Unico text boxes.
                .Length = 250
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
                .Description = "Curso2"
                .FieldName = "Curso2"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Curso3"
                .FieldName = "Curso3"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Curso4"
                .FieldName = "Curso4"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 20
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Clasificacion"
                .FieldName = "Clasificacion"
                .FieldType = gc_FT_Textbox_Unico
                ' isMandatory is set independently of FieldType: Clasificacion uses
                ' gc_FT_Textbox_Unico here but is not mandatory, so neither property can be
                ' inferred from the other.
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 24
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "CodTipoNom"
                .FieldName = "CodTipoNom"
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 28
            End With
            Coll.Add(fld)

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Laborable"
                .FieldName = "Laborable"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 32
            End With
            Coll.Add(fld)

            FieldCollection = Coll

        Catch ex As System.Exception
            ' Writes the error text to the console before rethrowing, so the failure is both
            ' logged and passed on to the caller.
            Console.WriteLine("CLS_RH_EmpProf_Sist: Error al Consultar" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
