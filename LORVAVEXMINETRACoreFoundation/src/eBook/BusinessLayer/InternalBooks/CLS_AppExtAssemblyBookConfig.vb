' Holds one stored link between an external assembly and an internal book, together with its list
' of field mappings, and copies it to and from the data-layer object of the same name. Load copies
' the data-layer values into this object's properties and keeps that object; Save copies them back
' into the same held object, then inserts when Id is 0 and updates otherwise. FindBy turns the
' properties that differ from a new instance's defaults into a data-layer filter and wraps each
' match. RegisterBookStruct merges a book structure's template fields into the stored mapping
' through FindBy and Save. GetInstalledAssemblies sets CONFIG before querying, and
' SatelliteIsInstalled reads that same CONFIG.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace eBook.BusinessLayer.InternalBooks
    Public Class CLS_AppExtAssemblyBookConfig
        Inherits CLS_InternalBook
        Implements IInternalBook
#Region " M_INTERNAL_VARIABLES"

        ''' <summary>
        ''' Data-layer object this instance was loaded from or last saved through. Save writes into
        ''' it, so an instance built by Load updates the object it came from. Save creates it when
        ''' it is Nothing, and DeleteAssemblyInformation replaces it with a new empty one.
        ''' </summary>
        Private i_internal_config As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig
#End Region
#Region " M_INTERFACE_PROPERTIES"
        Private m_Version As String = p.a(1344479116) 'Devuelve la versión del libro interno
        <Description("Indicates the name of the book."), Bindable(False), DesignOnly(False), Category("Configuration"), Browsable(False), [ReadOnly](False)>
        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return p.a(1344479134) 'Devuelve el nombre del libro interno
            End Get
        End Property
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return p.a(1344479076) 'Devuelve la descripción del libro interno
            End Get
        End Property

        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return m_Version
            End Get
        End Property

        ''' <summary>
        ''' Being a constant True, FixedHeaderTable reports True on every instance.
        ''' </summary>
        Public Const m_FixedTableName As Boolean = True
        Public ReadOnly Property FixedHeaderTable As Boolean
            Get
                Return m_FixedTableName
            End Get
        End Property

#End Region
#Region " M_MEMBER_VARIABLES"

