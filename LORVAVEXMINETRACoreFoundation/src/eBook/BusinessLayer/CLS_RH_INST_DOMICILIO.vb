' Defines the address book of the internal book system: its name and a two-field entry template
' with an identifier and an institution. The name appears three times and the copies must match.
' m_BookName holds the key alone. getBookName and BookName both return "key|label" text.
Namespace eBook.BusinessLayer
Public Class CLS_RH_INST_DOMICILIO : Inherits CLS_InternalBook
    ''' <summary>
    ''' Holds the key only. getBookName and BookName repeat it before the bar, so renaming the book
    ''' means editing all three.
    ''' </summary>
    Public Const m_BookName As String = "RH_Inst_Dom_Sist"
    Public Shared Function getBookName() As String
        Return "RH_Inst_Dom_Sist|Libro de Direcciones Únicas"
    End Function
    Public ReadOnly Property BookName() As String
        Get
            Return "RH_Inst_Dom_Sist|Libro de Direcciones Únicas"
        End Get
    End Property
    ''' <summary>
    ''' Builds a new collection on every call, so callers never share one. Both fields are mandatory
    ''' Character fields of length 50, placed at Coord_X 5.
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
            ' A new object is needed here, because setting properties on o again would edit the
            ' field object just added.
            o = New CLS_Template_Fields()
            With o
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "RH_Inst_Dom_Sist|Institución"
                .FieldName = ("RH_Inst_Dom_Sist")
                .FieldType = E_FIELD_TYPES.Character
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 4
            End With
            oCol.Add(o)
            Return oCol
        Catch _Exception As Exception
            ' Writes the message to the console, then rethrows, so the caller still sees the
            ' failure and gets no partial template.
            System.Console.WriteLine("PRO_NOM_Puestos.getTemplateFieldstruct() :: " & _Exception.Message)
            Throw _Exception
        End Try
    End Function
End Class
End Namespace
