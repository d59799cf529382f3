' Supplies the entry layout for the book named RH_EstRec_Sist: a mandatory Codigo text box
' followed by optional Fecha and Tema text boxes. The three book-name members return the same
' literal. The shared GetTemplateFieldStruct builds a new collection on every call.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_ESTREC
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_EstRec_Sist"
    Public Shared Function getBookName() As String
        Return "RH_EstRec_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_EstRec_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Fields are added top to bottom with Coord_Y at 5, 25 and 45 and TabIndex at 0, 4 and 8, so
    ''' the list order matches both.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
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

            fld = New CLS_Template_Fields
            With fld
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Fecha"
                .FieldName = "Fecha"
                ' Fecha is an optional text box with Length 250 and an empty Letter. It does not
                ' use gc_FT_Date_Opcional and a Letter value as the date fields in the
                ' academic-experience layout do.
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
                .Description = "Tema"
                .FieldName = "Tema"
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
            ' On failure the message is logged to the console and the exception is rethrown, so
            ' Nothing is never returned.
            Console.WriteLine("CLS_RH_Estrec: Error al Consultar" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
