' Names an internal book and describes its entry form, inheriting from CLS_InternalBook. The
' shared getBookName function and the BookName property both return one constant, and both shadow
' the base members with the same signature. GetTemplateFieldStruct is shared and stateless. It
' assembles three field definitions into a new collection on every call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.ModelLayer

Namespace eBook.BusinessLayer

Public Class CLS_RH_TIPOS_BENEFICIO
    Inherits CLS_InternalBook

    ''' <summary>
    ''' Returned by both getBookName and BookName, so this is the only place the name is set.
    ''' </summary>
    Public Const m_BookName As String = "RH_Tipos_Ben_Sist"

    Public Overloads Shared Function getBookName() As String
        Return m_BookName
    End Function

    Public Overloads ReadOnly Property BookName() As String
        Get
            Return m_BookName
        End Get
    End Property
    ''' <summary>
    ''' Each call builds a new list in this order: Tipo_Beneficio_ID at Y 5 with TabIndex 0, then
    ''' Comentarios at Y 25 with TabIndex 4, then Inactivo at Y 45 with TabIndex 8, all with section
    ''' type E.
    ''' </summary>
    Public Overloads Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim objTemplateFields_List As New CLS_Template_Field_Collection
        Try

            Dim objFields As New CLS_Template_Fields

            With objFields
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Nombre del Tipo de Beneficio"
                .FieldName = "Tipo_Beneficio_ID"
                .FieldType = DATA_TYPE_ALPHANUMERIC
                ' Only this first field is required. The other two are flagged optional.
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
            ' The error is printed to the console and rethrown to the caller, and nothing is
            ' returned.
            Console.WriteLine("Error in CLS_RH_TIPOS_BENEFICIO:getTemplateFiledStruct:" & ex.Message)
            Throw ex
        End Try
    End Function

End Class
End Namespace
