' Describes one internal book, known by a fixed name, and the layout of its entry form. The class
' inherits CLS_InternalBook, and its name accessors and field builder are declared Overloads, so
' they shadow base members of the same signature instead of overriding them: a call made through a
' CLS_InternalBook reference reaches the base version. GetTemplateFieldStruct is shared and keeps
' no state. Each call builds a fresh collection of three field definitions, so a caller can change
' the result without affecting later calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_RELBEN
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Single source for the book name. Both getBookName and BookName return this value, so
    ''' changing it here changes both.
    ''' </summary>
    Public Const m_BookName As String = "RH_RelBen_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' The fields are stacked in one column 20 units apart starting at Y 5, and TabIndex rises by 4
    ''' per field. This gives positions 5, 25 and 45 with tab stops 0, 4 and 8, so tab order follows
    ''' vertical order.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre de la Relación de Beneficio"
                .FieldName = "Description"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' Only this first field is flagged mandatory. The two fields after it are flagged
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
            ' The failure is written to the console and then rethrown, so the caller still gets
            ' the exception and never receives a partly filled list.
            Console.WriteLine("Error in CLS_RH_PERFIL:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function

End Class
End Namespace
