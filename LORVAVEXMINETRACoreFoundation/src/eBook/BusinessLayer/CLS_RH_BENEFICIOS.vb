' Describes the "RH_Beneficios_Sist" book. The name is exposed three ways: as a constant, as a
' shared function and as an instance property. GetTemplateFieldStruct builds that book's template
' as an ordered list of field definitions. It fills one CLS_Template_Fields per field, adds each
' to a new CLS_Template_Field_Collection and returns the collection. Nothing is cached, so every
' call builds and returns a separate collection, and no call order is required.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Adds nothing to CLS_InternalBook beyond the book name and the template definition; it
    ''' declares no instance fields of its own.
    ''' </summary>
    Public Class CLS_RH_BENEFICIOS
        Inherits CLS_InternalBook
        '
        '----------------------------------------------
        'Sistema: eBook
        'Clase: CLS_RH_BENEFICIOS
        'Requerimiento: Fecha: 25/02/2013
        'Descripcion: Clase que extiende la clase eBook.BusinessLayer.CLS_InternalBook
        '                  y que guarda la información de la plantilla Beneficios En RH

        '
#Region "Constante"
        ''' <summary>
        ''' The literal "RH_Beneficios_Sist" is repeated here, in getBookName and in BookName, so
        ''' all three must be changed together or callers reading different members will see
        ''' different names.
        ''' </summary>
        Public Const m_BookName As String = "RH_Beneficios_Sist"

        ''' <summary>
        ''' Shared, so callers can get the name as CLS_RH_BENEFICIOS.getBookName() without creating
        ''' an instance.
        ''' </summary>
        Public Overloads Shared Function getBookName() As String
            Return "RH_Beneficios_Sist"
        End Function
#End Region

        ''' <summary>
        ''' Declared Overloads rather than Overrides, so which BookName runs depends on the declared
        ''' type of the reference, not on the object's runtime type.
        ''' </summary>
        Public Overloads ReadOnly Property BookName() As String
            Get
                Return "RH_Beneficios_Sist"
            End Get
        End Property

        '25/02/2013
        Public Shared Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            ' Fields sit in one column at Coord_X 5. The n-th field, counting from 0, gets Coord_Y
            ' = 5 + 20·n and TabIndex = 4·n. For example, UnidadEjecutora is n = 9, giving Y 185
            ' and TabIndex 36. A field appended in the same pattern would take Y 205 and TabIndex
            ' 40.
            Try
                'Inicializar la colección de definiciones
                Dim TemplateFieldStruct As New eBook.BusinessLayer.CLS_Template_Field_Collection
                'Inicializar definición de campos
                Dim tmpField As New eBook.BusinessLayer.CLS_Template_Fields
                '------------------------
                '-- Beneficios En RH
                '------------------------
        '
        'Coord_X: 5  Coord_Y: 5
        'Descripcion: Nombre
        'TabIndex: 0
        '
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 5
        tmpField.Description = "Nombre"
        tmpField.FieldName = "Nombre"
        tmpField.FieldType = 1
        ' Only Nombre and Descripcion are mandatory in this template; the other eight fields set
        ' isMandatory to False.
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
        ' A new CLS_Template_Fields is created before each field is filled in. If Add keeps the
        ' reference it is given, these assignments still cannot alter an entry already in the
        ' collection.
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 25
        ' Description holds the accented text while FieldName holds the unaccented one; they are
        ' set independently, so one can change without touching the other.
        tmpField.Description = "Descripción"
        tmpField.FieldName = "Descripcion"
        tmpField.FieldType = 1
        tmpField.isMandatory = True
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 4
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 45
        'Descripcion: Monto
        'TabIndex: 8
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 45
        tmpField.Description = "Monto"
        tmpField.FieldName = "Monto"
        tmpField.FieldType = 10
        tmpField.isMandatory = False
        tmpField.Length = 50
        ' Monto and TelContacto are the only fields here with a non-empty Letter ("$" and "#"),
        ' and both are also the only ones set to FieldType 10.
        tmpField.Letter = "$"
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 8
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 65
        'Descripcion: Gasto Necesario
        'TabIndex: 12
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 65
        tmpField.Description = "Gasto Necesario"
        ' FieldName is the Description "Gasto Necesario" with its space removed.
        tmpField.FieldName = "GastoNecesario"
        tmpField.FieldType = 2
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
        'Descripcion: Compartido
        'TabIndex: 16
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 85
        tmpField.Description = "Compartido"
        tmpField.FieldName = "Compartido"
        tmpField.FieldType = 2
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 16
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 105
        'Descripcion: Estatus
        'TabIndex: 20
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 105
        tmpField.Description = "Estatus"
        tmpField.FieldName = "Estatus"
        tmpField.FieldType = 4
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 20
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 125
        'Descripcion: contacto
        'TabIndex: 24
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 125
        tmpField.Description = "contacto"
        tmpField.FieldName = "contacto"
        tmpField.FieldType = 4
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 24
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 145
        'Descripcion: Telefono de Contacto
        'TabIndex: 28
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 145
        ' Description is set to just "Telefono", while the field's key is "TelContacto".
        tmpField.Description = "Telefono"
        tmpField.FieldName = "TelContacto"
        tmpField.FieldType = 10
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = "#"
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 28
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 165
        'Descripcion: E-Mail de Contacto
        'TabIndex: 32
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 165
        tmpField.Description = "E-Mail"
        tmpField.FieldName = "EMail"
        tmpField.FieldType = 2
        tmpField.isMandatory = False
        tmpField.Length = 50
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 32
        '
        TemplateFieldStruct.Add(tmpField)
        '
        'Coord_X: 5  Coord_Y: 185
        'Descripcion: UnidadEjecutora
        'TabIndex: 36
        '
        tmpField = New eBook.BusinessLayer.CLS_Template_Fields
        tmpField.Coord_X = 5
        tmpField.Coord_Y = 185
        tmpField.Description = "UnidadEjecutora"
        tmpField.FieldName = "UnidadEjecutora"
        tmpField.FieldType = 2
        tmpField.isMandatory = False
        ' UnidadEjecutora is the only field in this template with Length 250; the other nine use
        ' 50.
        tmpField.Length = 250
        tmpField.Letter = String.Empty
        tmpField.Read_Only = False
        tmpField.SectionType = "E"
        tmpField.TabIndex = 36
        '
        TemplateFieldStruct.Add(tmpField)
        '
        Return TemplateFieldStruct
            Catch ex As Exception
                ' On any failure the message is written to the console and the exception is thrown
                ' again, so the caller still receives it and never gets a partly built collection.
                Console.WriteLine("getTemplateFieldStruct_Error: " & ex.Message)
                Throw ex
            End Try
        End Function

    End Class
End Namespace
