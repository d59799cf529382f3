' Wraps a data-layer header/detail import configuration as an internal book: it loads that
' configuration, sorts its field-configuration rows into three relation lists by config type, and
' rebuilds those rows when writing back. Loading goes through the constructors into setData, which
' copies the book ids and places ARGUMENT, VALUE and FILTER rows into header, detail and source
' relations. Save, UpdateBook and Delete all act on the same held data-layer object, so a loaded
' or saved instance reuses it. validadte must pass before Save or UpdateBook touch that object. A
' shared FindBy builds a filter from non-default ids and wraps each match, and
' GetTemplateFieldStruct describes the template fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.Enumeraciones
Namespace eBook.BusinessLayer.InternalBooks
Partial Public Class CLS_HEADERDETAILBOOKIMPORT
    Inherits CLS_InternalBook
    Implements IInternalBook

    'Esto para garantizar la conexión entre capas por razones de mantenimiento del código y definición de estándares
    Private m_Config As CLS_HEADERDETAIL_IMPORT
    ''' <summary>
    ''' Backing lists for the three relation kinds. They stay Nothing until setData finds a matching
    ''' row or a property getter runs, which matters because validadte reads these fields directly
    ''' and treats Nothing as empty.
    ''' </summary>
    Private m_HeaderFieldRelations As List(Of CLS_FIELDRELATION)
    Private m_DetailFieldRelations As List(Of CLS_FIELDRELATION)
    Private m_SourceRelationships As List(Of CLS_FIELDRELATION)
    ''' <summary>
    ''' Public constant returned by FixedHeaderTable; as a Const it is the same for every instance.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True

#Region "Constructors"
    ''' <summary>
    ''' Leaves every id at 0 and holds no data-layer object, so a later Save inserts a new record.
    ''' FindBy also uses an instance made this way as its reference for default values.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Loads by id: the id goes to the data-layer constructor, and the resulting object is unpacked
    ''' through setData.
    ''' </summary>
    Sub New(ByVal Id As Integer)
        Me.setData(Id)
    End Sub

    ''' <summary>
    ''' Wraps an already loaded data-layer object without another lookup; FindBy uses this for each
    ''' result. Passing Nothing throws.
    ''' </summary>
    Sub New(ByVal Config As CLS_HEADERDETAIL_IMPORT)
        Me.setData(Config)
    End Sub
#End Region

