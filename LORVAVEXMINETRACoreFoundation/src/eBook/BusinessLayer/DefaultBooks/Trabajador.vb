' Business logic for the eTrabajador book. Worker reads, searches and saves are forwarded to a
' CLS_TrabajadorDAL that each instance owns, and the class also holds the setup code that defines
' and maintains the book's template. ClientsFieldCollection builds the header field list,
' GetClientsBookStructure wraps it with book metadata, and VerifyHelpinFields later attaches
' lookup help ids to two of those stored fields. The GetOrCreate methods look a record up by a
' fixed key and save a new one only when none is found. GetOrCreateDefaultIntegrador calls the
' schedule and subset methods and must save the integrador before linking to its new id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace eBook.BusinessLayer.DefaultBooks
    Public Class Trabajador
        Inherits CLS_BaseDefaultBook
        ''' <summary>
        ''' Key that every lookup in this class passes to CLS_Book.GetId,
        ''' Functions.GetHeaderTableName and SQLFunctions.GetLastAssignedKey. Changing it points all
        ''' of them at a different book record.
        ''' </summary>
        Public Const BookName As String = "eTrabajador"

        ''' <summary>
        ''' Each instance creates its own DAL object, so ConnectionString and every pass-through
        ''' method act on that instance only. The Shared methods never touch it.
        ''' </summary>
        Private _Client As New CLS_TrabajadorDAL
        ''' <summary>
        ''' Returns the same constant that the Shared methods use, so instance and static code agree
        ''' on the book's name.
        ''' </summary>
        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the connection string of this instance's DAL object directly, with no
        ''' copy kept here. GetNextClientCode is Shared and uses CONFIG.SystemConnectionString
        ''' instead.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return _Client.ConnectionString
            End Get
            Set(ByVal value As String)
                _Client.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' These three codes are the lookup keys for GetOrCreateDefaultIntegrador,
        ''' GetOrCreateDefaultSubset and GetOrCreateDefaultSchedule. If a code changes, the existing
        ''' record is no longer found and a new one is saved under the new code.
        ''' </summary>
        Public Const m_DefaultIntegradorCode As String = "eIntegradorTrabajador"
        Public Const m_DefaultSubsetCode As String = "eSubconjuntoTrabajador"
        Public Const m_DefaultScheduleCode As String = "eAgendaTrabajador"

        ''' <summary>
        ''' Stored as the Version of the template that GetClientsBookStructure builds.
        ''' </summary>
        Public Const TemplateVersion As String = "4.1.5.8"

        ''' <summary>
        ''' Runs two passes over the stored template of this book: the country key field, then the
        ''' state id field. In each pass a field that has no help yet (HelpId 0) gets the help id
        ''' and is saved, while a field that already has one is left alone. Both fields must exist
        ''' in the template's Encabezado section, as ClientsFieldCollection adds them, or the pass
        ''' does nothing.
        ''' </summary>
        Public Overrides Sub VerifyHelpinFields()
            Try
                'Primera verificacion
                Dim _HelpId As Integer = Country.GetOrCreateHelp()

                'Obtener plantilla
                Dim _Book As New CLS_Book
                ' If GetBook returns Nothing, reading TemplateId below throws, and the catch block
                ' rewraps that error with the subform-reference message.
                Dim _BookInfo As CLS_BookInfo = _Book.GetBook(BookName)

                'Obtiene el campo Clave
                Dim _TemplateField As New CLS_Template_Fields
                ' FieldName, SectionType and TemplateId together form the search criteria, which
                ' limits the match to the header field of this book's own template.
                _TemplateField.FieldName = Country.TablePrimaryKey
                _TemplateField.SectionType = CLS_Template_Fields.eSectionType.Encabezado
                _TemplateField.TemplateId = _BookInfo.TemplateId

                ' An empty or Nothing result is not an error. The whole first pass is then skipped
                ' and the method moves on to the state field.
                Dim _Collection As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(_TemplateField)

                'Si encontro el campo, agregamos el id de ayuda
                If (Not _Collection Is Nothing AndAlso _Collection.Count > 0) Then
                    ' Only the first match is updated. Any later duplicates keep whatever HelpId
                    ' they already had.
                    _TemplateField = _Collection.Item(0)
                    'Si aplica, se agrega el help a la referencia
                    If _TemplateField.HelpId = 0 Then
                        ' The help id is fetched before the search, so it is looked up or created
                        ' even when the field is missing or already has a help id.
                        _TemplateField.HelpId = _HelpId
                        _TemplateField.Save()
                    End If
                End If

                'Segunda verificación
                'Verifica si existe el HelpId, si no existe lo crea
                Dim _StateHelpId As Integer = State.GetOrCreateHelp()

                'Obtiene el campo clave
                _TemplateField = New CLS_Template_Fields
                ' The second pass repeats the same search pattern with a fresh criteria object, so
                ' no property left over from the country field leaks into this lookup.
                _TemplateField.FieldName = Functions.StateIdField
                _TemplateField.SectionType = CLS_Template_Fields.eSectionType.Encabezado
                _TemplateField.TemplateId = _BookInfo.TemplateId

                ' The result replaces the first pass's collection. Nothing from the first pass is
                ' read after this point.
                _Collection = CLS_Template_Fields.FindBy(_TemplateField)
                'Si la encuentra
                If (Not _Collection Is Nothing AndAlso _Collection.Count > 0) Then
                    _TemplateField = _Collection.Item(0)

                    'Si aplica, se agrega el help a la referencia
                    If _TemplateField.HelpId = 0 Then
                        'Asigna las propiedades para relacionar al pais
                        _TemplateField.ParentField = Country.TablePrimaryKey
                        ' ParentField and FilterField are written only together with a new HelpId.
                        ' A field that already had a help id keeps its existing parent and filter
                        ' settings unchanged.
                        _TemplateField.FilterField = State.CountryIdField

                        _TemplateField.HelpId = _StateHelpId
                        _TemplateField.Save()
                    End If
                End If

            Catch ex As Exception
                ' Only ex.Message is carried into the new Exception, so the original exception
                ' type and inner stack trace do not reach the caller.
                Dim _Message As String = String.Format("Ocurrio un error al tratar de verificar las referencias de los subformularios. Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the id of the help record described as "Pais" and creates that record when none
        ''' exists. When the book id is not positive, execution reaches End Function without a
        ''' Return, and the function yields the Integer default of 0.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Dim _Book As New CLS_Book
            Dim _BookId As Integer = _Book.GetId(BookName)

            ' Computed before the book-id check even though it is only needed on the create path.
            Dim _GroupsTable As String = Functions.GetHeaderTableName(BookName)

            ' GetId must find the book first. On an empty database the method therefore neither
            ' searches nor creates anything.
            If (_BookId > 0) Then
                Dim _Help As New CLS_HELP

                Dim _Criteria As New EntityObjects.CLS_TabEstInfo
                _Criteria.Description = "Pais"

                ' Only Description is set on the criteria at this point. Whatever FindBy matches
                ' on that value alone decides whether an existing record is reused.
                Dim list As List(Of CLS_TabEstInfo) = _Help.FindBy(_Criteria)
                If (Not list Is Nothing AndAlso list.Count > 0) Then
                    ' The first match wins. Its other settings (query, headers, table) are not
                    ' compared with the ones the create branch would write.
                    Return list.Item(0).Id
                Else
                    ' The same criteria object used for the search is filled out and saved, so the
                    ' new record carries the "Pais" description that the next call will search
                    ' for.
                    _Criteria.Field1 = "Id"
                    ' The literal has no {0} placeholder, so String.Format returns it unchanged
                    ' and the book id argument does not appear in the stored query text.
                    _Criteria.Code = String.Format("Select Id, Clave, Nombre From SC_Paises Where Nombre like '%@Search%' ", _BookId.ToString)
                    _Criteria.Header1 = "Clave"
                    ' Points the help at this book's header table name, as
                    ' Functions.GetHeaderTableName reports it.
                    _Criteria.TableName = _GroupsTable

                    ' Returns whatever id the help layer's Save reports for the new record.
                    Return _Help.Save(_Criteria)
                End If
            End If
        End Function

        ''' <summary>
        ''' Same find-or-create flow as GetOrCreateHelp, keyed on the description "CP RFC". Unlike
        ''' that method, it wraps any failure in a new Exception carrying the postal-code message.
        ''' When the book is missing it also falls through and returns 0.
        ''' </summary>
        Public Shared Function GetOrCreateRFCHelp() As Integer
            Try
                Dim _Book As New CLS_Book
                Dim _BookId As Integer = _Book.GetId(BookName)

                Dim _GroupsTable As String = Functions.GetHeaderTableName(BookName)

                If (_BookId > 0) Then
                    Dim _Help As New CLS_HELP

                    Dim _Criteria As New EntityObjects.CLS_TabEstInfo
                    ' This description is the only lookup key, so it must stay distinct from
                    ' "Pais" or the two methods would return each other's record.
                    _Criteria.Description = "CP RFC"

                    Dim list As List(Of CLS_TabEstInfo) = _Help.FindBy(_Criteria)
                    If (Not list Is Nothing AndAlso list.Count > 0) Then
                        Return list.Item(0).Id
                    Else
                        ' This help defines two fields and two headers, while the country help
                        ' defines one of each.
                        _Criteria.Field1 = "Nombre"
                        _Criteria.Field2 = "Id"
                        ' The same literal and unused format argument as in GetOrCreateHelp, so
                        ' both help records store the same query text.
                        _Criteria.Code = String.Format("Select Id, Clave, Nombre From SC_Paises Where Nombre like '%@Search%' ", _BookId.ToString)
                        _Criteria.Header1 = "Nombre"
                        _Criteria.Header2 = "CP"
                        _Criteria.TableName = _GroupsTable

                        Return _Help.Save(_Criteria)
                    End If
                End If
            Catch ex As Exception
                ' Any exception from the book lookup, the search or the save arrives here and is
                ' reported with this message.
                Dim _Message As String = String.Format("Ocurrio un error al tratar de verificar las referencias del Codigo Postal para RFC. Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Straight pass-through to the DAL. Errors are not caught here, so DAL exceptions reach
        ''' the caller unchanged.
        ''' </summary>
        Public Function GetTrabajador(ByVal Id As Long) As CLS_ClientInfo
            Return _Client.GetTrabajador(Id)
        End Function

        ''' <summary>
        ''' Chooses insert or update from the Id alone and returns the DAL's integer result. For
        ''' example, Id 0 goes to Insert, while Id 57 goes to Update of record 57.
        ''' </summary>
        Public Function Save(ByVal Client As CLS_ClientInfo) As Integer
            Try
                If (Not Client Is Nothing) Then
                    ' Any non-zero Id, including a negative one, takes the Update branch.
                    If Client.Id = 0 Then
                        Return _Client.Insert(Client)
                    Else
                        Return _Client.Update(Client)
                    End If
                Else
                    ' This exception is thrown inside the Try, so the caller actually receives it
                    ' rewrapped under the "guardar el comprobante" message, not with this text
                    ' alone.
                    Throw New Exception("El objeto Cliente no ha sido inicializado.")
                End If
            Catch ex As Exception
                ' The message wraps ex.Message. For a null argument, the caller sees both
                ' sentences joined.
                Dim _Message As String = String.Format("Ocurrio un error al tratar de guardar el comprobante, Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Shared and stateless. The caller receives the field definitions in the exact order they
        ''' are added below, and that order is the collection order stored with the template.
        ''' </summary>
        Public Shared Function ClientsFieldCollection() As CLS_Template_Field_Collection
            Try
                ' Visible fields form two columns at Coord_X 0 (width 437 or 200) and Coord_X 325
                ' (width 112), stepping Coord_Y by 20. Most hidden extras sit at Coord_X 538.
                Dim _Collection As New CLS_Template_Field_Collection

                'Campos requeridos ocultos

                Dim _Field As New CLS_Template_Fields
                ' The first three fields are hidden (Hide True), are not mandatory, all have Coord
                ' 0,0 and TabIndex 0, and have length 255.
                With _Field
                    .BaseField = CLS_Template_Fields.BaseFields.Base_1
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = ClientCodeDescriptionField
                    .FieldName = Country.ForeignKeyField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .BaseField = CLS_Template_Fields.BaseFields.Base_1
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = Functions.StateFieldName
                    .FieldName = Functions.StateFieldName
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                _Collection.Add(_Field)
                _Field = New CLS_Template_Fields
                With _Field
                    .BaseField = CLS_Template_Fields.BaseFields.Base_1
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = TownDescriptionField
                    .FieldName = TownField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                _Collection.Add(_Field)

                'A)
                _Field = New CLS_Template_Fields
                ' The worker code: mandatory, at most 20 characters, at the top-left of the form,
                ' and tagged with a SpecialValidation text.
                With _Field
                    .BaseField = CLS_Template_Fields.BaseFields.Base_1
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = Functions.ClientCodeField
                    .Documentation = "Clave del trabajador."
                    .FieldName = Functions.ClientCodeField
                    .FieldType = FieldTypes.TextBox
                    ' A field is mandatory only where isMandatory is set True. Every field that
                    ' never sets it is left at the class default.
                    .isMandatory = True
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .SpecialValidation = "Validacion especial"
                    .TabIndex = 0
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'B)
                _Field = New CLS_Template_Fields
                With _Field
                    .BaseField = CLS_Template_Fields.BaseFields.NoEsBase
                    .Coord_X = 0
                    ' Rows go down the left column in steps of 20: code at 0, name at 20, surname
                    ' at 40, RFC at 60, address at 80, and so on.
                    .Coord_Y = 20
                    .Description = Functions.ClientComercialNameField
                    .Documentation = "Nombre del Trabajador"
                    .FieldName = Functions.ClientNameField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 4
                    .Width = 437
                End With
                _Collection.Add(_Field)

                'C)
                _Field = New CLS_Template_Fields
                With _Field
                    ' Only the first three visible fields set BaseField (Base_1, NoEsBase,
                    ' Base_2). Every field after them leaves BaseField at its default.
                    .BaseField = CLS_Template_Fields.BaseFields.Base_2
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = TitleComercialNameField
                    .Documentation = "Apellido paterno del trabajador."
                    .FieldName = TitleNameField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 8
                    .Width = 437
                End With
                _Collection.Add(_Field)

                'D)
                _Field = New CLS_Template_Fields
                ' One constant serves as Description, Documentation and FieldName of this field,
                ' so the stored column name matches the label text.
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = ClientRFCDescriptionField
                    .Documentation = ClientRFCDescriptionField
                    .FieldName = ClientRFCDescriptionField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 80
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 12
                    .Width = 437
                End With
                _Collection.Add(_Field)

                'G)
                _Field = New CLS_Template_Fields
                With _Field
                    ' The right-hand column starts here. With X 325 and width 112 it ends at 437,
                    ' which lines up with the 437-wide fields on the left.
                    .Coord_X = 325
                    .Coord_Y = 120
                    .Description = ClientZIPDescriptionField
                    .Documentation = ClientZIPDescriptionField
                    .FieldName = ClientZipField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 30
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    ' TabIndex values mostly step by 4 in visual order (0, 4, 8, 12, 16, 20, 24,
                    ' 28, 32), interleaving the two columns row by row instead of by source order.
                    .TabIndex = 32
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'H)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 325
                    .Coord_Y = 100
                    .Description = ClientPhoneDescriptionField
                    .Documentation = ClientPhoneDescriptionField
                    .FieldName = ClientPhoneField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 30
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 24
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'I)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = ClientAddressDescriptionField
                    .Documentation = ClientAddressDescriptionField
                    .FieldName = ClientAddressLine1Field
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 16
                    .Width = 437
                End With
                _Collection.Add(_Field)

                'J)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = ClientPostalAreaDescriptionField
                    .Documentation = ClientPostalAreaDescriptionField
                    .FieldName = ClientPostalAreaField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 80
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 20
                    .Width = 200
                End With
                _Collection.Add(_Field)

                'K)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = ClientCityDescriptionField
                    .Documentation = ClientCityDescriptionField
                    .FieldName = ClientCityField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 28
                    .Width = 200
                End With
                _Collection.Add(_Field)

                'L)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = ClientCoverDelegationDescriptionField
                    .Documentation = ClientCoverDelegationDescriptionField
                    .FieldName = ClientCoverDelegationField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 36
                    .Width = 200
                End With
                _Collection.Add(_Field)

                'M)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 160
                    .Description = ClientStateDescriptionField
                    .Documentation = ClientStateDescriptionField
                    .FieldName = ClientStateField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 44
                    .Width = 200
                End With
                _Collection.Add(_Field)

                'N)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 180
                    .Description = ClientCountryDescriptionField
                    .Documentation = ClientCountryDescriptionField
                    .FieldName = ClientCountryField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 60
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 52
                    .Width = 200
                End With
                _Collection.Add(_Field)

                'N)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 325
                    .Coord_Y = 140
                    .Description = ClientNoInteriorDescriptionField
                    .Documentation = ClientNoInteriorDescriptionField
                    .FieldName = ClientNoInteriorField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 40
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'O)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 325
                    .Coord_Y = 160
                    .Description = ClientoExtNoDescriptionField
                    .Documentation = ClientoExtNoDescriptionField
                    .FieldName = ClientoExtNoField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 48
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'P)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 325
                    .Coord_Y = 180
                    .Description = ClientExternalInvoiceNoDescriptionField
                    .Documentation = ClientExternalInvoiceNoDescriptionField
                    .FieldName = ClientExternalInvoiceNoField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 56
                    .Width = 112
                End With
                _Collection.Add(_Field)

                'Q)
                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    ' Evaluates to 201, one unit below the 200 row, so this 437-wide observations
                    ' field sits under both columns.
                    .Coord_Y = 200 + 1
                    .Description = ClientObservationDescriptionField
                    .Documentation = ClientObservationDescriptionField
                    .FieldName = ClientObservationField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = True
                    .Length = 500

                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 60
                    .Width = 437
                End With
                _Collection.Add(_Field)

                ' --------------------------------------------------------------------------------
                ' CAMPOS PARA EL SEGUNDO GRID CARACTERISTICAS FISICAS
                ' --------------------------------------------------------------------------------
                _Field = New CLS_Template_Fields
                ' The two fields in this block are hidden, 500 wide and stacked at the same
                ' Coord_Y 320. TabIndex 60 here repeats the value of the observations field above.
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = ClientCodeAltDescriptionField
                    .Documentation = ClientCodeAltDescriptionField
                    .FieldName = ClientCodeAltField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False

                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 60
                    .Width = 500
                    .Hide = True
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = ClientNameAlfaNumDescriptionField
                    .Documentation = ClientNameAlfaNumDescriptionField
                    .FieldName = ClientNameAlfaNumField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 250

                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 62
                    .Width = 500
                End With
                _Collection.Add(_Field)

                '' --------------------------------------------------------------------------------
                '' CAMPOS ADICIONALES
                '' --------------------------------------------------------------------------------
                _Field = New CLS_Template_Fields
                With _Field
                    ' Every remaining field sits at Coord_X 538 and steps down by 20 from Coord_Y
                    ' 0 to 320, and all of them are hidden.
                    .Coord_X = 538
                    .Coord_Y = 0
                    .Description = ClientNameAlfa2DescriptionField
                    .Documentation = "Nombre del Trabajador"
                    .FieldName = ClientNameAlfa2Field
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 65
                    .Width = 112
                    .Hide = True
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 20
                    .Description = ClientNameAdditionalDescriptionField
                    .Documentation = "Nombre del Trabajador"
                    .FieldName = ClientNameAdditionalField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 70
                    .Width = 112
                    .Hide = True
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 40
                    .Description = ClientCreationDateField
                    .Documentation = ClientCreationDateDescriptionField
                    .FieldName = ClientCreationDateField
                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 4
                    .Letter = String.Empty
                    .Read_Only = True
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 75
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 60
                    ' DefaultValue is assigned 0 twice in this block, and the later assignment
                    ' leaves it at 0.
                    .DefaultValue = 0
                    .Description = ClientInnactiveDescriptionField
                    .Documentation = ClientInnactiveDescriptionField
                    .DefaultValue = 0
                    .FieldName = ClientInnactiveField
                    ' CheckBox type with Letter set to a key constant. Several of the following
                    ' fields set Letter the same way, in place of the String.Empty used by the
                    ' visible text fields.
                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False 'obligatorio
                    .Hide = True
                    .Length = 50
                    .Letter = Country.ForeignKeyKey
                    .Read_Only = False 'soloLectura
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 80
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 80
                    ' The one hidden checkbox here whose default is 1.
                    .DefaultValue = 1
                    .Description = ClientTrasladoDescriptionField
                    .Documentation = ClientTrasladoDescriptionField
                    .FieldName = ClientTrasladoField
                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = CurrencyKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 85
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 100
                    .DefaultValue = 0

                    .Description = ClientImporteDescriptionField
                    .Documentation = ClientImporteDescriptionField

                    .FieldName = ClientImporteField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = GrantDateKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 90
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 120
                    .DefaultValue = 0


                    .Description = ClientPorcentajeDescriptionField
                    .Documentation = ClientPorcentajeDescriptionField

                    .FieldName = ClientPorcentajeField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VoucherNoKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 95
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 140
                    .DefaultValue = 0

                    .Description = ClientObservationAddDescriptionField
                    .Documentation = "Información adicional del trabajador."

                    .FieldName = ClientObservationAddField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = Date1Key
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 100
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 160
                    .DefaultValue = 0

                    .Description = ClientPromedioDescriptionField
                    .Documentation = ClientPromedioDescriptionField

                    .FieldName = ClientPromedioField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = AccountKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 105
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 180

                    .Description = ClientCountryDescriptionField
                    .Documentation = Country.TableName

                    ' This hidden field is named Country.TablePrimaryKey in the Encabezado
                    ' section, which is exactly what VerifyHelpinFields searches for to attach the
                    ' country help.
                    .FieldName = Country.TablePrimaryKey

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 0
                    .Letter = AccountKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 110
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 200
                    .Description = ClientStateDescriptionField
                    .Documentation = Cancel_ReasonDescriptionField

                    ' Likewise, this is the state id field that VerifyHelpinFields finds in order
                    ' to attach the state help and link it to the country key.
                    .FieldName = Functions.StateIdField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 0
                    .Letter = Country.ForeignKeyKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 115
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 220
                    .Description = ClientSMGDescriptionField
                    .Documentation = ClientSMGDescriptionField

                    .FieldName = ClientSMGField

                    .FieldType = FieldTypes.TextBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 120
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 240
                    .Description = ClientGratificacionDescriptionField
                    .Documentation = ClientGratificacionDescriptionField

                    .FieldName = ClientGratificacionField

                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VendorTypeKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 125
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 260
                    .Description = ClientCorreoEnviarDescriptionField
                    .Documentation = ClientCorreoEnviarDescriptionField

                    .FieldName = ClientCorreoEnviarField

                    ' Several hidden fields from here on share TabIndex 125 and VendorTypeKey as
                    ' Letter.
                    .FieldType = FieldTypes.DateTimePicker
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VendorTypeKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 125
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 280
                    .Description = ClientFechaBajaDescriptionField
                    .Documentation = ClientFechaBajaDescriptionField
                    .FieldName = ClientFechaBajaField
                    .FieldType = FieldTypes.DateTimePicker
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VendorTypeKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 125
                End With
                _Collection.Add(_Field)


                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    .Coord_Y = 300
                    .Description = ClientSueldoDiarioDescriptionField
                    .Documentation = ClientSueldoDiarioDescriptionField
                    .FieldName = ClientSueldoDiarioField
                    .FieldType = FieldTypes.DateTimePicker
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VendorTypeKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 125
                End With
                _Collection.Add(_Field)

                _Field = New CLS_Template_Fields
                With _Field
                    .Coord_X = 538
                    ' Evaluates to 320, continuing the 20-unit step after the field at 300.
                    .Coord_Y = 300 + 20
                    .Description = UmaDescriptionField
                    .Documentation = UmaDescriptionField
                    .FieldName = UmaField
                    .FieldType = FieldTypes.CheckBox
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = VendorTypeKey
                    .Read_Only = False
                    .SectionType = CLS_Template_Fields.eSectionType.Encabezado
                    .TabIndex = 130
                End With
                _Collection.Add(_Field)

                ' Built fresh on every call, so each caller gets a new collection and new field
                ' objects. Below the form's fields, the other columns CLS_TrabajadorDAL writes and reads.
                Return CLS_SinfCatalogBook.AddFields(_Collection, New String() {"NombreComercial", "Referencia", "Email", "Web", "NombreSecundario", "Valor"},
                    New String() {"Id", "ParentId", "IsActive", "RFCType", "CoreBusinessId", "ExecutiveId", "MarketSegmentId", "StatusId", "DiasCredito"})
            Catch ex As Exception
                ' Failures during construction, including one raised inside AddFields, are
                ' reported under the "plantilla de clientes" message.
                Dim _Message As String = String.Format("Ocurrio un error al tratar de inicializar la coleccion de campos para la plantilla de clientes. Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Builds a book descriptor and a template, but saves neither here. Both go into a new
        ''' CLS_BookStructure together with the caller's assembly name.
        ''' </summary>
        Public Function GetClientsBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim _Template As CLS_Template
                Dim _BookInfo As New CLS_BookInfo

                With _BookInfo
                    ' A new book starts with both its initial and its current folio at 1.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the login of the global gUsuario at call time. If that object is not
                    ' set, the resulting error is rewrapped by the catch block.
                    .LastUser = gUsuario.Login
                    .Name = BookName
                    .Description = "Permite el registro de proveedores."
                    .Status = CLS_BookInfo.eStatus.Active
                End With

                _Template = New CLS_Template
                With _Template
                    .Description = BookName
                    ' Calls ClientsFieldCollection, so every structure gets its own new field
                    ' objects.
                    .Fields = ClientsFieldCollection()
                    .Version = TemplateVersion
                End With

                ' The assembly name and this fixed label are passed to the CLS_BookStructure
                ' constructor exactly as written.
                Return New CLS_BookStructure(AssemblyName, _BookInfo, "Nomina 01-v.1", _Template)
            Catch ex As Exception
                ' Wraps any construction error, dropping the original exception type.
                Dim _Message As String = String.Format("Ocurrio un error al tratar de inicializar la estructura del libro. Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
        End Function

        ''' <summary>
        ''' Pass-through with no local error handling. The same is true of GetClientsByClave and
        ''' UpdateTrabajadorTree below.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return _Client.GetSimpleHelpTable
        End Function

        Public Function GetClientsByClave(ByVal Clave As String) As DataTable
            Return _Client.GetClientsByClave(Clave)
        End Function

        ''' <summary>
        ''' The only wrapper that logs and then rethrows the original exception object instead of
        ''' wrapping it. Because it uses Throw ex, the stack trace restarts at this method.
        ''' </summary>
        Public Function FindBy(ByVal Client As CLS_ClientInfo) As List(Of CLS_ClientInfo)
            Dim _List As List(Of CLS_ClientInfo) = Nothing
            Try
                _List = _Client.FindBy(Client)
            Catch ex As Exception
                Console.WriteLine(String.Format("Ocurrio un error al tratar de buscar trabajadores por filtros simples. Descripcion:{0}", ex.Message))
                Throw ex
            End Try
            Return _List
        End Function

        Public Function UpdateTrabajadorTree(ByVal Rows() As System.Data.DataRow) As Boolean
            Return _Client.UpdateTrabajadorTree(Rows)
        End Function

        ''' <summary>
        ''' Shared. Returns the last assigned code plus one, zero-padded to four digits: 41 gives
        ''' "0042", and DBNull gives "0001". It returns Nothing when the value is neither DBNull nor
        ''' numeric, or when the next number would reach 10000 (for example 9999 gives Nothing).
        ''' </summary>
        Public Shared Function GetNextClientCode() As String
            Dim _Result As String = Nothing
            Try
                ' The key is read through CONFIG.SystemConnectionString, not through an instance's
                ' ConnectionString.
                Dim value As Object = SQLFunctions.GetLastAssignedKey(DefaultBooks.Trabajador.BookName, Functions.ClientCodeField, Country.TableName, CONFIG.SystemConnectionString)

                If Not value Is Nothing Then
                    If IsDBNull(value) Then
                        _Result = "0001"
                    ElseIf IsNumeric(value) Then

                        ' CInt(value) + 1 is computed twice. The format "0000" pads values below
                        ' 1000 with zeros, so 7 becomes "0007".
                        If CInt(value) + 1 < 10000 Then
                            _Result = (CInt(value) + 1).ToString("0000")
                        End If
                    End If
                Else
                    ' This throw happens inside the Try, so the caller receives it wrapped in the
                    ' "consecutivo" message.
                    Throw New Exception("No hay un consecutivo disponible.")
                End If
            Catch ex As Exception
                Dim _Message As String = String.Format("Ocurrio un error al tratar de obtener el siguiente consecutvo disponible para este contrato. Descripcion:{0}", ex.Message)
                Console.WriteLine(_Message)
                Throw New Exception(_Message)
            End Try
            ' Reached with Nothing in every case that did not set _Result, so callers must handle
            ' a Nothing code.
            Return _Result
        End Function

        ''' <summary>
        ''' All twelve filters go to the DAL in the same order. How empty strings or zero ids are
        ''' treated is decided there.
        ''' </summary>
        Public Function GetSimpleSearchTable(ByVal ComercialName As String, ByVal RFC As String, ByVal Code As String, ByVal CoreBusinessId As Integer, ByVal ExecutiveId As Integer, ByVal MarketSegmentId As Integer, ByVal StatusId As Integer, ByVal ContactName As String, ByVal CountryId As Integer, ByVal StateId As Integer, ByVal Phone As String, ByVal CampainId As Integer) As DataTable
            Return _Client.GetSimpleSearchTable(ComercialName, RFC, Code, CoreBusinessId, ExecutiveId, MarketSegmentId, StatusId, ContactName, CountryId, StateId, Phone, CampainId)
        End Function

        ''' <summary>
        ''' Passes the hotel id and the date range through unchanged.
        ''' </summary>
        Public Function GetTrabajadorTreeProduction(ByVal HotelId As Integer, ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
            Return _Client.GetTrabajadorTreeProduction(HotelId, InitialDate, FinalDate)
        End Function

        Public Function GetSimpleTreeReport() As DataTable
            Return _Client.GetSimpleTreeReport
        End Function

        ''' <summary>
        ''' Passes the close date, hotel id and both stat codes through unchanged.
        ''' </summary>
        Public Function GetStatisticReport(ByVal CloseDate As Date, ByVal HotelId As Integer, ByVal StatCode1 As String, ByVal StatCode2 As String) As DataTable
            Return _Client.GetStatisticReport(CloseDate, HotelId, StatCode1, StatCode2)
        End Function

        ''' <summary>
        ''' Obtiene o crea un integrador para la empresa con información de la plantilla
        ''' y tabuladores predeterminados.
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            ' Stays Nothing when the book id lookup fails or no schedule can be obtained, and the
            ' method then returns Nothing.
            Dim _Integrador As CLS_IntegradorConfigInfo = Nothing

            'Verificar si existe el integrador
            Dim _IntegradorBAL As New CLS_IntegradorConfigBAL
            ' Looked up by the fixed integrador code.
            Dim _IntegradortEntityObject As CLS_IntegradorConfigInfo = _IntegradorBAL.GetEntityObject(m_DefaultIntegradorCode)

            ' A record with Id 0 or less counts as missing. It goes to the create branch, and that
            ' same object is then filled out and saved.
            If Not _IntegradortEntityObject Is Nothing AndAlso _IntegradortEntityObject.Id > 0 Then
                _Integrador = _IntegradortEntityObject
            Else
                Dim _Book As New CLS_Book
                ' Without this book id nothing is created and the method returns Nothing.
                Dim _BookId As Integer = _Book.GetId(BookName)

                'Crear el integrador
                If _BookId > 0 Then
                    ' Verificar y crear la agenda en caso de ser necesario
                    Dim _Schedule As CLS_ScheduleConfigInfo = GetOrCreateDefaultSchedule()
                    ' Returning here happens before the integrador is saved, so no partial
                    ' integrador is left behind when the schedule is missing.
                    If _Schedule Is Nothing Then Return Nothing

                    ' An object fetched with a non-positive Id is reused, so any properties not
                    ' overwritten below keep their fetched values.
                    If _IntegradortEntityObject Is Nothing Then _IntegradortEntityObject = New CLS_IntegradorConfigInfo

                    With _IntegradortEntityObject
                        .BookId = _BookId
                        .Clave = m_DefaultIntegradorCode
                        .Descripcion = "Integrador predeterminado del libro Proveedor."
                        .Nombre = "Integrador predeterminado del libro Proveedor"
                        ' The schedule must already have its saved id, which is why
                        ' GetOrCreateDefaultSchedule runs before this block.
                        .ScheduleId = _Schedule.Id
                        .UsarAgenda = True
                    End With

                    ' Cargar el ID del integrador creado
                    _IntegradortEntityObject.Id = _IntegradorBAL.Save(_IntegradortEntityObject)


                    'Agregar el subconjunto predeterminado
                    Dim _SubconjuntoPred As CLS_SubsetInfo = GetOrCreateDefaultSubset()

                    ' This link is saved only after the integrador's Save has returned its id.
                    ' Reversing that order would link subset to Id 0.
                    Dim _SubconjuntosBAL As New CLS_SubConjuntosIntegradorBAL()
                    ' Reads Id and Title from the subset, which GetOrCreateDefaultSubset returns
                    ' as Nothing when it cannot find the book.
                    Dim _SubconjuntoIntegradorInfo As New CLS_SubConjuntosIntegradorInfo() With _
                    {
                        .IntegradorId = _IntegradortEntityObject.Id,
                        .SubconjuntoId = _SubconjuntoPred.Id,
                        .SubconjuntoName = _SubconjuntoPred.Title
                    }

                    ' Guardar el nuevo objeto 
                    _SubconjuntosBAL.Save(_SubconjuntoIntegradorInfo)

                    'Agregar tabulador predeterminado (Actividad mensual)
                    Dim _TraBookId As Integer = _Book.GetId(Trabajador.BookName)
                    ' Trabajador.BookName is this class's own BookName, so this lookup repeats the
                    ' one above for the same book.
                    If _TraBookId > 0 Then
                        Dim _IntegradorPestanasBal As New CLS_IntegradorPestanasBAL
                        Dim _IntegradorPestanasInfo As New CLS_IntegradorPestanasInfo With {
                            .BookId = _TraBookId,
                            .IdConfiguracion = _IntegradortEntityObject.Id
                        }

                        ' The tab is added only when FindBy returns nothing for this book and
                        ' integrador pair, so repeated runs do not add a second default tab.
                        Dim _IntPestaList As List(Of CLS_IntegradorPestanasInfo) = _IntegradorPestanasBal.FindBy(_IntegradorPestanasInfo)
                        ' A Nothing list and an empty list are treated alike.
                        If _IntPestaList Is Nothing OrElse _IntPestaList.Count <= 0 Then
                            With _IntegradorPestanasInfo
                                .BookId = _TraBookId
                                .IdConfiguracion = _IntegradortEntityObject.Id
                                .OrderIndex = 1
                                .PageDescription = "Tabulador predeterminado del Libro Proveedor."
                                .PageName = "Por Trabajador"
                                ' Relates the tab to records through Country.ForeignKeyName with a
                                ' one-to-many relation.
                                .RelationFieldName = Country.ForeignKeyName
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToMany
                            End With
                            _IntegradorPestanasBal.Save(_IntegradorPestanasInfo)
                        End If
                    End If

                    ' Assigned even if the subset or tab steps did nothing, as long as no
                    ' exception escaped.
                    _Integrador = _IntegradortEntityObject
                End If
            End If

            ' Either the existing integrador, the newly created one, or Nothing.
            Return _Integrador
        End Function


        ''' <summary>
        ''' Returns the schedule stored under m_DefaultScheduleCode and creates it when absent. Any
        ''' non-Nothing result counts as existing, with no Id check, which differs from the
        ''' integrador method.
        ''' </summary>
        Public Function GetOrCreateDefaultSchedule() As CLS_ScheduleConfigInfo
            Dim _schedule As CLS_ScheduleConfigInfo = Nothing

            ' Revisar si existe el calendario
            Dim _ScheduleConfigBal As New CLS_ScheduleConfigBAL
            ' Looked up by the fixed schedule code.
            Dim _currentSchedule As CLS_ScheduleConfigInfo = _ScheduleConfigBal.GetScheduleConfig(m_DefaultScheduleCode)

            If Not _currentSchedule Is Nothing Then
                _schedule = _currentSchedule
            Else

                Dim _Book As New CLS_Book
                ' The book id comes from AccountingMonth.BookName, not from this class's book. If
                ' that book is missing, the method returns Nothing and
                ' GetOrCreateDefaultIntegrador stops early.
                Dim _BookId As Integer = _Book.GetId(AccountingMonth.BookName)

                If _BookId > 0 Then
                    ' Always true at this point, because this branch is entered only when the
                    ' lookup returned Nothing.
                    If _currentSchedule Is Nothing Then _currentSchedule = New CLS_ScheduleConfigInfo

                    ' lleno el objeto
                    With _currentSchedule
                        .BookId = _BookId
                        .Code = m_DefaultScheduleCode
                        .Description = " Agenda predeterminada del libro Proveedor."
                        ' Calls this class's GetOrCreateHelp, which can itself save a help record.
                        ' If it hits its fallthrough path, Help1Id is set to 0.
                        .Help1Id = GetOrCreateHelp()
                        .Name = "Agenda general del libro Proveedor."
                    End With

                    ' Cargar el ID del calendario creado
                    _currentSchedule.Id = _ScheduleConfigBal.Save(_currentSchedule)
                    ' The object carries the id returned by Save, and GetOrCreateDefaultIntegrador
                    ' reads that id.
                    _schedule = _currentSchedule
                End If
            End If
            ' Nothing when the accounting-month book was not found.
            Return _schedule
        End Function

        ''' <summary>
        ''' Returns the subset stored under m_DefaultSubsetCode and creates it when absent. A
        ''' non-Nothing result is reused as is.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim _subconjunto As CLS_SubsetInfo = Nothing

            ' Revisar si existe el sub conjunto
            Dim _subconjuntoBal As New InternalBooks.CLS_SubSet
            ' Looked up by the fixed subset code through InternalBooks.CLS_SubSet.
            Dim _currentSubconjunto As CLS_SubsetInfo = _subconjuntoBal.GetSubSetConfiguration(m_DefaultSubsetCode)

            ' Any non-Nothing result counts as existing, without an Id check.
            If Not _currentSubconjunto Is Nothing Then
                _subconjunto = _currentSubconjunto
            Else
                Dim _Book As New CLS_Book
                ' Uses this class's book, the same id GetOrCreateDefaultIntegrador already
                ' resolved.
                Dim _BookId As Integer = _Book.GetId(Trabajador.BookName)

                If _BookId > 0 Then
                    ' Always creates a new object here, because this branch runs only when the
                    ' lookup returned Nothing.
                    If _currentSubconjunto Is Nothing Then _currentSubconjunto = New CLS_SubsetInfo

                    With _currentSubconjunto
                        .AllowEdit = True
                        .AllowNew = True
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = True
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        ' SourceId is only meaningful together with SourceType Libro, which ties
                        ' the subset to this book's id.
                        .SourceId = _BookId
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.Libro
                        .Title = "Subconjunto de proveedores disponibles."
                    End With

                    ' The id from Save is stored on the object so the integrador link can use it
                    ' as SubconjuntoId.
                    _currentSubconjunto.Id = _subconjuntoBal.Save(_currentSubconjunto)
                    _subconjunto = _currentSubconjunto
                End If
            End If

            ' Nothing when the book lookup failed. GetOrCreateDefaultIntegrador reads Id from this
            ' result without checking it first.
            Return _subconjunto
        End Function

    End Class
End Namespace
