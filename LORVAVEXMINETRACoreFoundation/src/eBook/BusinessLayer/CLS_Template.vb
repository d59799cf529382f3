' Wraps a data-layer template record in a business object: constructors load a record by Id or
' name and copy its columns into properties, and Save copies them back, inserting when the Id is 0
' and updating otherwise. Header pages, field definitions and complementary controls are fetched
' lazily by template Id and, on save, are stamped with that Id and passed on after the main
' record, so the Id must be settled first. VerifyTemplateStruct looks a template up by description
' and saves only when it is new, unversioned or newer, and the shared FindBy methods turn
' non-default properties of a sample instance into a search filter.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer
    Public Class CLS_Template
#Region "Variables Privadas"
        ''' <summary>
        ''' Data-layer record this object was loaded from or last saved through. It stays Nothing
        ''' until loading by Id or name, Save or DeleteLogic creates it, and is reused by later
        ''' saves, so a record inserted once is updated afterwards.
        ''' </summary>
        Private m_TemplateDAL As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
        ''' <summary>
        ''' Field definitions, filled on the first read of Fields. Save reads this field rather than
        ''' the property, so definitions are written only when the caller has read or set Fields
        ''' before saving.
        ''' </summary>
        Private m_DefnFields As CLS_Template_Field_Collection
        ''' <summary>
        ''' Header page cache; Nothing means not yet loaded from storage.
        ''' </summary>
        Private m_Pages As List(Of CLS_TemplateHeaderPageInfo)
        Private m_ComplementaryControls As List(Of CLS_ComplementaryTemplateControlInfo)
#End Region

#Region "Properties"
        Public Property Id As Integer
        Public Property Description As String = String.Empty
        Public Property LastPassword As String = String.Empty
        Public Property LastModification As Date = Today
        ''' <summary>
        ''' These defaults also act as the "not set" markers in FindBy and SimpleHelp_FindBy, which
        ''' compare against a fresh instance, so a PnlHeight of 256 or a Status of "A" cannot be
        ''' searched for explicitly.
        ''' </summary>
        Public Property PnlHeight As Integer = 256
        Public Property ParentTemplate As Integer
        Public Property BookId As Integer
        Public Property Status As String = "A"
        Public Property CommonTemplate As Integer = 0
        Public Property Version As String = String.Empty
        Public Property TemplateType As EntityObjects.CLS_TemplateInfo.eType

        'Elementos relacionados a la platilla
        Public Property Fields() As CLS_Template_Field_Collection
            Get
                ' Loads once for the current Id. Changing Id later does not reload the cached
                ' collection, and reading before Id is set loads for Id 0.
                If m_DefnFields Is Nothing Then m_DefnFields = CLS_Template_Field_Collection.getTemplateFields(Me._Id)
                Return m_DefnFields
            End Get
            Set(ByVal value As CLS_Template_Field_Collection)
                m_DefnFields = value
            End Set
        End Property

        Public Property Pages As List(Of CLS_TemplateHeaderPageInfo)
            Get
                If m_Pages Is Nothing Then
                    ' Queries with a sample whose only set filter is TemplateId. If the query
                    ' gives Nothing, m_Pages stays Nothing and the next read queries again.
                    Dim objEntityObject As New EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo
                    objEntityObject.TemplateId = Me._Id
                    m_Pages = CLS_Template_Header_Page.FindBy(objEntityObject)
                End If
                Return m_Pages
            End Get
            Set(value As List(Of CLS_TemplateHeaderPageInfo))
                m_Pages = value
            End Set
        End Property

        Public Property ComplementaryControls() As List(Of CLS_ComplementaryTemplateControlInfo)
            Get
                If m_ComplementaryControls Is Nothing Then
                    ' Same lazy rule as Pages: a Nothing result is not cached, so the next read
                    ' queries again.
                    m_ComplementaryControls = GetComplementaryControls()
                End If
                Return m_ComplementaryControls
            End Get
            Set(value As List(Of CLS_ComplementaryTemplateControlInfo))
                m_ComplementaryControls = value
            End Set
        End Property

#End Region

