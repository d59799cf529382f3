' Supplies the fixed name and the entry-form definition of an internal book derived from
' CLS_InternalBook. The form has four fields laid out top to bottom in one column, and the tab
' order matches the vertical order. The name members shadow the base ones by signature. The shared
' builder creates a new collection on every call, so nothing is shared between callers.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_TABUL
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Returned unchanged by both getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_Tabul_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Each field sits 20 units below the previous one, and its TabIndex is 4 higher. The fourth
    ''' field gets Y = 5 + 3 × 20 = 65 and TabIndex = 3 × 4 = 12. A field appended after it would go
    ''' at Y 85 with TabIndex 16 to keep the pattern.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre de la Tabulación"
                .FieldName = "Descripcion"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' The mandatory fields are the first and the fourth. The two middle fields are
                ' flagged optional.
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

            ' Added last, so Selection_ID follows Inactivo in the returned collection. It is
            ' mandatory and alphanumeric with length 50, the same as the name field.
            objFields = New CLS_Template_Fields
            With objFields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Materia de Selección"
                .FieldName = "Selection_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 12
            End With
            objTemplateFields_List.Add(objFields)

            Return objTemplateFields_List
        Catch ex As Exception
            ' Logs the message to the console and rethrows, so no collection is returned when
            ' construction fails.
            Console.WriteLine("Error in CLS_RH_Tabul_Sist:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function


End Class
End Namespace
