' Declares an internal book with a fixed name and produces the three-field layout of its entry
' form, inheriting from CLS_InternalBook. The shared getBookName function and the instance
' BookName property both return the same constant. Because they are marked Overloads, they hide
' the base members with matching signatures. GetTemplateFieldStruct uses no shared state and
' returns a freshly built collection each call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_TIPOS_PERIODOS
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Both name accessors return this constant, so they cannot disagree.
    ''' </summary>
    Public Const m_BookName As String = "RH_Tipos_Per_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Builds three fields in one column at X 5. Y goes 5, 25, 45 and TabIndex goes 0, 4, 8, so
    ''' moving through fields with Tab follows their on-screen order.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre del Tipo de Periodo"
                .FieldName = "Tipo_Periodo_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' The only mandatory field in this form.
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            objTemplateFields_List.Add(objFields)

            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Comentarios"
                .FieldName = "Comentarios"
                .FieldType = DATA_TYPE_MEMO
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            objTemplateFields_List.Add(objFields)

            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Inactivo"
                .FieldName = "Inactivo"
                .FieldType = DATA_TYPE_MEMO
                .isMandatory = False
                .Length = 250
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            objTemplateFields_List.Add(objFields)

            Return objTemplateFields_List
        Catch ex As Exception
            ' Writes the error to the console and rethrows, so a failure reaches the caller
            ' instead of a partial list.
            Console.WriteLine("Error in CLS_RH_TIPOS_PERIODOS:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function

End Class
End Namespace
