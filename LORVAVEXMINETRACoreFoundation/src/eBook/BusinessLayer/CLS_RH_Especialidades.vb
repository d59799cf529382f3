' Supplies the entry layout for the book named RH_Esp_Sist: a mandatory first field stored under
' the FieldName CodGruOc_Descripcion, followed by optional Direccion and Telefono text boxes of
' length 250. The book name is available from a constant, a shared function and an instance
' property, and all three are equal. GetTemplateFieldStruct returns a new collection on each call.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_Especialidades
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_Esp_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Esp_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Esp_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Fields sit at Coord_Y 5, 25 and 45 with TabIndex 0, 4 and 8, the same steps of 20 and 4 as
    ''' the other layouts.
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
                ' The stored name differs from the Description label Descripcion, so code that
                ' matches fields by FieldName must use CodGruOc_Descripcion.
                .FieldName = "CodGruOc_Descripcion"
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

            FieldCollection = Coll

        Catch ex As System.Exception
            ' Logs the message to the console, then rethrows so callers still see the failure
            ' rather than a Nothing result.
            Console.WriteLine("CLS_RH_Estrcutura_Organiz: Error al Consultar:" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
