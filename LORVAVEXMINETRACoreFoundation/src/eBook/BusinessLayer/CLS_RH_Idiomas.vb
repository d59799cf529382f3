' Defines the language book: its name and a three-field entry template. The fields are a key, a
' language name and a notes field. The name is exposed as the bare m_BookName key and as
' "key|label" text from getBookName and BookName, so these copies must stay identical.
' GetTemplateFieldStruct is Shared and stateless, so it can be called without an instance.
Namespace eBook.BusinessLayer
Public Class CLS_RH_Idiomas : Inherits CLS_InternalBook
    ''' <summary>
    ''' Key part of the name; the two members below return it followed by a bar and the display
    ''' label.
    ''' </summary>
    Public Const m_BookName As String = "RH_Idiomas_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Idiomas_Sist|Libro de Idiomas"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Idiomas_Sist|Libro de Idiomas"
        End Get
    End Property
    ''' <summary>
    ''' Each field sits 20 lower on Coord_Y and 4 higher on TabIndex than the one before. For
    ''' example, the third field is at Y 5 + 2*20 = 45 with tab 0 + 2*4 = 8, so a field added later
    ''' would go at Y 65, tab 12.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Try
            Dim oCol As New CLS_Template_Field_Collection
            Dim o As New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "RH_Idiomas_Sist_ID|Clave Idioma"
                .FieldName = ("RH_Idiomas_Sist_ID")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 0
            End With
            oCol.Add(o)
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "RH_Idiomas_Sist|Nombre del Idioma"
                .FieldName = ("RH_Idiomas_Sist")
                ' From here on the fields are optional Character_Extended fields of length 250;
                ' only the key above is mandatory.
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
                ' This description has no bar-separated label, unlike the two above.
                .Description = "RH_Idiomas_Sist_Obs"
                .FieldName = ("RH_Idiomas_Sist_Obs")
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
            ' Logs to the console and rethrows the same exception object; no collection is
            ' returned on this path.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
