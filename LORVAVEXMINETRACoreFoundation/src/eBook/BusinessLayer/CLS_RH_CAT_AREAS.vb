' Describes the "RH_CatArea_Sist" book and builds its template. GetTemplateFieldStruct returns
' five field definitions, created one by one and added in display order to a new collection on
' each call. The book name is repeated as a constant, a shared function and a property, and these
' must stay identical.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Holds no state of its own; everything it adds to CLS_InternalBook is the book name and the
    ''' template builder.
    ''' </summary>
    Public Class CLS_RH_CAT_AREAS
    Inherits CLS_InternalBook
    '
    '----------------------------------------------
    'Sistema: eBook
    'Clase: CLS_RH_CAT_AREAS
    'Requerimiento: Fecha: 12/02/2013
    'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
    '                  y que guarda la información de la plantilla Catalogo de Areas

    '
#Region "Constante"
    ''' <summary>
    ''' Same literal as getBookName and BookName below; all three must change together.
    ''' </summary>
    Public Const m_BookName As String = "RH_CatArea_Sist"

    Public Overloads Shared Function getBookName() As String
      Return "RH_CatArea_Sist"
    End Function
#End Region

    Public Overloads ReadOnly Property BookName() As String
      Get
        Return "RH_CatArea_Sist"
      End Get
    End Property

    ''' <summary>
    ''' Fields follow the column pattern Coord_X 5, Coord_Y = 5 + 20·n, TabIndex = 4·n. The fifth
    ''' field, RecursoEstado (n = 4), therefore gets Y 85 and TabIndex 16.
    ''' </summary>
    Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
      Try
        'Inicializar la colección de definiciones
        Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
        'Inicializar definición de campos
        Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
        '------------------------
        '       CATALOGO DE AREAS
        '------------------------

        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Área
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        tmpField.Description = "Área"
        tmpField.FieldName = "Area"
        tmpField.FieldType = 1
        ' Area and RecursoEstado are the only two mandatory fields in this template.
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
        ' Descripcion and Resultados use FieldType 2 with Length 250, while the three other fields
        ' use FieldType 1 with Length 50.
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
        'Coord_X: 5  Coord_Y: 65
        'Descripcion: Nombre de Recurso
        'TabIndex: 12
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 65
        tmpField.Description = "Nombre de Recurso"
        ' The FieldName "RecursoNombre" differs from its Description "Nombre de Recurso", so
        ' lookups by key must use the FieldName.
        tmpField.FieldName = "RecursoNombre"
        tmpField.FieldType = 1
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 12
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 85
        'Descripcion: Estado
        'TabIndex: 16
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 85
        tmpField.Description = "Estado"
        tmpField.FieldName = "RecursoEstado"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 16
        '
        TemplateFieldStruct.Add(tmpField)
        '
        Return TemplateFieldStruct
      Catch ex As Exception
        ' The error is logged to the console and rethrown, so a failure while building still
        ' reaches the caller.
        Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
        Throw ex
      End Try
    End Function

  End Class
End Namespace
