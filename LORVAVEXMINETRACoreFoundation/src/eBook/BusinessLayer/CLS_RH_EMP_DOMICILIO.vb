' Defines the record layout for the book named RH_EmpDom_Sist: two mandatory single-line text
' boxes, Descripcion and Direccion, stacked in one column at X = 5. The book name is exposed three
' ways (a constant, a shared function and an instance property), and all three return the same
' literal. GetTemplateFieldStruct returns a freshly built field collection each time it is called.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.Mail
Imports System.Math

Namespace eBook.BusinessLayer
Public Class CLS_RH_EMP_DOMICILIO
    Inherits CLS_InternalBook
    Public Const m_BookName As String = "RH_EmpDom_Sist"
    Public Shared Function getBookName() As String
        Return "RH_EmpDom_Sist"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_EmpDom_Sist"
        End Get
    End Property
    ''' <summary>
    ''' Builds the collection in display order. On any exception it logs to the console and
    ''' rethrows, so a caller that receives a value receives both fields.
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
                .FieldType = gc_FT_Textbox_Unico
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                ' TabIndex goes 0 then 4 while Coord_Y goes 5 then 25, the same step widths the
                ' other layouts use.
                .TabIndex = 4
            End With
            Coll.Add(fld)

            FieldCollection = Coll

        Catch ex As System.Exception
            Console.WriteLine("CLS_RH_EmpDom_Sist: Error al Consultar" & ex.Message)
            Throw ex
        End Try

        Return FieldCollection

    End Function


End Class
End Namespace
