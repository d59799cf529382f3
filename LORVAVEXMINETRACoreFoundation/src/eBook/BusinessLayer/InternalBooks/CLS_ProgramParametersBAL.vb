' Wraps program-parameter records for the business layer. Every retrieval, save and delete is
' passed to one data-layer object created in the constructor, so ConnectionString must be set
' before any data call runs. Save picks insert or update from the record's Id. The IInternalBook
' members return fixed values. GetTemplateFieldStruct builds the capture-template layout from
' scratch on each call.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' Holds no record state of its own, so one instance can serve many records in turn.
    ''' </summary>
    Public Class CLS_ProgramParametersBAL
        Inherits CLS_InternalBook
        Implements IInternalBook

        ''' <summary>
        ''' Created once in New; every public data method and the ConnectionString property rely on
        ''' it being set.
        ''' </summary>
        Private m_ProgramParametersDAL As CLS_ProgramParametersDAL
        Private m_ConnectionString As String

        ''' <summary>
        ''' Has no storage of its own: both accessors go straight to the data-layer object, so the
        ''' value lives there and must be assigned before the first retrieval or save.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_ProgramParametersDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.m_ProgramParametersDAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Creating the data-layer object here is what lets ConnectionString be assigned right
        ''' after construction; without it the property would hit a null reference.
        ''' </summary>
        Public Sub New()
            m_ProgramParametersDAL = New CLS_ProgramParametersDAL()
        End Sub

#Region " Funciones de recuperación"

        ''' <summary>
        ''' Maps a row the caller has already read into an entity.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_ProgramParametersInfo
            Return Me.m_ProgramParametersDAL.GetEntityObjects(Row)
        End Function

        ''' <summary>
        ''' Looks up one record by Id; for a missing Id the caller gets whatever the data layer
        ''' returns.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_ProgramParametersInfo
            Return Me.m_ProgramParametersDAL.GetEntityObjects(Id)
        End Function

        ''' <summary>
        ''' Looks up a parameter by name within one procedure, so the same name can exist under
        ''' different procedure ids.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Name As String, ByVal ProcedureId As Integer) As CLS_ProgramParametersInfo
            Return Me.m_ProgramParametersDAL.GetEntityObjects(Name, ProcedureId)
        End Function

        ''' <summary>
        ''' Returns every parameter record as a list.
        ''' </summary>
        Public Function GetEntityObjects() As List(Of CLS_ProgramParametersInfo)
            Return Me.m_ProgramParametersDAL.GetEntityObjects()
        End Function

        ''' <summary>
        ''' Unlike the single-record overload that takes an Id, this one returns a list.
        ''' </summary>
        Public Function GetEntityObjectsList(ByVal Id As Integer) As List(Of CLS_ProgramParametersInfo)
            Return Me.m_ProgramParametersDAL.GetEntityObjectsList(Id)
        End Function

#End Region

#Region " Funciones de grabado "

        ''' <summary>
        ''' Zero in the entity's Id marks a record not yet stored. Example: an entity with Id 0 is
        ''' inserted and the new Id from Insert is returned; one with Id 12 is updated and 12 comes
        ''' back.
        ''' </summary>
        Public Function Save(ByVal ProgramParameterInfo As CLS_ProgramParametersInfo) As Integer
            If ProgramParameterInfo.Id = 0 Then
                'Se inserta un nuevo registro en la base de datos y se regresa el Id
                Return Me.m_ProgramParametersDAL.Insert(ProgramParameterInfo)
            Else
                'Se actualiza el registro
                Me.m_ProgramParametersDAL.Update(ProgramParameterInfo)
            End If
            ' Reached only after an update; the caller gets back the Id that was passed in.
            Return ProgramParameterInfo.Id
        End Function

        ''' <summary>
        ''' Passes on the data layer's result for the delete unchanged.
        ''' </summary>
        Public Function Delete(ByVal Id As Int32) As Integer
            Return Me.m_ProgramParametersDAL.Delete(Id)
        End Function

#End Region

#Region " Funciones mandatorias "

        ''' <summary>
        ''' Returns the data layer's help table as it is.
        ''' </summary>
        Public Function GetSimpleTableHelp() As DataTable
            Return Me.m_ProgramParametersDAL.GetSimpleTableHelp()
        End Function

#End Region

        ''' <summary>
        ''' These constants repeat the literals that the IInternalBook properties below return, but
        ''' those properties do not read them, so a change to one must be copied to the other.
        ''' </summary>
        Public Const m_BookName As String = "ProgramParameters"
        Public Const m_BookDescription As String = "Parametros de los programas"
        Public Const m_Version As String = "4.0.4.5"
        Public Const m_FixedTableName As Boolean = True

#Region " IBook members implementation "

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return "ProgramParameters"
            End Get
        End Property

        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return "Parametros de los programas"
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return "4.0.4.5"
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return True
            End Get
        End Property

#End Region

#Region " Funciones base de la plantilla"

        ''' <summary>
        ''' Adds eleven fields in one column at X 5, each 20 units below the last, so field n sits
        ''' at Y = 5 + 20 × (n − 1); the eleventh, MinValue, lands at 5 + 20 × 10 = 205.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

            Dim TempFieldCollection As New CLS_Template_Field_Collection
            Dim TempField As CLS_Template_Fields

            ' A new instance is made before each With block; reusing the previous object would
            ' leave every entry in the collection pointing at the same field.
            TempField = New CLS_Template_Fields
            With TempField
                ' This is the only field with BaseField 1 and TabIndex 0, the only mandatory one,
                ' and the only one that sets no Length.
                .BaseField = 1
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Identificador del programa"
                .FieldName = "ProgramName"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = True
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 0
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 2
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Encabezado de la sección"
                .FieldName = "SectionHead"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Variable"
                .FieldName = "Variable"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Identificador"
                .FieldName = "Identifier"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Parámetro"
                .FieldName = "Parameter"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            ' ParameterType, Lenght, Description, DefaultValue and MinValue use TEXTO with a
            ' non-empty Letter, while the other fields use CADENA with an empty Letter.
            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Tipo de dato"
                .FieldName = "ParameterType"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.TEXTO
                .isMandatory = False
                .Letter = "N"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Nombre"
                .FieldName = "Name"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.CADENA
                .isMandatory = False
                .Letter = String.Empty
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Longitud"
                .FieldName = "Lenght"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.TEXTO
                .isMandatory = False
                .Letter = "I"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Descripción"
                .FieldName = "Description"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.TEXTO
                .isMandatory = False
                .Letter = "#"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 185
                .Description = "Valor por defecto"
                .FieldName = "DefaultValue"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.TEXTO
                .isMandatory = False
                .Letter = "I"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            TempField = New CLS_Template_Fields
            With TempField
                .BaseField = 3
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "Valor mínimo"
                .FieldName = "MinValue"
                .FieldType = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.BaseValidationTypes.TEXTO
                .isMandatory = False
                .Letter = "I"
                .Length = 50
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
            End With
            TempFieldCollection.Add(TempField)

            ' Each call returns its own new collection, so a caller's changes to it do not show up
            ' in later calls.
            Return TempFieldCollection

        End Function

#End Region

    End Class
End Namespace
