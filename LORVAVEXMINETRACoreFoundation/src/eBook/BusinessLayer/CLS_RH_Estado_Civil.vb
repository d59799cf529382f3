' Defines the entry layout for the book named RH_Estado_Civil_Sist: a mandatory Descripcion text
' box of length 50 followed by optional Direccion and Telefono text boxes of length 250. Its
' constant, shared getBookName and instance BookName all yield the same literal.
' GetTemplateFieldStruct builds and returns a new three-field collection per call.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_Estado_Civil
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_Estado_Civil_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Estado_Civil_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Estado_Civil_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Adds fields in tab order. Coord_Y rises by 20 and TabIndex by 4 per field, so Telefono, the
    ''' third, sits at Y = 45 with tab 8.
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

            ' A fresh field object is created before filling, so each added entry is a separate
            ' object.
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

            FieldCollection = Coll

        Catch ex As System.Exception
            ' Writes the failure to the console and rethrows, so a caller never gets Nothing back
            ' from this method.
            Console.WriteLine("CLS_RH_Estado_Civil_Sist: Error al Consultar:" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
