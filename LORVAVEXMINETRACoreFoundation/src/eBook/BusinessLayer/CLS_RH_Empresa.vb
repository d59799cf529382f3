' Builds the entry layout for the book named RH_Empresa_Sist: a mandatory Descripcion followed by
' optional Direccion, Telefono, Fax and Detalle. Its three name members return one literal. The
' shared GetTemplateFieldStruct rebuilds the five-field collection on each call and logs and
' rethrows if any step fails.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_Empresa
    Inherits CLS_InternalBook
    ''' <summary>
    ''' The constant, getBookName and BookName each return this same literal, so a rename has to
    ''' touch all three for them to agree.
    ''' </summary>
    Public Const m_BookName As String = "RH_Empresa_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Empresa_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Empresa_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Positions follow Coord_Y = 5 + 20n and TabIndex = 4n, so the fifth field, Detalle at n = 4,
    ''' lands at Y = 85 with tab 16.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim FieldCollection As CLS_Template_Field_Collection = Nothing

        Try
            Dim Coll As New CLS_Template_Field_Collection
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
                .Description = "Direccion"
                .FieldName = "Direccion"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                .Length = 250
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
                .Description = "Telefono"
                .FieldName = "Telefono"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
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
                .Description = "Fax"
                .FieldName = "Fax"
                .FieldType = gc_FT_Textbox_Opcional
                .isMandatory = False
                ' Fax is an optional text box like Direccion and Telefono but keeps Length 50
                ' rather than 250, so length is set per field and not derived from FieldType.
                .Length = 50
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
                .Description = "Detalle"
                .FieldName = "Detalle"
                ' Detalle uses gc_FT_Textbox_Unico yet sets isMandatory to False, so the mandatory
                ' flag is independent of the field type.
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 16
            End With
            Coll.Add(fld)

            ' Assigned only after all five Add calls succeed. The Return below always sees this
            ' value, because the Catch never falls through.
            FieldCollection = Coll

        Catch ex As System.Exception
            Console.WriteLine("CLS_RH_Empresa_Sist: Error al Consultar:" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