#Region "Propertys"
    Public Property Id As Integer
    Public Property HeaderBook As Integer
    Public Property DetailBook As Integer

    Public Property ImportBook As Integer

    ''' <summary>
    ''' The getter creates an empty list on first read, so callers can Add straight away. Assigning
    ''' Nothing clears the field, and the next read creates a fresh empty list.
    ''' </summary>
    Public Property HeaderFieldRelations As List(Of CLS_FIELDRELATION)
        Get
            If m_HeaderFieldRelations Is Nothing Then
                m_HeaderFieldRelations = New List(Of CLS_FIELDRELATION)
            End If
            Return m_HeaderFieldRelations
        End Get
        Set(ByVal value As List(Of CLS_FIELDRELATION))
            If m_HeaderFieldRelations Is Nothing Then
                m_HeaderFieldRelations = New List(Of CLS_FIELDRELATION)
            End If
            m_HeaderFieldRelations = value
        End Set
    End Property

    ''' <summary>
    ''' Detail relations are stored as rows of type VALUE; unlike the header and source lists,
    ''' validadte allows this list to be empty.
    ''' </summary>
    Public Property DetailFieldRelations As List(Of CLS_FIELDRELATION)
        Get
            If m_DetailFieldRelations Is Nothing Then
                m_DetailFieldRelations = New List(Of CLS_FIELDRELATION)
            End If
            Return m_DetailFieldRelations
        End Get
        Set(ByVal value As List(Of CLS_FIELDRELATION))
            If m_DetailFieldRelations Is Nothing Then
                m_DetailFieldRelations = New List(Of CLS_FIELDRELATION)
            End If
            m_DetailFieldRelations = value
        End Set
    End Property

    ''' <summary>
    ''' Source relations are stored as rows of type FILTER; validadte requires at least one before
    ''' saving.
    ''' </summary>
    Public Property SourceRelationships As List(Of CLS_FIELDRELATION)
        Get
            If m_SourceRelationships Is Nothing Then
                m_SourceRelationships = New List(Of CLS_FIELDRELATION)
            End If
            Return m_SourceRelationships
        End Get
        Set(ByVal value As List(Of CLS_FIELDRELATION))
            If m_SourceRelationships Is Nothing Then
                m_SourceRelationships = New List(Of CLS_FIELDRELATION)
            End If
            m_SourceRelationships = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed identifier returned through IInternalBook, equal to the class name text.
    ''' </summary>
    Public Overloads ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return "CLS_HEADERDETAILBOOKIMPORT"
        End Get
    End Property

    Public Overloads ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Flujo Importacion"
        End Get
    End Property
#End Region


#Region "Data Loading"
    ''' <summary>
    ''' Any failure, including one from the data-layer constructor, is written to the console and
    ''' rethrown, so the calling constructor fails too.
    ''' </summary>
    Private Sub setData(ByVal Id As Integer)
        Try
            Me.m_Config = New CLS_HEADERDETAIL_IMPORT(Id)
            Me.setData(Me.m_Config)
        Catch ex As Exception
            Console.WriteLine("Error Get Object Constructor: " & ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies the four ids and distributes field rows by config type. Rows are appended to whatever
    ''' the lists already hold; this method only runs from constructors, so the lists start empty.
    ''' </summary>
    Private Sub setData(ByVal Config As CLS_HEADERDETAIL_IMPORT)
        Try
            If Config IsNot Nothing Then
                Me.m_Config = Config

                DetailBook = Config.DetailBook
                HeaderBook = Config.HeaderBook
                Id = Config.Id
                ImportBook = Config.ImportBook
                ' An empty or missing FieldConfig leaves all three lists Nothing, so validadte
                ' rejects a Save until header and source relations are added.
                If Config.FieldConfig IsNot Nothing AndAlso Config.FieldConfig.Count > 0 Then
                    For Each field As CLS_HeaderDetailImportFieldConfiguration In Config.FieldConfig
                        If field IsNot Nothing Then
                            ' ConfigType is trimmed and uppercased before matching, so " filter "
                            ' and "Filter" both land in the source list. Other types and Nothing
                            ' rows are skipped silently. Example: ConfigType "Argument " with
                            ' SourceField "A" and TargetField "B" becomes relation A→B in
                            ' HeaderFieldRelations.
                            Select Case field.ConfigType.Trim.ToUpper
                                Case "ARGUMENT"
                                    If Me.m_HeaderFieldRelations Is Nothing Then Me.m_HeaderFieldRelations = New List(Of CLS_FIELDRELATION)
                                    Dim fr As New CLS_FIELDRELATION
                                    fr.SourceField = field.SourceField
                                    fr.TargetField = field.TargetField
                                    Me.m_HeaderFieldRelations.Add(fr)
                                Case "VALUE"
                                    If Me.m_DetailFieldRelations Is Nothing Then Me.m_DetailFieldRelations = New List(Of CLS_FIELDRELATION)
                                    Dim fr As New CLS_FIELDRELATION
                                    fr.SourceField = field.SourceField
                                    fr.TargetField = field.TargetField
                                    Me.m_DetailFieldRelations.Add(fr)
                                Case "FILTER"
                                    If Me.m_SourceRelationships Is Nothing Then Me.m_SourceRelationships = New List(Of CLS_FIELDRELATION)
                                    Dim fr As New CLS_FIELDRELATION
                                    fr.SourceField = field.SourceField
                                    fr.TargetField = field.TargetField
                                    Me.m_SourceRelationships.Add(fr)
                            End Select
                        End If
                    Next
                End If
            Else
                ' Thrown inside the Try, so it is also logged by the Catch below before reaching
                ' the caller.
                Throw New Exception("Config is not defined")
            End If
        Catch ex As Exception
            Console.WriteLine("Error Get Object Constructor: " & ex.Message)
            Throw ex
        End Try
    End Sub
#End Region

#Region "Class Methods"
    ''' <summary>
    ''' Writes the current state back to the data-layer object and persists it. validadte either
    ''' returns True or throws, so invalid data surfaces as an exception, not a return value.
    ''' FieldConfig is replaced by a new list each time, so relations removed here disappear from
    ''' the saved set. Rows are rebuilt in the order header, detail, filter, mirroring the mapping
    ''' setData reads.
    ''' </summary>
    Public Function Save() As Integer
        Dim c As CLS_HEADERDETAIL_IMPORT
        Try
            If Me.validadte Then
                ' A new data-layer object is created only for instances built without one. It is
                ' then kept, so Delete also works after a first Save.
                If Me.m_Config Is Nothing Then Me.m_Config = New CLS_HEADERDETAIL_IMPORT

                c = Me.m_Config
                c.DetailBook = DetailBook
                c.HeaderBook = HeaderBook
                c.Id = Id
                c.ImportBook = ImportBook
                c.FieldConfig = New List(Of CLS_HeaderDetailImportFieldConfiguration)
                Dim fr_h As CLS_HeaderDetailImportFieldConfiguration
                ' The list needs no Nothing check here because validadte has already required at
                ' least one header relation.
                For Each fr In Me.m_HeaderFieldRelations
                    If fr IsNot Nothing Then
                        'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                        fr_h = New CLS_HeaderDetailImportFieldConfiguration
                        fr_h.ConfigType = "ARGUMENT"
                        fr_h.SourceField = fr.SourceField
                        fr_h.TargetField = fr.TargetField
                        c.FieldConfig.Add(fr_h)
                    End If
                Next

                If Me.m_DetailFieldRelations IsNot Nothing Then
                    For Each fr In Me.m_DetailFieldRelations
                        If fr IsNot Nothing Then
                            'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                            fr_h = New CLS_HeaderDetailImportFieldConfiguration
                            fr_h.ConfigType = "VALUE"
                            fr_h.SourceField = fr.SourceField
                            fr_h.TargetField = fr.TargetField
                            c.FieldConfig.Add(fr_h)
                        End If
                    Next
                End If

                If Me.SourceRelationships IsNot Nothing Then
                    For Each fr In Me.SourceRelationships
                        If fr IsNot Nothing Then
                            'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                            fr_h = New CLS_HeaderDetailImportFieldConfiguration
                            fr_h.ConfigType = "FILTER"
                            fr_h.SourceField = fr.SourceField
                            fr_h.TargetField = fr.TargetField
                            c.FieldConfig.Add(fr_h)
                        End If
                    Next
                End If

                ' Id 0 means not yet stored. Insert returns the new id, which is written back so a
                ' second Save on the same instance goes through Update. Example: a new instance
                ' inserts and gets 12, and the next Save calls Update with Id 12.
                If Id = 0 Then
                    Dim inserted As Integer = c.Insert()
                    Id = inserted
                    Return inserted
                Else
                    Return c.Update()
                End If

            End If
        Catch ex As Exception
            Console.WriteLine("Error Save: " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the data layer's DeleteLogic on the held object. It returns -1 without touching
    ''' storage when the instance was neither loaded nor saved.
    ''' </summary>
    Public Function Delete() As Integer
        Dim valor As Integer
        Try
            If Me.m_Config IsNot Nothing Then
                valor = Me.m_Config.DeleteLogic
            Else
                valor = -1
            End If
        Catch ex As Exception
            Console.WriteLine("Error Delete Object: " & ex.Message)
            Throw ex
        End Try
        Return valor
    End Function

    ''' <summary>
    ''' Returns True or throws; each failed rule raises its own message, which is logged and
    ''' rethrown. All three book ids must be positive, and at least one header and one source
    ''' relation must exist; detail relations are optional. The message for the source list speaks
    ''' of target relationships.
    ''' </summary>
    Private Function validadte() As Boolean
        Try
            If Me.HeaderBook <= 0 Then
                Throw New Exception("Header Book is not selected")
            End If

            If Me.DetailBook <= 0 Then
                Throw New Exception("Detail Book is not selected")
            End If

            If Me.ImportBook <= 0 Then
                Throw New Exception("Import Book is not selected")
            End If


            ' Reads the backing fields rather than the properties, so a list that was never
            ' created or assigned counts as empty here.
            If Me.m_HeaderFieldRelations Is Nothing OrElse Me.m_HeaderFieldRelations.Count <= 0 Then
                Throw New Exception("Header Field Relations has no items defined.")
            End If

            If Me.m_SourceRelationships Is Nothing OrElse Me.m_SourceRelationships.Count <= 0 Then
                Throw New Exception("Target Relationships has no items defined.")
            End If


            Return True
        Catch ex As Exception
            Console.WriteLine("The object can't be saved: " & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the same validation and FieldConfig rebuild as Save, but ends in the data layer's
    ''' UpdateBook with the caller's flag instead of Insert or Update. It therefore never assigns a
    ''' new Id.
    ''' </summary>
    Public Function UpdateBook(ByVal TruncateBookTables As Boolean) As Integer
        Dim c As CLS_HEADERDETAIL_IMPORT
        Try
            If Me.validadte Then
                If Me.m_Config Is Nothing Then Me.m_Config = New CLS_HEADERDETAIL_IMPORT

                c = Me.m_Config
                c.DetailBook = DetailBook
                c.HeaderBook = HeaderBook
                c.Id = Id
                c.ImportBook = ImportBook
                c.FieldConfig = New List(Of CLS_HeaderDetailImportFieldConfiguration)
                Dim fr_h As CLS_HeaderDetailImportFieldConfiguration
                For Each fr In Me.m_HeaderFieldRelations
                    If fr IsNot Nothing Then
                        'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                        fr_h = New CLS_HeaderDetailImportFieldConfiguration
                        fr_h.ConfigType = "ARGUMENT"
                        fr_h.SourceField = fr.SourceField
                        fr_h.TargetField = fr.TargetField
                        c.FieldConfig.Add(fr_h)

                    End If
                Next

                ' Iterates through the properties, whose getters create empty lists when needed,
                ' so no Nothing check is required as in Save.
                For Each fr In Me.DetailFieldRelations
                    If fr IsNot Nothing Then
                        'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                        fr_h = New CLS_HeaderDetailImportFieldConfiguration
                        fr_h.ConfigType = "VALUE"
                        fr_h.SourceField = fr.SourceField
                        fr_h.TargetField = fr.TargetField
                        c.FieldConfig.Add(fr_h)
                    End If
                Next


                For Each fr In Me.SourceRelationships
                    If fr IsNot Nothing Then
                        'Técnicamente sí, fr no debe ser nothing pero lo controlo por si acaso.
                        fr_h = New CLS_HeaderDetailImportFieldConfiguration
                        fr_h.ConfigType = "FILTER"
                        fr_h.SourceField = fr.SourceField
                        fr_h.TargetField = fr.TargetField
                        c.FieldConfig.Add(fr_h)
                    End If
                Next

                ' The flag is passed through unchanged; what truncation does is decided in the
                ' data layer.
                Return c.UpdateBook(TruncateBookTables)
            End If
        Catch ex As Exception
            Console.WriteLine("Update Book Error: " & ex.Message)
            Throw ex
        End Try
    End Function
#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' Query by example: only ids that differ from a default-constructed instance (all 0) are
    ''' copied into the data-layer filter, so zero ids stay unset there. Example: a Config with
    ''' HeaderBook 7 and the rest 0 sends a filter with only HeaderBook set. Returns Nothing, not an
    ''' empty list, when nothing matches; a Nothing Config throws.
    ''' </summary>
    Public Shared Function FindBy(ByVal Config As CLS_HEADERDETAILBOOKIMPORT) As List(Of CLS_HEADERDETAILBOOKIMPORT)
        Dim fb As CLS_HEADERDETAIL_IMPORT
        Dim valor As List(Of CLS_HEADERDETAILBOOKIMPORT) = Nothing
        Try
            If Config IsNot Nothing Then
                Dim cfgDefault As New CLS_HEADERDETAILBOOKIMPORT
                Dim r As New CLS_HEADERDETAIL_IMPORT
                With Config
                    If .DetailBook <> cfgDefault.DetailBook Then r.DetailBook = .DetailBook
                    If .HeaderBook <> cfgDefault.HeaderBook Then r.HeaderBook = .HeaderBook
                    If .Id <> cfgDefault.Id Then r.Id = .Id
                    If .ImportBook <> cfgDefault.ImportBook Then r.ImportBook = .ImportBook

                End With

                Dim lst = CLS_HEADERDETAIL_IMPORT.FindBy(r)
                If lst IsNot Nothing AndAlso lst.Count > 0 Then
                    Dim lst_retorno As New List(Of CLS_HEADERDETAILBOOKIMPORT)
                    For Each fb In lst
                        ' Each match is wrapped through the config constructor, which also sorts
                        ' its field rows into the three relation lists. Nothing entries are
                        ' skipped.
                        If fb IsNot Nothing Then lst_retorno.Add(New CLS_HEADERDETAILBOOKIMPORT(fb))
                    Next
                    valor = lst_retorno
                End If

            Else
                Throw New Exception("Configuration to search is not defined")
            End If
        Catch ex As Exception
            Console.WriteLine("Error getting data: " & ex.Message)
            Throw ex
        End Try

        Return valor
    End Function

    ''' <summary>
    ''' Pass-through to the data layer's report table.
    ''' </summary>
    Public Shared Function GetSimpleReportTable() As DataTable
        Return CLS_HEADERDETAIL_IMPORT.GetSimpleReportTable
    End Function
#End Region


#Region "Specifics Methods"
    ''' <summary>
    ''' Fixed version text reported through IInternalBook.
    ''' </summary>
    Public Overloads ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return "1.0.0.4"
        End Get
    End Property

    Public Overloads ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

#End Region

#Region "Template Meta Data"
    ''' <summary>
    ''' Builds the template description: three fields in section E with coordinates, letters and tab
    ''' order, then three in section D that set no coordinates or letters. Every field is mandatory
    ''' and read-only, and the collection is rebuilt on every call.
    ''' </summary>
    Public Overloads Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim Coll As CLS_Template_Field_Collection = Nothing

        Try
            Coll = New CLS_Template_Field_Collection
            Dim tmp_addTemplateFields As New CLS_Template_Fields
            With tmp_addTemplateFields
                ' Section E fields share X 5 and step Y by 20 (5, 25, 45), while TabIndex steps by
                ' 4 (0, 4, 8); section D repeats the same TabIndex steps.
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Identificador de la definición de tabla interna para cargue"
                .FieldName = "DetailBook"
                .FieldType = "System.String"
                .isMandatory = True
                .Letter = "A"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
            End With
            Coll.Add(tmp_addTemplateFields)

            tmp_addTemplateFields = New CLS_Template_Fields
            With tmp_addTemplateFields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Identificador de la definición de tabla interna cabecera"
                .FieldName = "HeaderBook"
                .FieldType = "System.String"
                .isMandatory = True
                .Letter = "AA"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 4
            End With
            Coll.Add(tmp_addTemplateFields)

            tmp_addTemplateFields = New CLS_Template_Fields
            With tmp_addTemplateFields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Nombre del flujo de importación"
                .FieldName = "ImportBook"
                .FieldType = "System.String"
                .isMandatory = True
                .Letter = "CA"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 8
            End With

            Coll.Add(tmp_addTemplateFields)

#Region "DETALLE"
            ' FILTERCODE, VALUEFILTER and RETURNDATA are not properties of this class; RETURNDATA
            ' is the only Boolean field in the collection.
            tmp_addTemplateFields = New CLS_Template_Fields
            With tmp_addTemplateFields
                .Description = "Código Identificador del filtro definido para la configuración"
                .FieldName = "FILTERCODE"
                .FieldType = "System.String"
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 0
            End With
            Coll.Add(tmp_addTemplateFields)

            tmp_addTemplateFields = New CLS_Template_Fields
            With tmp_addTemplateFields
                .Description = "Valor campo origen para filtrar"
                .FieldName = "VALUEFILTER"
                .FieldType = "System.String"
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 4
            End With
            Coll.Add(tmp_addTemplateFields)

            tmp_addTemplateFields = New CLS_Template_Fields
            With tmp_addTemplateFields
                .Description = "Retornar Información"
                .FieldName = "RETURNDATA"
                .FieldType = "System.Boolean"
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 8
            End With
            Coll.Add(tmp_addTemplateFields)

#End Region
            ' Any failure while building is logged and rethrown, so callers never receive a
            ' partially filled collection.
            Return Coll
        Catch ex As Exception
            Console.WriteLine("Template Script Error: " & ex.Message)
            Throw ex
        End Try
    End Function
#End Region

End Class
End Namespace