#Region "Constructores"
        ''' <summary>
        ''' Empty template with Id 0, so its first Save inserts.
        ''' </summary>
        Sub New()

        End Sub

        Sub New(ByVal Template_Id As Integer)
            Load(Template_Id)
        End Sub

        Sub New(ByVal Template_Name As String)
            Load(Template_Name)
        End Sub

        ''' <summary>
        ''' Loading from an existing record copies its values but does not keep it in m_TemplateDAL. A later
        ''' Save builds a fresh record, and a non-zero Id still routes it to Update.
        ''' </summary>
        Sub New(Template As DataLayer.CLS_Template)
            Load(Template)
        End Sub
#End Region

#Region "Metodos Privados"
        Private Sub Load(ByVal Template_Id As Integer)
            Try
                ' The record is kept so a later Save updates this same object instead of building
                ' a new one.
                m_TemplateDAL = New DataLayer.CLS_Template(Template_Id)
                Load(m_TemplateDAL)
            Catch ex As Exception
                ' Errors are reported as a catalog message formatted with the cause, written to
                ' the console and rethrown as a new exception carrying only that text.
                Dim Message As String = String.Format(Errores.Error_1.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub
        Private Sub Load(ByVal Template_Name As String)
            Try
                m_TemplateDAL = New DataLayer.CLS_Template(Template_Name)
                Load(m_TemplateDAL)
            Catch ex As Exception
                Dim Message As String = String.Format(Errores.Error_1.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub

        Private Sub Load(Template As DataLayer.CLS_Template)
            Try
                ' A Nothing record leaves every property at its default, so Id stays 0.
                If Not Template Is Nothing Then

                    With Template
                        BookId = Template.Cve_Bloq
                        CommonTemplate = Template.Common_Template
                        Description = Template.Desc_Doc
                        Id = Template.Cve_Doc
                        LastModification = Template.Ult_Acc
                        LastPassword = Template.Ult_Pasw
                        ParentTemplate = Template.PlantillaPadre
                        PnlHeight = Template.Alto_Pnlenc
                        Status = Template.Estatus
                        TemplateType = Template.Tipo_Doc
                        Version = Template.Version
                    End With

                End If
            Catch ex As Exception
                Dim Message As String = String.Format(Errores.Error_1.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

        End Sub

#End Region

#Region "Metodos Publicos"
        Public Function Save() As Integer
            ' Uses the global system connection string.
            Return Save(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function

        Public Function Save(ConnString As String) As Integer
            Try
                ' Objects built with New() or from a passed record hold no record yet, so a fresh
                ' one is created here.
                If m_TemplateDAL Is Nothing Then m_TemplateDAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
                With m_TemplateDAL
                    .Alto_Pnlenc = Me._PnlHeight
                    .Common_Template = _CommonTemplate
                    .Cve_Bloq = Me._BookId
                    .Cve_Doc = Me.Id
                    .Desc_Doc = Me._Description
                    .Estatus = Me._Status
                    .PlantillaPadre = Me._ParentTemplate
                    .Ult_Acc = Me.LastModification
                    .Ult_Pasw = Me.LastPassword
                    .Tipo_Doc = Me.TemplateType
                    .Version = Me.Version

                    ' Decided after Cve_Doc is copied from Id: Id 0 inserts, and any other value,
                    ' negative included, updates.
                    Dim bNewStruct As Boolean = m_TemplateDAL.Cve_Doc = 0
                    Dim Result As Integer

                    If bNewStruct Then
                        Result = m_TemplateDAL.Insert(ConnString)
                        ' Insert's return value is taken as the new Id and written back to the
                        ' record, so the child rows below and any later save use it.
                        Me._Id = Result
                        .Cve_Doc = Me._Id
                    Else
                        Result = m_TemplateDAL.Update(ConnString)
                        ' The update's own return value is replaced by the Id, so both branches
                        ' return the template Id.
                        Result = Me._Id
                    End If

                    'Guardar el encabezado
                    If Me._Id > 0 AndAlso Not Pages Is Nothing AndAlso Pages.Count > 0 Then
                        For Each p In Pages
                            If Not p Is Nothing Then
                                p.TemplateId = Me._Id
                                CLS_Template_Header_Page.Save(p)
                            End If
                        Next
                    End If

                    'Guardar los campos de la plantilla
                    If Me._Id > 0 AndAlso Not Me.m_DefnFields Is Nothing AndAlso Me.m_DefnFields.Count > 0 Then

                        ' Each definition is stamped with the Id, which matters after an insert
                        ' where the definitions were built before the Id existed; the data layer
                        ' then checks the whole list in one call.
                        For Each f As CLS_Template_Fields In Me.m_DefnFields
                            If Not f Is Nothing Then
                                f.TemplateId = Me._Id

                            End If
                        Next
                        m_TemplateDAL.VerifyTemplateFields(ConnString, Me.Fields.getFieldsList)
                    End If

                    'Guardar los controles complementarios
                    If Me._Id > 0 AndAlso Not Me.ComplementaryControls Is Nothing AndAlso Me.ComplementaryControls.Count > 0 Then
                        ' One access object saves every control.
                        Dim ctrlComp As New BusinessLayer.InternalBooks.CLS_ComplementaryTemplateControls
                        For Each c In Me.ComplementaryControls
                            If Not c Is Nothing Then
                                c.TemplateId = Me._Id
                                ctrlComp.Save(c)
                            End If
                        Next
                    End If


                    ' Only an existing template is checked against related book structures; a
                    ' newly inserted one is skipped.
                    If bNewStruct = False Then
                        m_TemplateDAL.CheckRelatedBookStruct(ConnString)
                    End If

                    Return Result

                End With

            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_2.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        ''' <summary>
        ''' Same sequence as Save(ConnString); byCheckaModule is only passed on to the field
        ''' verification.
        ''' </summary>
        Public Function Save(ConnString As String, ByVal byCheckaModule As Boolean) As Integer
            Try
                If m_TemplateDAL Is Nothing Then m_TemplateDAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
                With m_TemplateDAL
                    .Alto_Pnlenc = Me._PnlHeight
                    .Common_Template = _CommonTemplate
                    .Cve_Bloq = Me._BookId
                    .Cve_Doc = Me.Id
                    .Desc_Doc = Me._Description
                    .Estatus = Me._Status
                    .PlantillaPadre = Me._ParentTemplate
                    .Ult_Acc = Me.LastModification
                    .Ult_Pasw = Me.LastPassword
                    .Tipo_Doc = Me.TemplateType
                    .Version = Me.Version

                    Dim bNewStruct As Boolean = m_TemplateDAL.Cve_Doc = 0
                    Dim Result As Integer

                    If bNewStruct Then
                        Result = m_TemplateDAL.Insert(ConnString)
                        Me._Id = Result
                        .Cve_Doc = Me._Id
                    Else
                        Result = m_TemplateDAL.Update(ConnString)
                        Result = Me._Id
                    End If

                    'Guardar el encabezado
                    If Me._Id > 0 AndAlso Not Pages Is Nothing AndAlso Pages.Count > 0 Then
                        For Each p In Pages
                            If Not p Is Nothing Then
                                p.TemplateId = Me._Id
                                CLS_Template_Header_Page.Save(p)
                            End If
                        Next
                    End If

                    'Guardar los campos de la plantilla
                    If Me._Id > 0 AndAlso Not Me.m_DefnFields Is Nothing AndAlso Me.m_DefnFields.Count > 0 Then

                        For Each f As CLS_Template_Fields In Me.m_DefnFields
                            If Not f Is Nothing Then
                                f.TemplateId = Me._Id

                            End If
                        Next
                        m_TemplateDAL.VerifyTemplateFields(ConnString, Me.Fields.getFieldsList, byCheckaModule)
                    End If

                    'Guardar los controles complementarios
                    If Me._Id > 0 AndAlso Not Me.ComplementaryControls Is Nothing AndAlso Me.ComplementaryControls.Count > 0 Then
                        Dim ctrlComp As New BusinessLayer.InternalBooks.CLS_ComplementaryTemplateControls
                        For Each c In Me.ComplementaryControls
                            If Not c Is Nothing Then
                                c.TemplateId = Me._Id
                                ctrlComp.Save(c)
                            End If
                        Next
                    End If


                    If bNewStruct = False Then
                        m_TemplateDAL.CheckRelatedBookStruct(ConnString)
                    End If

                    Return Result

                End With

            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_2.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        ''' <summary>
        ''' Acts on the record held in m_TemplateDAL, or else on the stored template with this instance's Id.
        ''' </summary>
        Public Function DeleteLogic() As Boolean
            Try
                ' Loads the stored record when only an Id is known; with Id 0 and no held record,
                ' the delete runs on an empty record.
                If m_TemplateDAL Is Nothing AndAlso Me._Id > 0 Then m_TemplateDAL = New DataLayer.CLS_Template(Me._Id)
                If m_TemplateDAL Is Nothing Then m_TemplateDAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
                With m_TemplateDAL

                    Return .DeleteLogic

                End With

            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_10.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        Public Function CheckRelatedBookStruct() As Integer
            Try
                ' Without a held record whose key is positive, the function ends without a Return
                ' and yields 0. This includes objects built with New() or from a passed record
                ' until they are saved.
                If Not m_TemplateDAL Is Nothing AndAlso m_TemplateDAL.Cve_Doc > 0 Then
                    Return m_TemplateDAL.CheckRelatedBookStruct()
                End If
            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_45.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        ''' <summary>
        ''' Queries controls for the current Id. Unlike the other methods it logs and rethrows the
        ''' original exception rather than wrapping it.
        ''' </summary>
        Public Function GetComplementaryControls() As List(Of CLS_ComplementaryTemplateControlInfo)
            Dim result As List(Of CLS_ComplementaryTemplateControlInfo) = Nothing
            Try
                Dim EntityObject As New CLS_ComplementaryTemplateControlInfo
                EntityObject.TemplateId = Me._Id
                Dim objAccessObject As New DataLayer.InternalBooks.CLS_ComplementaryTemplateControls
                result = objAccessObject.FindBy(EntityObject)
            Catch ex As Exception
                Console.WriteLine(Errores.Error_102.Descripcion & ex.Message)
                Throw ex
            End Try

            Return result

        End Function

        ''' <summary>
        ''' bCreated is set to True when no template with this description exists and is never reset
        ''' here, so a True passed in by the caller also forces the save.
        ''' </summary>
        Public Function VerifyTemplateStruct(ConnectionString As String, ByRef bCreated As Boolean) As Integer
            Try
                ' The connection string must be given. The save below writes through it.
                If String.IsNullOrEmpty(ConnectionString) Then
                    Throw New Exception("Debe especificar la conexión a la base de datos")
                End If

                ' Description is the lookup key below, so it is required.
                If String.IsNullOrEmpty(Me.Description) Then
                    Throw New Exception("Debe especificar la descripción del documento")
                End If

                ' Looks the template up by description. A found template lends its Id, so the Save
                ' below updates it instead of inserting a duplicate.
                Dim tpl As New CLS_Template(Me.Description)
                If tpl.Id > 0 Then
                    Me.Id = tpl.Id
                Else
                    bCreated = True
                End If

                Dim Result As Integer = 0

                ' Versions compare part by part, as numbers where both parts are numeric, so
                ' "1.10" over a stored "1.9" saves.
                If bCreated OrElse String.IsNullOrEmpty(Me.Version) OrElse CLS_InternalBook_StructVerification.CompareBookVersions(Me.Version, tpl.Version) > 0 Then
                    Result = Save(ConnectionString)
                End If

                ' For a new template, Id takes the inserted key, which Save has also already
                ' stored.
                If bCreated Then Me.Id = Result

                Return Me.Id
            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_47.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        ''' <summary>
        ''' Same as the overload above, passing byCheckaModule through to Save.
        ''' </summary>
        Public Function VerifyTemplateStruct(ConnectionString As String, ByRef bCreated As Boolean, ByVal byCheckaModule As Boolean) As Integer
            Try
                If String.IsNullOrEmpty(ConnectionString) Then
                    Throw New Exception("Debe especificar la conexión a la base de datos")
                End If

                If String.IsNullOrEmpty(Me.Description) Then
                    Throw New Exception("Debe especificar la descripción del documento")
                End If

                Dim tpl As New CLS_Template(Me.Description)
                If tpl.Id > 0 Then
                    Me.Id = tpl.Id
                Else
                    bCreated = True
                End If

                Dim Result As Integer = 0

                If bCreated OrElse String.IsNullOrEmpty(Me.Version) OrElse CLS_InternalBook_StructVerification.CompareBookVersions(Me.Version, tpl.Version) > 0 Then
                    Result = Save(ConnectionString, byCheckaModule)
                End If

                If bCreated Then Me.Id = Result

                Return Me.Id
            Catch ex As Exception

                Dim Message As String = String.Format(Errores.Error_47.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try

        End Function

        ''' <summary>
        ''' Builds the filter only from properties that differ from a fresh instance, so one left at
        ''' or set to its default is not filtered on. For example, BookId 5 with everything else
        ''' default gives a filter with only Cve_Bloq set. Description compares with &lt;&gt;, which
        ''' in Visual Basic treats Nothing as an empty string, so a Nothing Description is not
        ''' filtered on either.
        ''' </summary>
        Public Shared Function SimpleHelp_FindBy(Template As CLS_Template) As CLS_Template()
            Try
                Dim result() As CLS_Template = Nothing

                If Not Template Is Nothing Then
                    Dim TplIn As New CLS_Template
                    Dim oTpl As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
                    With Template

                        'Verificar el libro
                        If .BookId <> TplIn.BookId Then oTpl.Cve_Bloq = Template.BookId

                        'Estilos plantilla comun
                        If .CommonTemplate <> TplIn.CommonTemplate Then oTpl.Common_Template = Template.CommonTemplate

                        'Verificar la descripción de la plantilla
                        If .Description <> TplIn.Description Then oTpl.Desc_Doc = Template.Description

                        'Verificar el ID de la plantilla
                        If .Id <> TplIn.Id Then oTpl.Cve_Doc = Template.Id

                        'Verificar la contraseña
                        If .LastPassword <> TplIn.LastPassword Then oTpl.Ult_Pasw = Template.LastPassword

                        'Verificar la plantilla padre
                        If .ParentTemplate <> TplIn.ParentTemplate Then oTpl.PlantillaPadre = Template.ParentTemplate

                        'Verificar el alto del panel
                        If .PnlHeight <> TplIn.PnlHeight Then oTpl.Alto_Pnlenc = Template.PnlHeight

                        'Verificar el estatus de la plantilla
                        If .Status <> TplIn.Status Then oTpl.Estatus = Template.Status

                        'Realizar la operacion
                        Dim ots As DataLayer.CLS_Template() = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template.SimpleHelp_FindBy(oTpl)

                        If Not ots Is Nothing Then
                            ' Starts with an empty array, so when every row is Nothing the result
                            ' is a zero-length array. Nothing is returned only when Template or
                            ' the data-layer result is Nothing.
                            ReDim result(-1)
                            Dim oItem As CLS_Template
                            With Template
                                For I As Integer = 0 To ots.Length - 1
                                    If Not ots(I) Is Nothing Then
                                        ' Grows the array by one slot per non-null row; each item
                                        ' carries only Id and Description.
                                        ReDim Preserve result(result.Length)
                                        result(result.Length - 1) = New CLS_Template
                                        oItem = result(result.Length - 1)
                                        oItem.Id = ots(I).Cve_Doc
                                        oItem.Description = ots(I).Desc_Doc
                                        'Aquí van todas las propiedades para visualizar en gestores
                                        oItem = Nothing
                                    End If
                                Next
                            End With
                        End If

                    End With
                End If

                Return result

            Catch ex As Exception
                ' Errors are only logged, and the function then ends without a Return, giving
                ' Nothing to the caller.
                Console.WriteLine("Métdo:" & ex.TargetSite.Name & " Descripión:" & ex.Message)
            End Try
        End Function

        Public Shared Function GetSimpleHelpTable() As DataTable
            ' Delegates to the data layer's document configuration lookup table.
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_CONF_DOC.GetSimpleHelpTable()
        End Function

        ''' <summary>
        ''' Same filter rule as SimpleHelp_FindBy, but LastPassword is not used, and Description and
        ''' Status compare trimmed and upper-cased. A Status of " a " therefore matches the default
        ''' "A" and is not filtered on. Calling Trim on a Nothing Description or Status throws,
        ''' which surfaces as the wrapped Error_9 exception.
        ''' </summary>
        Public Shared Function FindBy(ByVal Template As CLS_Template) As List(Of CLS_Template)
            Dim Result As List(Of CLS_Template) = Nothing
            Try
                If Not Template Is Nothing Then
                    Dim TplIn As New CLS_Template
                    Dim oTpl As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
                    With Template

                        'Verificar el libro
                        If .BookId <> TplIn.BookId Then oTpl.Cve_Bloq = Template.BookId

                        'Estilos plantilla comun
                        If .CommonTemplate <> TplIn.CommonTemplate Then oTpl.Common_Template = Template.CommonTemplate

                        'Verificar la descripción de la plantilla
                        If .Description.Trim.ToUpper <> TplIn.Description.Trim.ToUpper Then oTpl.Desc_Doc = Template.Description

                        'Verificar el ID de la plantilla
                        If .Id <> TplIn.Id Then oTpl.Cve_Doc = Template.Id

                        'Verificar la plantilla padre
                        If .ParentTemplate <> TplIn.ParentTemplate Then oTpl.PlantillaPadre = Template.ParentTemplate

                        'Verificar el alto del panel
                        If .PnlHeight <> TplIn.PnlHeight Then oTpl.Alto_Pnlenc = Template.PnlHeight

                        'Verificar el estatus de la plantilla
                        If .Status.Trim.ToUpper <> TplIn.Status.Trim.ToUpper Then oTpl.Estatus = Template.Status

                        'Realizar la operacion
                        Dim ots As DataLayer.CLS_Template() = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Template.FindBy(oTpl)

                        ' Returns Nothing, not an empty list, when nothing matches. Each row is
                        ' wrapped through the constructor that does not keep the record in m_TemplateDAL.
                        If Not ots Is Nothing AndAlso ots.Length > 0 Then
                            Dim ocoll As New List(Of CLS_Template)
                            For Each it In ots
                                If Not it Is Nothing Then
                                    ocoll.Add(New CLS_Template(it))
                                End If
                            Next
                            Result = ocoll
                        End If

                    End With
                End If
            Catch ex As Exception
                Dim Message As String = String.Format(Errores.Error_9.Descripcion, ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

#End Region


    End Class
End Namespace
