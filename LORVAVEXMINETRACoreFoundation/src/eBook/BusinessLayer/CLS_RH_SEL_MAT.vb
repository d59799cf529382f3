' Defines an internal book with a fixed name and the three-field entry form used for it,
' inheriting from CLS_InternalBook. The shared getBookName function and the instance BookName
' property both return the same constant. Overloads makes them shadow the base members of the same
' signature rather than override them. GetTemplateFieldStruct holds no state, and each call
' creates and fills a new collection.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports LORVAVEX.MINETRA.CoreFoundation.LogicLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_SEL_MAT
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Compile-time constant that is read by the two name accessors and also used as the first
    ''' field's name below.
    ''' </summary>
    Public Const m_BookName As String = "RH_SelMat_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre de Materia de Selección"
                ' The first field's name comes from the book-name constant rather than a literal,
                ' so renaming m_BookName also renames this field.
                .FieldName = m_BookName
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' This field and the next are both mandatory. Only the third field, the memo, is
                ' optional.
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
                .Description = "Evaluación del Conocimiento"
                .FieldName = "Evaluacion_Conocimiento"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                .isMandatory = True
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            objTemplateFields_List.Add(objFields)

            objFields = New CLS_Template_Fields
            With objFields
                ' Y positions advance 5, 25, 45 while TabIndex advances 0, 4, 8, which keeps
                ' visual order and tab order the same.
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Comentarios"
                .FieldName = "Comentarios"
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
            ' Any exception is logged with the class and method name and then rethrown, so callers
            ' see the failure instead of an incomplete list.
            Console.WriteLine("Error in CLS_RH_SEL_MAT:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function


End Class
End Namespace
