' Names an internal book and defines a two-field entry form, inheriting from CLS_InternalBook.
' Both name accessors return the same constant and shadow base members with matching signatures.
' GetTemplateFieldStruct returns a newly built collection on every call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_USER_SECC
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Returned by both getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_UserSecc_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Two fields only, both mandatory and alphanumeric with length 50: Secc_Code at Y 5 with
    ''' TabIndex 0, then CNF_Campus_ID at Y 25 with TabIndex 4.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre del Empleado"
                .FieldName = "Secc_Code"
                .FieldType = DATA_TYPE_ALPHANUMERIC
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
                .Description = "Campus"
                ' The same field name as in the RH_UserCampus_Sist form, with identical settings.
                .FieldName = "CNF_Campus_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            objTemplateFields_List.Add(objFields)

            Return objTemplateFields_List
        Catch ex As Exception
            ' The error is logged and rethrown.
            Console.WriteLine("Error in CLS_RH_USER_SECC:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function


End Class
End Namespace
