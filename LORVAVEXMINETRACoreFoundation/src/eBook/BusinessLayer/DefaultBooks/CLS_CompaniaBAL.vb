' Keeps the company-information book: it passes reads and saves through to a single
' CLS_CompaniaDAO and can build that book's complete structure. CLS_Book finds the stored book by
' the literal name "eFact_CompanyInfo". GetHelpCompany finds or creates the RFC help entry. The
' Verify methods attach catalog helps to the book's template fields. GetCompanyInfoBookStructure
' works without any stored data. GetHelpCompany and the Verify methods need the book to exist
' already, because they read its Id or TemplateId.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Common
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook.BusinessLayer.DefaultBooks

    ''' <summary>
    ''' Has no explicit constructor; each instance creates its own DAO, so settings such as the
    ''' connection string belong to that one instance.
    ''' </summary>
    Public Class CLS_CompaniaBAL

        ''' <summary>
        ''' Same text as the literal "eFact_CompanyInfo" used throughout the methods below, which do
        ''' not read this constant, so changing it alone leaves them looking up the old name.
        ''' </summary>
        Public Const BookName As String = "eFact_CompanyInfo"
        ''' <summary>
        ''' Every data call in this class goes through this one DAO instance, so its state,
        ''' including ConnectionString, is shared by all of them.
        ''' </summary>
        Private dao As New CLS_CompaniaDAO
        ''' <summary>
        ''' Nothing in this class reads this constant; GetCompanyInfoBookStructure stamps its
        ''' template with its own literal version.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.9"

        ''' <summary>
        ''' Stores nothing here; get and set go straight to the DAO, so set it before calling any of
        ''' the dao-backed methods on this instance.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return dao.ConnectionString
            End Get
            Set(ByVal value As String)
                dao.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Straight pass-through to the DAO; no caching, so each call reads again.
        ''' </summary>
        Public Function GetCompaniaInfo() As EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Return dao.GetCompaniaInfo
        End Function

        Public Function GetCompaniaInfoAsTable() As DataTable
            Return dao.GetCompaniaInfoAsTable()
        End Function

        ''' <summary>
        ''' Returns the DAO's table schema unchanged; exceptions come back out to the caller.
        ''' </summary>
        Public Function GetCompaniaTableSchema() As DataTable
            Try
                Dim _Table As DataTable = dao.GetCompaniaTableSchema()
                Return _Table
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Chooses insert or update from the entity's Id alone and returns whatever Integer the DAO
        ''' call returns.
        ''' </summary>
        Public Function Save(CompaniaInfo As EntityObjects.DefaultBooks.CLS_CompaniaInfo) As Integer
            ' An Id of 0 means the record is new: Id 0 goes to Insert, while Id 7 (or any other
            ' value, including a negative one) goes to Update.
            If CompaniaInfo.Id = 0 Then
                Return dao.Insert(CompaniaInfo)
            Else
                Return dao.Update(CompaniaInfo)
            End If
        End Function

        Public Function GetDocumentNumber() As Integer
            Return dao.GetDocumentNumber()
        End Function

        ''' <summary>
        ''' Returns the Id of the RFC help entry and creates that entry on first use; when the book
        ''' is not found, or its Id is not positive, no Return runs and the Function yields
        ''' Integer's default, 0.
        ''' </summary>
        Public Function GetHelpCompany() As Integer
            Try
                Dim _bookBC As New CLS_Book
                ' Looks the book up by the literal name, which matches BookName; the book's Id is
                ' then checked before it is used.
                Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
                If Not _bookInfo Is Nothing Then
                    Dim _hasBook As Boolean = _bookInfo.Id > 0
                    If _hasBook Then
                        Dim _helpBC As New CLS_HELP
                        Dim _tabHelpInfo As New CLS_TabEstInfo
                        _tabHelpInfo.Description = "Ayuda para el campo RFC"
                        ' The search key is the Description alone, so the text set just above must
                        ' stay the same; if it changes, the old entry is no longer found and a new
                        ' one is saved.
                        Dim _tabHelpList As List(Of CLS_TabEstInfo) = _helpBC.FindBy(_tabHelpInfo)
                        ' Treats a Nothing result and an empty list the same way, both leading to
                        ' creation.
                        Dim _hasTabHelp As Boolean = Not _tabHelpList Is Nothing AndAlso _tabHelpList.Count > 0
                        If _hasTabHelp Then
                            ' When several entries share the description, the first one returned
                            ' wins.
                            Return _tabHelpList(0).Id
                        Else
                            ' The same object that served as the search filter is filled in and
                            ' saved. Its Description therefore still holds the search text, so the
                            ' next call's FindBy finds this row.
                            _tabHelpInfo.Field1 = "Codigo"
                            _tabHelpInfo.Field2 = "Razon Social"
                            ' The query embeds the numeric book Id as text; for example, an Id of
                            ' 12 gives "...WHERE ID=12".
                            _tabHelpInfo.Code = "SELECT * FROM efact_companyinfo WHERE ID=" & _bookInfo.Id.ToString
                            _tabHelpInfo.Header1 = "Codigo"
                            _tabHelpInfo.Header2 = "Razón Social"
                            _tabHelpInfo.TableName = _bookInfo.HeaderTableName
                            ' Returns whatever Integer the help layer's Save yields for the new
                            ' entry.
                            Return _helpBC.Save(_tabHelpInfo)
                        End If
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Builds in memory a complete description of the company book: a header, thirteen form
        ''' fields laid out in one column, and a template. It wraps them in a CLS_BookStructure for
        ''' the given assembly name. Nothing is saved here.
        ''' </summary>
        Public Function GetCompanyInfoBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
            Try
                ' The header table name and the book name use the same string, so both are set
                ' from the same literal.
                Dim _bookHeadTableName As String = "eFact_CompanyInfo"
                Dim _bookInfoHeader As New CLS_BookInfo
                With _bookInfoHeader
                    ' Both folios start at 1 for a newly created book.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the global session user, so a user must be logged in before this is
                    ' called; otherwise the failure is reported through the catch below.
                    .LastUser = gUsuario.Login
                    .Name = "eFact_CompanyInfo"
                    .HeaderTableName = _bookHeadTableName
                    .Description = "Información de la Compañía"
                    .Status = CLS_BookInfo.eStatus.Active
                End With
                ' Each field is a fresh object added in order. The order of addition, the Coord_Y
                ' values and the TabIndex values all agree: Y climbs by 20 from 0 to 240 and
                ' TabIndex by 4 from 0 to 48 across the thirteen fields.
                Dim _Template_Fields_Collection As New CLS_Template_Field_Collection
                Dim _Template_Fields As CLS_Template_Fields
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Codigo"
                    .Documentation = "Codigo"
                    .FieldName = "Codigo"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    ' Every field here is placed in section "E", the same section the Verify
                    ' methods filter on.
                    .SectionType = "E"c
                    ' Codigo is the only field given a SpecialValidation value.
                    .SpecialValidation = "True"
                    .TabIndex = 0
                    .Width = 112
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Razón Social"
                    .Documentation = "Razón Social de la Compañia"
                    .FieldName = "Razon Social"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 400
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Nombre Comercial"
                    .Documentation = "Nombre Comercial"
                    .FieldName = "Nombre Comercial"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 80
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    .Width = 400
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "R.F.C."
                    .Documentation = "Registro Federal de Contribuyentes de la Compañia"
                    .FieldName = "RFC"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 30
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                    .Width = 112
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "UID"
                    .Documentation = "Unique ID"
                    .FieldName = "UID"
                    .FieldType = "Texto"
                    .isMandatory = False
                    .Length = 30
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                    .Width = 112
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "Contacto"
                    .Documentation = "Nombre del Contacto"
                    .FieldName = "Contacto"
                    .FieldType = "Texto"
                    .isMandatory = False
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                    .Width = 400
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "Calle"
                    .Documentation = "Calle"
                    .FieldName = "Calle"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 80
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                    .Width = 200
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = "No. Exterior"
                    .Documentation = "No. Exterior"
                    .FieldName = "No. Exterior"
                    .FieldType = "Texto"
                    .isMandatory = False
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 28
                    .Width = 200
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 160
                    .Description = "No. Interior"
                    .Documentation = "No. Interior"
                    .FieldName = "No. Interior"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 32
                    .Width = 200
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 180
                    .Description = "Referencia"
                    .Documentation = "Referencia"
                    .FieldName = "Referencia"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 36
                    .Width = 200
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 200
                    .Description = "Entidad"
                    .Documentation = "Entidad"
                    .FieldName = "Entidad"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 40
                    .Width = 200
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 220
                    .Description = "C.P."
                    .Documentation = "C.P."
                    .FieldName = "CP"
                    .FieldType = "Texto"
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 44
                    .Width = 112
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                _Template_Fields = New CLS_Template_Fields
                With _Template_Fields
                    .Coord_X = 0
                    .Coord_Y = 240
                    .Description = "Aduana"
                    .Documentation = "Aduana"
                    .FieldName = "Aduana"
                    .FieldType = "Texto"
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 48
                    .Width = 112
                End With
                _Template_Fields_Collection.Add(_Template_Fields)
                ' The template's Description is the book name, tying the template to the header
                ' built above.
                Dim _Template_Info As New CLS_Template
                With _Template_Info
                    .Description = _bookInfoHeader.Name
                    ' Below the form's fields, the columns CLS_CompaniaDAO writes and reads.
                    .Fields = InternalBooks.CLS_SinfCatalogBook.AddFields(_Template_Fields_Collection,
                        New String() {"RazonSocial", "noExterior", "noInterior", "Colonia", "Localidad", "Municipio", "Estado", "Pais", "CodigoPostal", "Telefono"},
                        New String() {})
                    ' This literal is set independently of the TemplateVersion constant.
                    .Version = "3.6.0.0"
                End With
                ' The header table name is passed again next to the header that already carries
                ' it, so the two values must stay equal.
                Dim _struc As New CLS_BookStructure(_AssemblyName, _bookInfoHeader, _bookHeadTableName, _Template_Info)
                Return _struc
            Catch ex As Exception
                ' The new exception carries only the combined message, prefixed with the Spanish
                ' error text; the original exception object is not attached to it.
                Dim _str As String = "Error al obtener estructura del documento." & ex.Message
                Console.WriteLine(_str)
                Throw New Exception(_str)
            End Try
        End Function

        ''' <summary>
        ''' Runs the six help checks one after another. An exception in one of them stops the rest,
        ''' since none is caught here.
        ''' </summary>
        Public Sub VerifyHelpsInFieldsCCE()
            VerifyPaisesHelpInField()
            VerifyEstadoHelpInField()
            VerifyMunicipioHelpInField()
            VerifyColoniaHelpInField()
            VerifyLocalidadHelpInField()
            VerifyCPHelpInField()
        End Sub

        ''' <summary>
        ''' Looks up the book's "Entidad" field in section E and points its help at the country help
        ''' returned by Country.GetOrCreateHelp. It requires the book to exist: a Nothing result
        ''' from GetBook fails at the TemplateId read and is rethrown.
        ''' </summary>
        Public Sub VerifyPaisesHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                ' The new object serves only as a search filter: FieldName, SectionType and
                ' TemplateId are the criteria.
                _Template_Fields.FieldName = "Entidad"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                ' Only the first match is changed; any further matches stay as they are.
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    ' The help Id is assigned and saved on every call, even when the field already
                    ' points at that help.
                    _Template_Fields.HelpId = eBOOK.DataLayer.DefaultBooks.Country.GetOrCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Same lookup and save as VerifyPaisesHelpInField, here for the "Estado" field and the
        ''' help created by cceEstado.
        ''' </summary>
        Public Sub VerifyEstadoHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                ' "Estado" is not among the thirteen form fields built in
                ' GetCompanyInfoBookStructure; it appears only in the AddFields column list there.
                ' The search finds it only if that column is stored as a template field in section
                ' E.
                _Template_Fields.FieldName = "Estado"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    ' A new catalog object is created on each call, and its GetorCreateHelp
                    ' supplies the help Id.
                    _Template_Fields.HelpId = New BookDeAyudas.cceEstado().GetorCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Same pattern, here for the "Municipio" field and the municipalities catalog (cceLocalidades, help AyuMunicipios).
        ''' </summary>
        Public Sub VerifyMunicipioHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                ' Like "Estado", this field name appears only in the AddFields column list, not
                ' among the thirteen form fields.
                _Template_Fields.FieldName = "Municipio"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    ' Uses the same catalog class as VerifyLocalidadHelpInField, so both fields
                    ' receive whatever help Id cceLocalidades returns.
                    _Template_Fields.HelpId = New BookDeAyudas.cceLocalidades().GetorCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Same lookup and save, here for the "Colonia" field and the help created by cceColonias.
        ''' </summary>
        Public Sub VerifyColoniaHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                ' Found only if "Colonia", one of the AddFields column names, is stored as a
                ' section-E template field.
                _Template_Fields.FieldName = "Colonia"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    _Template_Fields.HelpId = New BookDeAyudas.cceColonias().GetorCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Same lookup and save, for the "Localidad" field; the help comes from cceLocalidades.
        ''' </summary>
        Public Sub VerifyLocalidadHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                _Template_Fields.FieldName = "Localidad"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    ' This is the same call that VerifyMunicipioHelpInField makes.
                    _Template_Fields.HelpId = New BookDeAyudas.cceLocalidades().GetorCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        ''' <summary>
        ''' Same lookup and save, for the "CP" field and the help created by cceCodigosPostales.
        ''' </summary>
        Public Sub VerifyCPHelpInField()
            Dim _bookBC As New CLS_Book
            Dim _bookInfo As CLS_BookInfo = _bookBC.GetBook("eFact_CompanyInfo")
            Dim _Template_Fields As New CLS_Template_Fields
            Try
                ' "CP" is one of the thirteen form fields built in GetCompanyInfoBookStructure,
                ' where it is set to section "E", so it matches this filter when the stored
                ' template was built from that structure.
                _Template_Fields.FieldName = "CP"
                _Template_Fields.SectionType = "E"
                _Template_Fields.TemplateId = _bookInfo.TemplateId
                Dim _Template_Fields_Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_Template_Fields)
                Dim _hasField As Boolean = Not _Template_Fields_Collection Is Nothing AndAlso _Template_Fields_Collection.Count > 0
                If _hasField Then
                    _Template_Fields = _Template_Fields_Collection(0)
                    _Template_Fields.HelpId = New BookDeAyudas.cceCodigosPostales().GetorCreateHelp()
                    _Template_Fields.Save()
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
