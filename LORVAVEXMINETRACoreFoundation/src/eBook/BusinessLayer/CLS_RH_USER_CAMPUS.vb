' Names an internal book and defines a two-field entry form, inheriting from CLS_InternalBook. The
' name function and name property return one constant and shadow the base members of the same
' signature. GetTemplateFieldStruct builds a new collection per call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_USER_CAMPUS
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Shared by getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_UserCampus_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Only two fields are built here, CNF_Employee_ID at Y 5 with TabIndex 0 and CNF_Campus_ID at
    ''' Y 25 with TabIndex 4. There is no Comentarios or Inactivo field.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Empleado Minetra"
                .FieldName = "CNF_Employee_ID"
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
                .FieldName = "CNF_Campus_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' Like the first field, this one is mandatory and alphanumeric with length 50.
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
            ' Logs to the console and rethrows.
            Console.WriteLine("Error in CLS_RH_USER_CAMPUS:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function


End Class
End Namespace
