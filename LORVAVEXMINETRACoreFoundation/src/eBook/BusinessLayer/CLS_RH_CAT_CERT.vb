' Describes the "RH_CatCert_Sist" book. GetTemplateFieldStruct returns a new collection of five
' field definitions, built in display order on each call. The name literal appears in the
' constant, in getBookName and in BookName, and these must match.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Adds only the book name and template builder to CLS_InternalBook and keeps no fields of its
    ''' own.
    ''' </summary>
    Public Class CLS_RH_CAT_CERT
        Inherits CLS_InternalBook
        '
        '----------------------------------------------
        'Sistema: eBook
        'Clase: CLS_RH_CAT_CERT
        'Requerimiento: No.134701 Fecha: 21/10/2011
        'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
        '                  y que guarda la información del catalogo de certificaciones de RH

        '
#Region "Constante"
        ''' <summary>
        ''' Must equal the strings returned by getBookName and BookName below.
        ''' </summary>
        Public Const m_BookName As String = "RH_CatCert_Sist"


        Public Overloads Shared Function getBookName() As String
            Return "RH_CatCert_Sist"
        End Function
#End Region

        Public Overloads ReadOnly Property BookName() As String
            Get
                Return "RH_CatCert_Sist"
            End Get
        End Property

        ''' <summary>
        ''' Layout follows Coord_X 5, Coord_Y = 5 + 20·n, TabIndex = 4·n. The last field,
        ''' RecursoNombre (n = 4), gets Y 85 and TabIndex 16.
        ''' </summary>
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                'Inicializar la colección de definiciones
                Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
                'Inicializar definición de campos
                Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
                '------------------------
                '-- CATALOGO DE RH CERTIFICACIONES
                '------------------------
        '
        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Nombre
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        tmpField.Description = "Nombre"
        ' The key "Titulo_Acreditacion" is shown with the Description "Nombre"; the two are
        ' unrelated strings, so code matching by key must use the FieldName.
        tmpField.FieldName = "Titulo_Acreditacion"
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
        'Descripcion: Descripción Del Estado
        'TabIndex: 12
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 65
        tmpField.Description = "Descripción Del Estado"
        ' The key "Activo" is paired with the Description "Descripción Del Estado". It is one of
        ' the two mandatory fields here, together with Titulo_Acreditacion.
        tmpField.FieldName = "Activo"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 12
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 85
        'Descripcion: Recurso Nombre
        'TabIndex: 16
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        ' RecursoNombre is optional and uses FieldType 1 with Length 50, like the two mandatory
        ' fields. The FieldType 2 fields use Length 250.
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 85
        tmpField.Description = "Recurso Nombre"
        tmpField.FieldName = "RecursoNombre"
        tmpField.FieldType = 1
        tmpField.isMandatory = False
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
                ' Logs to the console and rethrows the same exception to the caller.
                Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
