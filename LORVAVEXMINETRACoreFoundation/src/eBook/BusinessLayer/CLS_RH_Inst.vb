' Defines the institutions book: its name and a three-field entry template with an identifier, an
' institution name and notes. The m_BookName key, getBookName and BookName carry the same name
' text, and the last two return "key|label". GetTemplateFieldStruct builds every field from
' literals, so each call yields an equal but separate collection. Other layers read the fields'
' order and positions from that collection.
Namespace eBook.BusinessLayer
Public Class CLS_RH_Inst : Inherits CLS_InternalBook
    ''' <summary>
    ''' Must equal the text before the bar in getBookName and BookName.
    ''' </summary>
    Public Const m_BookName As String = "RH_Inst_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Inst_Sist|Libro de Instituciones"
    End Function

    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Inst_Sist|Libro de Instituciones"
        End Get
    End Property
    ''' <summary>
    ''' Fields are laid out top to bottom: Coord_Y 5, 25, 45 and TabIndex 0, 4, 8, a step of 20 and
    ''' 4 per field.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "RH_Inst_Sist_ID|Identificador"
                .FieldName = ("RH_Inst_Sist_ID")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            oCol.Add(o)
            ' Creates a fresh object before each block so the values set next start from the
            ' type's defaults.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "RH_Inst_Sist|Nombre de la Institución"
                .FieldName = ("RH_Inst_Sist")
                ' Name and notes are optional Character_Extended fields of length 250, while the
                ' identifier above is a mandatory Character field of 50.
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "RH_Inst_Sist_Obs"
                .FieldName = ("RH_Inst_Sist_Obs")
                .FieldType = E_FIELD_TYPES.Character_Extended
                .isMandatory = False
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 8
            End With
            oCol.Add(o)

            Return oCol
        Catch _Exception As Exception
            ' Console output followed by a rethrow; the caller must handle the exception.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function

End Class
End Namespace
