' Business rules for a book's tree-structure configuration. Save validates the configuration and
' makes sure the owning book's template has a hidden parent field linked to a help table. It then
' stores the configuration and rewrites its per-field settings. Reads, deletes, tree views,
' hierarchy updates and reports go straight to the single data-layer manager in
' pr_BookTreeManager, whose ConnectionString callers may set so all delegated calls share it.
' Save's order matters: the template field and help table come first, and the field settings are
' cleared and re-saved only once the configuration has an Id. The class also supplies this book's
' fixed template of thirteen header fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks

    Public Class CLS_BookTreeStructCfg
        Inherits CLS_InternalBook
        Implements IInternalBook


        ''' <summary>
        ''' Assigned both here and in Sub New. Field initializers run after MyBase.New and before
        ''' the rest of the constructor body, so the constructor's instance is the one kept. Being
        ''' ReadOnly, it cannot be replaced afterwards.
        ''' </summary>
        Private ReadOnly pr_BookTreeManager As DataLayer.InternalBooks.CLS_BookTreeStructCfg = New DataLayer.InternalBooks.CLS_BookTreeStructCfg()

        Public Const m_FixedTableName As Boolean = True


        Sub New()
            MyBase.New()
            pr_BookTreeManager = New DataLayer.InternalBooks.CLS_BookTreeStructCfg()
        End Sub

#Region "Interface Implementation"

        Public ReadOnly Property BookName As String Implements IInternalBook.BookName
            Get
                Return p.a(1344482535)
            End Get
        End Property
        Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
            Get
                Return p.a(1344482508)
            End Get
        End Property

        ''' <summary>
        ''' Almacena la Conexión al servidor en caso de ser ejecutada desde un método con transacción sql
        ''' </summary>
        Public Property ConnectionString As String
            Get
                ' The property has no storage of its own; it reads and writes the manager's value,
                ' which every delegated call below uses.
                Return pr_BookTreeManager.ConnectionString
            End Get
            Set(value As String)
                pr_BookTreeManager.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Obtiene la información de la tabla CLS_BookTreeStructCfgInfo
        ''' </summary>
        ''' <returns>CLS_BookTreeStructCfgInfo</returns>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_BookTreeStructCfgInfo
            Return pr_BookTreeManager.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Guarda la información de la tabla CLS_BookTreeStructCfgInfo
        ''' </summary>
        ''' <returns>Integer</returns>
        Public Function Save(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer
            Try

                'Validar los valores de los parámetros utilizando las reglas de negocio vigentes
                If TreeCfg IsNot Nothing AndAlso Me.ValidateValues(TreeCfg) Then

                    ' The owning book is loaded to get its TemplateId for the parent-field lookup.
                    Dim book As New CLS_Book()
                    Dim frmBook As CLS_BookInfo = book.GetBook(TreeCfg.BookId)

                    'GUARDAR LA PLANTILLA 
                    Dim fldTemplate As CLS_Template_Fields = New CLS_Template_Fields()

                    ' fldTemplate is first used as the search filter (template, parent field name,
                    ' header section, String type). The same object is then filled in and saved
                    ' when nothing matches.
                    With fldTemplate
                        .TemplateId = frmBook.TemplateId
                        .FieldName = TreeCfg.ParentFieldName
                        .SectionType = "E"c
                        .FieldType = "String"
                        Dim lstFields = CLS_Template_Fields.FindBy(fldTemplate)

                        'La Guardo solo en el caso de que el campo no fuese definido como parte de la plantilla

                        If lstFields Is Nothing OrElse lstFields.Count = 0 Then
                            ' The new field is hidden, optional and placed at X=505, away from the
                            ' X=5 column used by the fixed template fields. Its default value is a
                            ' fixed 14-character string of zeros.
                            .Coord_X = 505
                            .Coord_Y = 5
                            .DefaultValue = "00000000000000"
                            .Description = p.a(1344482479)
                            ' Runs only when the parent field is new, so the help table is looked
                            ' up or created only then. The precondition of a non-empty FieldCfg
                            ' was already checked by ValidateValues.
                            .HelpId = Me.GetSimpleHelp(TreeCfg)
                            .Hide = True
                            .isMandatory = False
                            .Letter = "C"
                            .Read_Only = False
                            .TabIndex = 0
                            .Save()

                            ' The template check runs only after a field was actually added; an
                            ' existing field skips it.
                            Dim template = New DataLayer.CLS_Template(.TemplateId)
                            template.CheckRelatedBookStruct()

                        End If
                    End With


                    If TreeCfg.Id = 0 Then
                        ' The new Id is written onto TreeCfg so the field settings below and the
                        ' return value use it.
                        TreeCfg.Id = Me.pr_BookTreeManager.Insert(TreeCfg)
                    Else
                        Me.pr_BookTreeManager.Update(TreeCfg)
                    End If

                    ' Earlier settings for this configuration are removed first, so FieldCfg
                    ' replaces the stored list instead of merging with it.
                    DataLayer.InternalBooks.CLS_BookTreeStructFields.ClearPreviousFields(TreeCfg.Id)

                    If Not TreeCfg.FieldCfg Is Nothing AndAlso TreeCfg.FieldCfg.Count > 0 Then
                        For Each fieldSetting In TreeCfg.FieldCfg
                            ' Each setting is linked to the configuration's Id before it is saved.
                            fieldSetting.TreeCfgId = TreeCfg.Id
                            CLS_BookTreeStructField.Save(fieldSetting)
                        Next
                    End If

                    Return TreeCfg.Id

                Else
                    ' Reached only when TreeCfg is Nothing, because ValidateValues returns True or
                    ' throws; the function then returns 0.
                    TreeCfg = Nothing
                End If

            Catch ex As Exception
                ' Validation messages arrive already formatted by ValidateValues and are formatted
                ' again with this key.
                Dim strErr As String = String.Format(p.a(1344482446), ex.Message)
                Console.WriteLine(strErr)
                Throw New Exception(strErr)
            End Try

        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return pr_BookTreeManager.Delete(Id)
        End Function

        ''' <summary>
        ''' Obtiene la tabla de ayuda asociada al libro, creándola si no existe.
        ''' </summary>
        Private Function GetSimpleHelp(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer

            ' Throws when FieldCfg is missing or empty, because the help table needs at least one
            ' column.
            If Not TreeCfg Is Nothing AndAlso Not TreeCfg.FieldCfg Is Nothing AndAlso TreeCfg.FieldCfg.Count > 0 Then
                Dim myBook As New CLS_Book
                Dim newBook = myBook.GetBook(TreeCfg.BookId)
                ' Only the first 20 characters of the book name are used; a 30-character name
                ' contributes its first 20. Books whose names agree in those 20 characters give
                ' the same description, so the lookup also takes the book's header table.
                Dim sTableCode As String = String.Format(p.a(1344482400), Mid(newBook.Name, 1, 20))

                'Buscar si existe la tabla de ayuda asociada
                Dim t As New CLS_HELP()
                ' The search filter is Description plus TableName only.
                Dim tObj As New CLS_TabEstInfo()
                tObj.Description = sTableCode
                tObj.TableName = newBook.HeaderTableName
                Dim tList = t.FindBy(tObj)

                'Si no la tiene, entonces crear la tabla de ayuda 
                If tList IsNot Nothing AndAlso tList.Count > 0 Then

                    ' When several help tables match, the first one returned is used.
                    Return tList(0).Id

                Else

                    ' The lookup above is by Description and TableName. Code is set only when a
                    ' new table is created.
                    tObj.Code = String.Format(p.a(1344428577), TreeCfg.BookId)
                    ' At most the first three settings become help-table columns. With five
                    ' settings, entries 0 to 2 fill Field1 to Field3; with one, only Field1 and
                    ' Header1 are set.
                    tObj.Field1 = TreeCfg.FieldCfg(0).FieldName
                    tObj.Header1 = TreeCfg.FieldCfg(0).FieldDescription

                    If TreeCfg.FieldCfg.Count > 1 Then
                        tObj.Field2 = TreeCfg.FieldCfg(1).FieldName
                        tObj.Header2 = TreeCfg.FieldCfg(1).FieldDescription
                    End If
                    If TreeCfg.FieldCfg.Count > 2 Then
                        tObj.Field3 = TreeCfg.FieldCfg(2).FieldName
                        tObj.Header3 = TreeCfg.FieldCfg(2).FieldDescription
                    End If

                    tObj.Status = CLS_TabEstInfo.eStatus.Active

                    ' The Id returned by Save (an insert, Id being 0) becomes the HelpId of the parent field.
                    Return t.Save(tObj)

                End If

            Else
                Throw New Exception(p.a(1344425588))
            End If
        End Function

        ''' <summary>
        ''' Este método implementa el proceso de validación general del objeto. 
        ''' </summary>
        Private Function ValidateValues(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Boolean
            Try
                ' A Nothing argument skips every check and returns True. Otherwise the checks run
                ' in order and the first failure throws.
                If Not TreeCfg Is Nothing Then
                    With TreeCfg

                        If String.IsNullOrEmpty(.Code) Then
                            Throw New Exception(p.a(1344482423))
                        End If

                        If String.IsNullOrEmpty(.Title) Then
                            Throw New Exception(p.a(1344482340))
                        End If

                        If .BookId <= 0 Then
                            Throw New Exception(p.a(1344482791))
                        End If

                        If System.String.IsNullOrEmpty(.ParentFieldName) Then
                            Throw New Exception(p.a(1344482744))
                        End If

                        ' A non-empty FieldCfg is required, which GetSimpleHelp and the
                        ' field-saving loop in Save both rely on.
                        If .FieldCfg Is Nothing OrElse .FieldCfg.Count = 0 Then
                            Throw New Exception(p.a(1344482604))
                        End If

                    End With
                End If
                ValidateValues = True
            Catch ex As Exception
                Dim casterr As String = String.Format(p.a(1344483047), ex.Message)
                Console.WriteLine(casterr)
                Throw New Exception(casterr)
            End Try
        End Function

        ''' <summary>
        ''' Filtering is done by the manager from the properties set on the sample object.
        ''' </summary>
        Public Function FindBy(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As List(Of CLS_BookTreeStructCfgInfo)
            Return pr_BookTreeManager.FindBy(TreeCfgInfo)
        End Function

#End Region

        ''' <summary>
        ''' This and the next three methods pass their arguments straight to the manager, so they
        ''' use its ConnectionString.
        ''' </summary>
        Public Function GetSimpleTreeView(ByVal BookId As Integer _
                                     , ByVal ParentFieldName As String _
                                     , ByVal FieldCfg As List(Of CLS_BookTreeStructFieldInfo)) As Data.DataTable

            Return pr_BookTreeManager.GetSimpleTreeView(BookId, ParentFieldName, FieldCfg)
        End Function

        Public Function UpdateTreeHierarchy(ByVal BookId As Integer _
                                         , ByVal ParentFieldName As String _
                                         , ByVal Rows() As Data.DataRow) As Boolean

            Return pr_BookTreeManager.UpdateTreeHierarchy(BookId, ParentFieldName, Rows)
        End Function

        Public Function GetSimpleReport() As Data.DataTable
            Return pr_BookTreeManager.GetSimpleReport()
        End Function

        Public Function GetSimpleHelpTable() As Data.DataTable
            Return pr_BookTreeManager.GetSimpleHelpTable()
        End Function

#Region "Template management"
        Public ReadOnly Property Version As String Implements IInternalBook.Version
            Get
                Return p.a(1344482985)
            End Get
        End Property

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                ' Always True, so this book reports a fixed header table.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Builds thirteen mandatory header fields in one column at X=5, with Y stepping by 20 from
        ''' 5 to 245. Only the first field is editable; all the others are read-only. TabIndex steps
        ''' by 4 up to 32, then goes 34, 36, 37, 40.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct

            Try
                Dim lstCampos As New CLS_Template_Field_Collection()
                Dim fld As New CLS_Template_Fields()

                With fld

                    'CAMPO: Consecutivo
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = p.a(1344483003)
                    .FieldName = p.a(1344427195)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With

                lstCampos.Add(fld)

                ' A new object is made before each Add so the collection holds distinct fields
                ' rather than one reference added many times.
                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = p.a(1344423765)
                    .FieldName = p.a(1344423713)
                    .FieldType = p.a(1344423740)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 4
                End With

                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = p.a(1344467086)
                    .FieldName = p.a(1344482953)
                    .FieldType = p.a(1344424361)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = p.a(1344482949)
                    .FieldName = p.a(1344482923)
                    .FieldType = p.a(1344423740)
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = p.a(1344482941)
                    .FieldName = p.a(1344482887)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344422762)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = p.a(1344482901)
                    .FieldName = p.a(1344482879)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344410276)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = p.a(1344482831)
                    .FieldName = p.a(1344482839)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344410198)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 145
                    .Description = p.a(1344483326)
                    .FieldName = p.a(1344483267)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344410572)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 28
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 165
                    .Description = p.a(1344483287)
                    .FieldName = p.a(1344483251)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344410490)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 32
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 185
                    .Description = p.a(1344483227)
                    .FieldName = p.a(1344483170)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344410391)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 34
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 205
                    .Description = p.a(1344483184)
                    .FieldName = p.a(1344483141)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344416874)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 36
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 225
                    .Description = p.a(1344483118)
                    .FieldName = p.a(1344483072)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344419545)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 37
                End With
                lstCampos.Add(fld)

                fld = New CLS_Template_Fields()
                With fld
                    .Coord_X = 5
                    .Coord_Y = 245
                    .Description = p.a(1344481518)
                    ' CStr(10) gives the default value "10".
                    .DefaultValue = CStr(10)
                    .FieldName = p.a(1344481499)
                    .FieldType = p.a(1344421894)
                    .isMandatory = True
                    .Length = 50
                    .Letter = p.a(1344458877)
                    .Read_Only = True
                    .SectionType = "E"c
                    .TabIndex = 40
                End With
                lstCampos.Add(fld)

                Return lstCampos

            Catch ex As Exception
                ' The error is logged to the console and the same exception object is rethrown, so
                ' callers see the original type.
                Console.WriteLine(String.Format(p.a(1344481442), ex.Message))
                Throw ex
            End Try

        End Function
#End Region

    End Class


End Namespace
