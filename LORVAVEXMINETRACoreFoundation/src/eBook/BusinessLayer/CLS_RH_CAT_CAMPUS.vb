' Describes the "RH_Campus_Sist" book. GetTemplateFieldStruct builds its template, returning a new
' collection of three field definitions on each call. The book name is kept in a constant, a
' shared function and a property that must all hold the same value.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    Public Class CLS_RH_CAT_CAMPUS
        Inherits CLS_InternalBook
        '
        '----------------------------------------------
        'Sistema: eBook
        'Clase: CLS_RH_CAT_CAMPUS
        'Requerimiento: Fecha:18/12/2012
        'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
        '                  y que guarda la información del libro de RH de campus

        '
#Region "Constante"
        ''' <summary>
        ''' Repeated in getBookName and BookName; change all three together.
        ''' </summary>
        Public Const m_BookName As String = "RH_Campus_Sist"

        Public Overloads Shared Function getBookName() As String
            Return "RH_Campus_Sist"
        End Function
#End Region

        Public Overloads ReadOnly Property BookName() As String
            Get
                Return "RH_Campus_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Three fields stacked at Coord_X 5 with Coord_Y 5, 25 and 45 and TabIndex 0, 4 and 8.
        ''' That is, Y = 5 + 20·n and TabIndex = 4·n for n = 0 to 2.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                'Inicializar la colección de definiciones
                Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
                'Inicializar definición de campos
                Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
                '------------------------
                '-- LIBRO DE CAMPUS
                '------------------------
        '
        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Descripcion
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        ' The first field's key is "Campus" but its Description is "Descripcion". The second
        ' field's Description is "Descripción", so the two labels differ only by the accent.
        tmpField.Description = "Descripcion"
        tmpField.FieldName = "Campus"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 0
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 25
        'Descripcion: Descripción
        'TabIndex: 4
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 25
        tmpField.Description = "Descripción"
        tmpField.FieldName = "Descripcion"
        tmpField.FieldType = 2
        tmpField.isMandatory = False
        ' Only the first field is mandatory; Descripcion and Resultados are optional, and both use
        ' Length 250.
        tmpField.Length = 250
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 4
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 45
        'Descripcion: Resultados
        'TabIndex: 8
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 45
        tmpField.Description = "Resultados"
        tmpField.FieldName = "Resultados"
        tmpField.FieldType = 2
        tmpField.isMandatory = False
        tmpField.Length = 250
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 8
        '
        TemplateFieldStruct.Add(tmpField)
        '
        Return TemplateFieldStruct
            Catch ex As Exception
                ' Logs the message and rethrows, so callers never receive a partly filled
                ' collection.
                Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