#End Region
#Region " M_CLASS_PROPERTIES"


        ''' <summary>
        ''' Zero marks a record that has not been stored yet: Save picks Insert for 0 and Update for
        ''' any other value.
        ''' </summary>
        Private m_Id As Integer 'ROW IDENTITY FIELD
        Private m_AssemblyName As String = String.Empty 'Specifies the assembly to which this structure corresponds
        Private m_AssemblyBookName As String = String.Empty 'Specifies the name of a book that will be reading the structures of another assembly
        Private m_AssemblyBookDescription As String = String.Empty 'Specifies the documentation of the reading book
        Private m_AssemblyBookId As Integer 'Specifies the book id that will be reading the structures of another assembly


        ''' <summary>
        ''' Stays Nothing after the parameterless constructor, and after Load when the source has no
        ''' fields, until the AssemblyBookFields getter creates an empty list.
        ''' </summary>
        Private m_AssemblyBookDataFields As List(Of CLS_AppExtAssemblyBookField)


        Public Property Id() As Integer
            Get
                Return m_Id
            End Get
            Set(value As Integer)
                m_Id = value
            End Set
        End Property
        Public Property AssemblyName() As String
            Get
                Return m_AssemblyName
            End Get
            Set(value As String)
                m_AssemblyName = value
            End Set
        End Property
        Public Property AssemblyBookName() As String
            Get
                Return m_AssemblyBookName
            End Get
            Set(value As String)
                m_AssemblyBookName = value
            End Set
        End Property
        Public Property AssemblyBookDescription() As String
            Get
                Return m_AssemblyBookDescription
            End Get
            Set(value As String)
                m_AssemblyBookDescription = value
            End Set
        End Property
        Public Property AssemblyBookId() As Integer
            Get
                Return m_AssemblyBookId
            End Get
            Set(value As Integer)
                m_AssemblyBookId = value
            End Set
        End Property
        ''' <summary>
        ''' The getter never returns Nothing, because it creates an empty list on first read. The
        ''' setter stores the given list itself, so later changes the caller makes to that list show
        ''' up here. If Nothing is assigned, the next read returns a new empty list.
        ''' </summary>
        Public Property AssemblyBookFields() As List(Of CLS_AppExtAssemblyBookField)
            Get
                If m_AssemblyBookDataFields Is Nothing Then m_AssemblyBookDataFields = New List(Of CLS_AppExtAssemblyBookField)
                Return m_AssemblyBookDataFields
            End Get
            Set(value As List(Of CLS_AppExtAssemblyBookField))
                If m_AssemblyBookDataFields Is Nothing Then m_AssemblyBookDataFields = New List(Of CLS_AppExtAssemblyBookField)
                m_AssemblyBookDataFields = value
            End Set
        End Property

#End Region
#Region " CONSTRUCT & DEFAULT LOADING"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Hands the Id to the data-layer constructor, then copies whatever that object holds
        ''' through Load.
        ''' </summary>
        Public Sub New(Id As Integer)
            Load(New eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig(Id))
        End Sub

        Public Sub New(AssemblyCfg As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig)
            Me.Load(AssemblyCfg)
        End Sub

        ''' <summary>
        ''' Copies each scalar property, then rebuilds the field list as new business-layer objects
        ''' so the two layers never share field instances. When AssemblyCfg is Nothing it returns at
        ''' once and leaves every default in place. Any failure is written to the console with a
        ''' prefix and thrown again.
        ''' </summary>
        Private Sub Load(AssemblyCfg As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig)
            Try
                If AssemblyCfg Is Nothing Then Return
                ' Keeping this reference lets a later Save update the same data-layer object
                ' instead of creating a new one.
                i_internal_config = AssemblyCfg
                Dim AssemblyBookCfg As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig = i_internal_config
                Me.AssemblyBookId = AssemblyBookCfg.AssemblyBookId
                Me.Id = AssemblyBookCfg.Id
                Me.AssemblyBookName = AssemblyBookCfg.AssemblyBookName
                Me.AssemblyBookDescription = AssemblyBookCfg.AssemblyBookDescription
                Me.AssemblyName = AssemblyBookCfg.AssemblyName
                ' The list is replaced only when the source has at least one field. For example, a
                ' source list of three entries where one is Nothing gives a new list of two mapped
                ' fields. An empty or Nothing source keeps the current list.
                If AssemblyBookCfg.AssemblyBookFields IsNot Nothing AndAlso AssemblyBookCfg.AssemblyBookFields.Count > 0 Then
                    Me.m_AssemblyBookDataFields = New List(Of CLS_AppExtAssemblyBookField)
                    For Each DataField As eBOOK.DataLayer.CLS_AppExtAssemblyBookField In AssemblyBookCfg.AssemblyBookFields
                        If DataField IsNot Nothing Then
                            Dim newDataField As New CLS_AppExtAssemblyBookField
                            newDataField.AssemblyField = DataField.AssemblyField
                            newDataField.BookField = DataField.BookField
                            newDataField.SectionType = DataField.SectionType
                            newDataField.FieldDocumentation = DataField.FieldDocumentation
                            Me.m_AssemblyBookDataFields.Add(newDataField)
                        End If
                    Next
                End If
                AssemblyBookCfg = Nothing
            Catch ex As Exception
                Console.WriteLine(p.a(1344479043) & ex.Message)
                Throw ex
            End Try
        End Sub
#End Region
#Region " CLASS_METHODS"


        ''' <summary>
        ''' Builds the data-layer image of this object in the held config, or in a new one when none
        ''' is held. It then stores that image and returns the integer result of Insert or Update.
        ''' Failures are logged to the console and thrown again.
        ''' </summary>
        Public Function Save() As Integer
            Dim config As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig
            Try
                If i_internal_config Is Nothing Then Me.i_internal_config = New eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig
                config = i_internal_config
                config.AssemblyBookId = Me.AssemblyBookId
                config.AssemblyBookName = Me.AssemblyBookName
                config.AssemblyBookDescription = Me.AssemblyBookDescription
                config.AssemblyName = Me.AssemblyName
                config.Id = Me.Id
                ' A fresh list on every save makes the stored fields match the current list
                ' exactly. Mappings removed here disappear from the data-layer object too, and
                ' Nothing entries are left out.
                config.AssemblyBookFields = New List(Of eBOOK.DataLayer.CLS_AppExtAssemblyBookField)
                If Me.AssemblyBookFields IsNot Nothing AndAlso Me.AssemblyBookFields.Count > 0 Then
                    Dim newField As eBOOK.DataLayer.CLS_AppExtAssemblyBookField
                    For Each DataField As CLS_AppExtAssemblyBookField In Me.AssemblyBookFields
                        If DataField IsNot Nothing Then
                            newField = New eBOOK.DataLayer.CLS_AppExtAssemblyBookField
                            newField.AssemblyField = DataField.AssemblyField
                            newField.BookField = DataField.BookField
                            newField.SectionType = DataField.SectionType
                            newField.FieldDocumentation = DataField.FieldDocumentation
                            config.AssemblyBookFields.Add(newField)
                        End If
                    Next
                End If

                ' The Id value alone decides the operation. A loaded record with a non-zero Id is
                ' updated, and a new one with Id 0 is inserted. Callers see Insert's or Update's
                ' return value unchanged.
                If Id = 0 Then
                    'Perform insert
                    Return config.Insert
                Else
                    'Perform update
                    Return config.Update
                End If
            Catch ex As Exception
                Console.WriteLine(p.a(1344479036) & ex.Message)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Discards any loaded data-layer object and calls the delete on a new one with
        ''' ProgramCode. A later Save on this instance therefore writes through that new object, not
        ''' the one given to Load.
        ''' </summary>
        Public Function DeleteAssemblyInformation(ProgramCode As String) As Boolean

            i_internal_config = New eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig
            Return i_internal_config.DeleteAssemblyInformation(ProgramCode)
        End Function

        ''' <summary>
        ''' Query by example. Each property of Assembly is compared with the same property of a new
        ''' default instance, and only the ones that differ are copied into the data-layer filter.
        ''' For example, AssemblyName "Lib" with every other property left at its default gives a
        ''' filter that carries only that name. It returns Nothing, not an empty list, when nothing
        ''' matches, and it throws when Assembly is Nothing.
        ''' </summary>
        Public Shared Function FindBy(Assembly As CLS_AppExtAssemblyBookConfig) As List(Of CLS_AppExtAssemblyBookConfig)
            Try
                If Assembly IsNot Nothing Then
                    Dim Curr As CLS_AppExtAssemblyBookConfig = New CLS_AppExtAssemblyBookConfig()
                    Dim fBook = New eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig()
                    Dim assm As CLS_AppExtAssemblyBookConfig = Assembly
                    If assm.AssemblyBookId <> Curr.AssemblyBookId Then
                        fBook.AssemblyBookId = assm.AssemblyBookId
                    End If
                    If assm.AssemblyBookId <> Curr.AssemblyBookId Then
                        fBook.AssemblyBookId = assm.AssemblyBookId
                    End If
                    ' Strings are compared trimmed and upper-cased, so a value that is only spaces
                    ' counts as the empty default and is not used as a filter. The string
                    ' properties must not be Nothing, because Trim is called on them.
                    If assm.AssemblyBookName.Trim().ToUpper() <> Curr.AssemblyBookName.Trim().ToUpper() Then
                        fBook.AssemblyBookName = assm.AssemblyBookName
                    End If
                    If assm.AssemblyBookDescription.Trim().ToUpper() <> Curr.AssemblyBookDescription.Trim().ToUpper() Then
                        fBook.AssemblyBookDescription = assm.AssemblyBookDescription
                    End If

                    If assm.AssemblyName.Trim().ToUpper() <> Curr.AssemblyName.Trim().ToUpper() Then
                        fBook.AssemblyName = assm.AssemblyName
                    End If
                    ' An Id of 0 equals the default, so it is never sent as a filter; a record
                    ' cannot be searched for by Id 0.
                    If assm.Id <> Curr.Id Then
                        fBook.Id = assm.Id
                    End If
                    assm = Nothing
                    Dim FoundCfg As List(Of eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig) = eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig.FindBy(fBook)
                    If FoundCfg IsNot Nothing AndAlso FoundCfg.Count > 0 Then
                        Dim FoundBookCfg As New List(Of CLS_AppExtAssemblyBookConfig)
                        ' Each match is wrapped through the Load constructor, so every result
                        ' holds its own data-layer object. Calling Save on a result updates that
                        ' record.
                        For Each fConfig As eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig In FoundCfg
                            FoundBookCfg.Add(New CLS_AppExtAssemblyBookConfig(fConfig))
                        Next
                        Return FoundBookCfg
                    End If
                    Return Nothing
                Else
                    Throw New Exception(p.a(1344477418))
                End If
            Catch ex As Exception
                Console.WriteLine(p.a(1344477315) & ex.Message)
                Throw ex
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Gets the project's connection-strings object through CLS_Project and passes it to the
        ''' other overload. A Nothing project throws ArgumentNullException. Any failure is logged,
        ''' then thrown as a new Exception that carries only the prefix and the original message.
        ''' </summary>
        Public Shared Function GetInstalledAssemblies(Project As CLS_ProjectInfo) As List(Of String)
            Dim installedAssemblies As List(Of String)
            Try
                If Project IsNot Nothing Then
                    installedAssemblies = GetInstalledAssemblies((New CLS_Project).GetConnectionStringsObject(Project))
                Else
                    Throw New ArgumentNullException(p.a(1344407265))
                End If
            Catch ex As Exception
                Dim ermsg As String = p.a(1344477311) & ex.Message
                Console.WriteLine(ermsg)
                Throw New Exception(ermsg)
            End Try
            Return installedAssemblies
        End Function

        ''' <summary>
        ''' Assigns ProjectCfg to CONFIG before calling the parameterless data-layer query. CONFIG
        ''' keeps this value after the call returns, and SatelliteIsInstalled depends on that.
        ''' Errors are logged and wrapped the same way as in the other overload.
        ''' </summary>
        Public Shared Function GetInstalledAssemblies(ProjectCfg As CLS_Config99) As List(Of String)
            Dim installedAssemblies As List(Of String)
            Try
                If ProjectCfg IsNot Nothing Then
                    CONFIG = ProjectCfg
                    installedAssemblies = eBOOK.DataLayer.CLS_AppExtAssemblyBookConfig.GetInstalledAssemblies()
                Else
                    Throw New ArgumentNullException(p.a(1344407265))
                End If
            Catch ex As Exception
                Dim ermsg As String = p.a(1344477311) & ex.Message
                Console.WriteLine(ermsg)
                Throw New Exception(ermsg)
            End Try
            Return installedAssemblies
        End Function

        ''' <summary>
        ''' Works with whatever CONFIG currently holds, so CONFIG must already be set, for example
        ''' by a call to GetInstalledAssemblies. List.Contains matches exact strings only, so
        ''' ProgramCode must have the same case and spacing as the installed name.
        ''' </summary>
        Public Function SatelliteIsInstalled(ProgramCode As String) As Boolean
            Dim satellites As List(Of String) = GetInstalledAssemblies(CONFIG)
            Return satellites IsNot Nothing AndAlso satellites.Contains(ProgramCode)
        End Function

        ''' <summary>
        ''' Looks up the mapping by assembly name and the structure's book name. When one exists it
        ''' reuses the mapping; otherwise it starts a new one under BookId. Either way it then
        ''' saves. It always returns True: the value Save returns is ignored, and exceptions simply
        ''' propagate.
        ''' </summary>
        Public Shared Function RegisterBookStruct(AssemblyName As String, BookId As Integer, BookStructure As CLS_BookStructure) As Boolean
            Dim Struct As CLS_BookStructure = BookStructure
            Dim configurator As New CLS_AppExtAssemblyBookConfig()
            configurator.AssemblyName = AssemblyName
            configurator.AssemblyBookName = Struct.Book.Name
            Dim foundConfigs As List(Of CLS_AppExtAssemblyBookConfig) = CLS_AppExtAssemblyBookConfig.FindBy(configurator)

            If foundConfigs IsNot Nothing AndAlso foundConfigs.Count > 0 Then
                ' When several configurations match, only the first one is merged and saved.
                configurator = foundConfigs(0)
                If Struct.Template.Fields IsNot Nothing AndAlso Struct.Template.Fields.Count > 0 Then
                    For Each oField As CLS_Template_Fields In Struct.Template.Fields
                        If oField IsNot Nothing Then
                            Dim match As Boolean = False
                            For Each ofCfgField As CLS_AppExtAssemblyBookField In configurator.AssemblyBookFields
                                ' Template field names are matched against AssemblyField trimmed
                                ' and case-insensitively. On a match the caller's template field
                                ' is renamed in place. For example, a stored mapping CUST_NAME to
                                ' Customer turns a template field named " cust_name " into
                                ' "Customer".
                                If ofCfgField IsNot Nothing AndAlso ofCfgField.AssemblyField.Trim.ToUpper = oField.FieldName.Trim.ToUpper Then
                                    oField.FieldName = ofCfgField.BookField
                                    match = True
                                    Exit For
                                End If
                            Next
                            ' An unmatched template field is added as a mapping to itself:
                            ' AssemblyField and BookField both take the template's field name.
                            If Not match Then
                                Dim newCfgField As New CLS_AppExtAssemblyBookField
                                newCfgField.AssemblyField = oField.FieldName
                                newCfgField.BookField = oField.FieldName
                                ' The section type is set to Detail only when the template's
                                ' section type, as a string, equals this constant. Otherwise the
                                ' new mapping keeps its default section type.
                                If CStr(oField.SectionType) = p.a(1344410198) Then newCfgField.SectionType = eSectionType.Detail
                                newCfgField.FieldDocumentation = oField.Documentation
                                configurator.AssemblyBookFields.Add(newCfgField)
                            End If

                        End If
                    Next
                End If
            Else
                ' BookId is used only when no stored mapping was found; an existing mapping keeps
                ' its stored AssemblyBookId.
                configurator.AssemblyBookId = BookId
                If Struct.Template.Fields IsNot Nothing AndAlso Struct.Template.Fields.Count > 0 Then
                    For Each oField As CLS_Template_Fields In Struct.Template.Fields
                        If oField IsNot Nothing Then
                            Dim newCfgField As New CLS_AppExtAssemblyBookField
                            newCfgField.AssemblyField = oField.FieldName
                            newCfgField.BookField = oField.FieldName
                            If CStr(oField.SectionType) = p.a(1344410198) Then newCfgField.SectionType = eSectionType.Detail
                            newCfgField.FieldDocumentation = oField.Documentation
                            configurator.AssemblyBookFields.Add(newCfgField)
                        End If
                    Next
                End If
            End If
            ' In both cases the stored description is replaced with the structure's documentation
            ' before saving. A found mapping keeps its non-zero Id, so Save updates it, and a new
            ' one has Id 0, so Save inserts it.
            configurator.AssemblyBookDescription = Struct.BookDocumentation
            configurator.Save()
            Struct = Nothing
            Return True
        End Function
        ''' <summary>
        ''' Builds a new collection of eight fixed template fields on every call. Four have section
        ''' type "E" and are stacked at X 5, with Y values 5, 25, 45 and 65 (20 apart). Four have
        ''' section type "D" and sit at 0,0. Within each group the tab order runs 0, 4, 8, 12. Any
        ''' failure is logged and thrown again.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
            Try
                Dim TFields As CLS_Template_Field_Collection = New CLS_Template_Field_Collection



                Dim CommonData As New CLS_Template_Fields

                With CommonData
                    ' BaseField is set only on the first two fields; the other six keep the
                    ' default value of a new CLS_Template_Fields.
                    .BaseField = 1
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = p.a(1344477243)
                    .FieldName = p.a(1344477197)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With

                TFields.Add(CommonData)

                ' A new instance is created before each block so that no property set for one
                ' field is carried over to the next.
                CommonData = New CLS_Template_Fields
                With CommonData
                    .BaseField = 2
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = p.a(1344477200)
                    .FieldName = p.a(1344477670)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = p.a(1344422059)
                    .FieldName = p.a(1344477641)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    ' Length 500 here and on the last field; every other field uses 50.
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = p.a(1344477648)
                    .FieldName = p.a(1344477606)
                    .FieldType = p.a(1344421894)
                    .isMandatory = False
                    .Length = 50
                    ' Only the two fields that use this second FieldType constant are given a
                    ' Letter value; all the others use String.Empty.
                    .Letter = p.a(1344421907)
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = p.a(1344477579)
                    .FieldName = p.a(1344477584)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    ' Fields in section "D" all share coordinates 0,0, so only their TabIndex
                    ' values tell them apart.
                    .SectionType = "D"c
                    .TabIndex = 0
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = p.a(1344477540)
                    .FieldName = p.a(1344477513)
                    .FieldType = p.a(1344424361)
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "D"c
                    .TabIndex = 4
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = p.a(1344477529)
                    .FieldName = p.a(1344477484)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344422762)
                    .Read_Only = False
                    .SectionType = "D"c
                    .TabIndex = 8
                End With

                TFields.Add(CommonData)

                CommonData = New CLS_Template_Fields
                With CommonData
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = p.a(1344477490)
                    .FieldName = p.a(1344477490)
                    .FieldType = p.a(1344424361)
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "D"c
                    .TabIndex = 12
                    ' Width is set only on this last field; the other seven keep the default width
                    ' of a new CLS_Template_Fields.
                    .Width = 400
                End With

                TFields.Add(CommonData)

                Return TFields
            Catch ex As Exception
                Console.WriteLine(p.a(1344477446) & ex.Message)
                Throw ex
            End Try
            Return Nothing
        End Function

#End Region
    End Class
End Namespace
