Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Business rules for the eClient book: template fields, lookup helps, the default integrador,
    ''' schedule and subset, and pass-through data access.
    ''' </summary>
    Public Class Client
        Inherits CLS_BaseDefaultBook

        ''' <summary>
        ''' Only GetOrCreateDefaultIntegrador reads this constant. The other methods here pass the
        ''' literal "eClient" to GetBook, GetId and GetHeaderTableName, so a rename must change
        ''' those literals and Book_Name too.
        ''' </summary>
        Public Const BookName As String = "eClient"

        ''' <summary>
        ''' Each Client instance owns its own DAL, and with it its own connection string.
        ''' </summary>
        Private m_DAL As New CLS_ClientDAL
#Region "Helpers"
        ''' <summary>
        ''' These codes are the lookup keys for the get-or-create methods below. Renaming one leads
        ''' to a second default record being created.
        ''' </summary>
        Public Const m_DefaultIntegradorCode As String = "eIntegradorClientes"
        ''' <summary>
        ''' GetOrCreateDefaultSubset passes this code to GetSubSetConfiguration. When nothing is
        ''' found, it stores the code as the new subset's Code, so the next call finds that record.
        ''' </summary>
        Public Const m_DefaultSubsetCode As String = "eSubconjuntoClientes"
        ''' <summary>
        ''' GetOrCreateDefaultSchedule uses this code the same way with GetScheduleConfig: first as
        ''' the lookup key, then as the Code of the schedule it creates.
        ''' </summary>
        Public Const m_DefaultScheduleCode As String = "eAgendaCRM"
#End Region

        ''' <summary>
        ''' The template version also appears as a literal in GetClientsBookStructure. Keep the two
        ''' equal.
        ''' </summary>
        Public Const TemplateVersion As String = "4.7.0.5"

        ''' <summary>
        ''' Returns the same name as the BookName constant.
        ''' </summary>
        Public Overrides ReadOnly Property Book_Name As String
            Get
                ' This is a literal, not the BookName constant, so a rename has to change both.
                Return "eClient"
            End Get
        End Property

        ''' <summary>
        ''' Passes straight through to this instance's DAL. Set it before any instance data call.
        ''' The Shared members do not read it.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                ' m_DAL is created by its field initializer and is not reassigned in this class,
                ' so the getter returns whatever string that DAL currently holds.
                Return m_DAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Links the eEstado and eMunicipio template fields to their lookup helps. A field that
        ''' already has a non-zero HelpId is left untouched, so repeated calls change nothing once
        ''' the fields are linked. A missing field is skipped without error.
        ''' </summary>
        Public Overrides Sub VerifyHelpinFields()
            ' Nothing here groups the two field saves. If the State help or the eMunicipio update
            ' fails after eEstado was saved, that save stays in place while the exception is
            ' rethrown.
            Try

                ' The Country help is fetched or created before the template lookup, so it exists
                ' even if the eEstado field is absent.
                Dim Y As Integer = Country.GetOrCreateHelp()

                'Create the helpin field
                Dim BookBO As New CLS_Book
                ' If the eClient book is not registered, BookInfo is Nothing and the next access
                ' fails inside the Try. It surfaces as the wrapped error below.
                Dim BookInfo As CLS_BookInfo = BookBO.GetBook("eClient")

                ' FieldBD is the example object passed to FindBy. FieldName, SectionType and
                ' TemplateId are the values set for the search, matching how
                ' ClientsFieldCollection declares eEstado in section "E".
                Dim FieldBD As New CLS_Template_Fields
                FieldBD.FieldName = "eEstado"
                FieldBD.SectionType = "E"
                FieldBD.TemplateId = BookInfo.TemplateId
                Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldBD)
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then

                    ' Only the first match is linked. From here FieldBD is the stored record, so
                    ' the Save below writes that record back with HelpId as the only value this
                    ' method changes.
                    FieldBD = Fields(0)
                    If FieldBD.HelpId = 0 Then
                        FieldBD.HelpId = Y ' estado
                        FieldBD.Save()
                    End If
                End If

                ' The State help is resolved after eEstado has been handled, because eMunicipio is
                ' configured as dependent on eEstado.
                Dim U As Integer = State.GetOrCreateHelp()

                ' A new example object is needed because FieldBD now holds the stored eEstado
                ' record. Reusing it would carry that record's values into the eMunicipio search.
                FieldBD = New CLS_Template_Fields
                FieldBD.FieldName = "eMunicipio"
                FieldBD.SectionType = "E"
                FieldBD.TemplateId = BookInfo.TemplateId
                Fields = CLS_Template_Fields.FindBy(FieldBD)
                If Fields IsNot Nothing AndAlso Fields.Count > 0 Then

                    FieldBD = Fields(0)
                    If FieldBD.HelpId = 0 Then
                        ' ParentField and FilterField tie eMunicipio's list to the value chosen in
                        ' eEstado. They are written only in the same step that first assigns the
                        ' help.
                        FieldBD.ParentField = "eEstado"
                        ' The filter column name comes from State.CountryIdField rather than from
                        ' a literal in this class.
                        FieldBD.FilterField = State.CountryIdField
                        FieldBD.HelpId = U ' municipio
                        FieldBD.Save()
                    End If
                End If

            Catch ex As Exception
                ' The same formatted text is built twice, once for the console and once for the
                ' thrown exception, so a wording change must be made in both places.
                Dim sqlError As String = String.Format("Error obteniendo las ayudas de los campos del libro de clientes {0}", ex.Message)
                Console.WriteLine(sqlError)
                ' Only the message of the caught exception is carried into the new one.
                Throw New Exception(String.Format("Error obteniendo las ayudas de los campos del libro de clientes {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Returns the id of the help described as "Clientes", creating it on first use. It returns
        ''' 0 when the eClient book is not registered. The lookup matches on Description alone, so
        ''' any existing help with that description is reused.
        ''' </summary>
        Public Shared Function GetOrCreateHelp() As Integer


            ' GetId gives the registered id of the book. Anything above 0 counts as registered; 0
            ' or less skips straight to the final Return 0.
            Dim B As New CLS_Book
            Dim BookId As Integer = B.GetId("eClient")
            ' The header table name is fetched before the BookId test, so this call runs even when
            ' the method ends up returning 0.
            Dim HeaderTable As String = Functions.GetHeaderTableName("eClient")

            If BookId > 0 Then


                ' Only Description is set before FindBy. Field1, Code, Header1 and TableName are
                ' filled only on the create path.
                Dim H As New CLS_HELP
                Dim Info As New CLS_TabEstInfo
                Info.Description = "Clientes"

                Dim List As List(Of CLS_TabEstInfo) = H.FindBy(Info)
                If List IsNot Nothing AndAlso List.Count > 0 Then
                    ' If several helps share the description, the first one in the returned list
                    ' wins.
                    Return List(0).Id
                Else
                    ' Field1 and Header1 both name eRazonSocial, which ClientsFieldCollection
                    ' declares as the mandatory client name field.
                    Info.Field1 = "eRazonSocial"
                    ' The book's numeric id fills the FROM position. For BookId 12 the text is
                    ' "Select * from 12 where (Status in (0,1))". Only rows with Status 0 or 1 are
                    ' listed.
                    Info.Code = String.Format("Select * from {0} where (Status in (0,1))", BookId.ToString())

                    Info.Header1 = "eRazonSocial"
                    ' TableName comes from GetHeaderTableName, while Code refers to the book by
                    ' its numeric id. Both point at the eClient book.
                    Info.TableName = HeaderTable

                    ' Save returns the id of the new help, which callers store as a HelpId.
                    Return H.Save(Info)
                End If
            End If

            ' GetOrCreateDefaultSchedule stores this 0 as Help1Id when the eClient book is
            ' missing.
            Return 0
        End Function

        ''' <summary>
        ''' Same get-or-create pattern as GetOrCreateHelp, keyed on the description "RFC". It lists
        ''' eClave next to eRazonSocial. It returns 0 when the eClient book is not registered.
        ''' </summary>
        Public Shared Function GetOrCreateRFCHelp() As Integer

            ' Unlike GetOrCreateHelp, every failure here, from GetId through Save, is caught and
            ' rethrown as a new Exception whose message starts with "Error obteniendo las ayudas
            ' RFC".
            Try

                Dim B As New CLS_Book
                Dim BookId As Integer = B.GetId("eClient")
                Dim HeaderTable As String = Functions.GetHeaderTableName("eClient")

                If BookId > 0 Then
                    Dim H As New CLS_HELP
                    Dim Info As New CLS_TabEstInfo
                    Info.Description = "RFC"

                    ' As in GetOrCreateHelp, the search sets only Description, so any help already
                    ' described as "RFC" is reused whatever its fields or table.
                    Dim List As List(Of CLS_TabEstInfo) = H.FindBy(Info)
                    If List IsNot Nothing AndAlso List.Count > 0 Then
                        Return List(0).Id
                    Else
                        ' eClave takes the first Field and Header slot and eRazonSocial the
                        ' second, so the Field and Header pairs line up slot by slot.
                        Info.Field1 = "eClave"
                        Info.Field2 = "eRazonSocial"
                        Info.Code = String.Format("Select * from {0} where (Status in (0,1))", BookId.ToString())

                        Info.Header1 = "eClave"
                        Info.Header2 = "eRazonSocial"
                        Info.TableName = HeaderTable

                        ' The value Save returns is handed back directly as the new help's id.
                        Return H.Save(Info)
                    End If
                End If
            Catch ex As Exception
                Dim sqlError As String = String.Format("Error obteniendo las ayudas RFC {0}", ex.Message)
                Console.WriteLine(sqlError)
                ' The console line and the thrown message use the same format. The new exception
                ' keeps only the message text of the caught one.
                Throw New Exception(String.Format("Error obteniendo las ayudas RFC {0}", ex.Message))
            End Try
            ' Every path inside the Try either returns or throws, so this line is reached only
            ' when BookId is 0 or less.
            Return 0
        End Function

        ''' <summary>
        ''' The three GetClient overloads are chosen by argument type: a Long id, an RFC string, or
        ''' an RFC plus an Integer ID. A lone Integer argument widens to Long and so reaches this
        ''' overload.
        ''' </summary>
        Public Function GetClient(ByVal Id As Long) As CLS_ClientInfo
            Return m_DAL.GetClient(Id)
        End Function

        Public Function GetClients() As List(Of CLS_ClientInfo)
            Return m_DAL.GetClients()
        End Function

        ''' <summary>
        ''' The DAL's integer result is returned unchanged. This layer adds no check on the id or
        ''' the text.
        ''' </summary>
        Public Function UpdateObservacion(ByVal id As Integer, ByVal observ As String) As Integer
            Return m_DAL.UpdateObservacion(id, observ)
        End Function

        Public Function GetClient(ByVal RFC As String) As CLS_ClientInfo
            Return m_DAL.GetClient(RFC)
        End Function


        ''' <summary>
        ''' The DAL decides existence from the RFC alone.
        ''' </summary>
        Public Function ClientExists(ByVal RFC As String) As Boolean
            Return m_DAL.ClientExists(RFC)
        End Function
        ''' <summary>
        ''' Id 0 means a new client and is inserted. Any other Id is updated. Both paths return the
        ''' DAL result.
        ''' </summary>
        Public Function Save(ByVal Client As CLS_ClientInfo) As Integer
            ' The Try also covers the DAL calls. An insert or update failure therefore reaches the
            ' caller with the same "Ha generado el siguiente erro al guardar el cliente:" prefix
            ' as the empty-client case.
            Try
                If Client IsNot Nothing Then
                    ' Worked example: a CLS_ClientInfo created fresh with Id 0 goes to Insert, and
                    ' one whose Id is 15 goes to Update.
                    If Client.Id = 0 Then
                        Return m_DAL.Insert(Client)
                    Else
                        Return m_DAL.Update(Client)
                    End If
                Else
                    ' A Nothing client is rejected here. The Catch below then rewraps the message
                    ' with its own prefix.
                    Throw New Exception("El cliente que intenta guardar está vacío")
                End If
            Catch ex As Exception
                Dim sqlError As String = String.Format("Ha generado el siguiente erro al guardar el cliente: {0}", ex.Message)
                Console.WriteLine(sqlError)
                ' The new exception carries only the formatted message. The caught exception is
                ' not attached as its InnerException.
                Throw New Exception(sqlError)
            End Try
        End Function

        ''' <summary>
        ''' The result is returned by assigning to the function name. The Integer comes from
        ''' GetBindingId for the eClient book and the given field.
        ''' </summary>
        Public Function GetBindingTable(ByVal FieldName As String) As Integer
            ' DALh is a separate data object from m_DAL, and this method sets no connection string
            ' on it, so the instance ConnectionString is not passed along.
            Dim DALh As New eBOOK.DataLayer.CLS_TAB_EST
            ' The same FieldName is passed for both name arguments of the binding lookup.
            GetBindingTable = DALh.GetBindingId("eClient", FieldName, FieldName)
        End Function

        ''' <summary>
        ''' Declares every field of the eClient template header. All fields use section "E".
        ''' Coord_X/Coord_Y place a field on the form, and TabIndex sets the tab order. Fields with
        ''' Hide = True are defined but not shown.
        ''' </summary>
        Public Shared Function ClientsFieldCollection() As CLS_Template_Field_Collection
            ' The Try wraps the whole build, including the help lookup for eClaveBanco and the
            ' final AddFields call. Any failure surfaces with the "Ocurrio el siguiente error al
            ' leer los campos de clientes." prefix.
            Try

                ' Fields are added in the order written, and that order is the order of the
                ' collection handed to AddFields at the end.
                Dim List As New CLS_Template_Field_Collection

                ' L is reused for every field, but each block starts from a New
                ' CLS_Template_Fields, so no property set for one field carries into the next.
                Dim L As New CLS_Template_Fields
                With L
                    ' BaseField is set to 0 on the first three fields and on eClave, to 1 on
                    ' eRazonSocial and to 2 on eCalle. Every later field leaves it unset.
                    .BaseField = 0
                    .Coord_X = 0
                    ' eClaveExtranjero, eGrupo, eSubGrupo and eRazonSocial all sit at (0, 0) with
                    ' TabIndex 0. The first three are hidden, so eRazonSocial is the visible field
                    ' at that spot.
                    .Coord_Y = 0
                    .Description = "eClaveExtranjero"
                    .FieldName = "eClaveExtranjero"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                List.Add(L)
                L = New CLS_Template_Fields
                With L
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "eGrupo"
                    .FieldName = "eGrupo"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                List.Add(L)
                L = New CLS_Template_Fields
                With L
                    .BaseField = 0
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "eSubGrupo"
                    .FieldName = "eSubGrupo"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                    .Hide = True
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .BaseField = 1
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "eRazonSocial"
                    .Documentation = "Escriba el nombre del cliente o la razón social que se registró ante la Secretaría de Hacienda y Crédito Público"
                    .FieldName = "eRazonSocial"
                    .FieldType = "String"
                    .isMandatory = True
                    ' eRazonSocial is the only field flagged with SpecialValidation "NewBook" and
                    ' BaseField 1.
                    .Length = 20
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .SpecialValidation = "NewBook"
                    .TabIndex = 0
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .BaseField = 0
                    .Coord_X = 0
                    ' The visible left column steps Coord_Y by 20 from eRazonSocial at 0: eClave
                    ' 20, eCalle 40, eNumExt 60, eColonia 80, eClaveLocalidad 100, eTelefono1 120,
                    ' eRamo 140, eEstado 160, eMunicipio 180 and eCorreos 201.
                    .Coord_Y = 20
                    .Description = "eClave"
                    .Documentation = "Campo no. 2 "
                    .FieldName = "eClave"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' TabIndex in the left column rises by 4 per row (0, 4, 8, 12, 16, 20, 28, 36,
                    ' 44, 52, 60). The numbers in between are used by the column at X 325.
                    .TabIndex = 4
                    ' Width 437 spans the left column for long text. Narrower fields use 200 or
                    ' 112.
                    .Width = 437
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .BaseField = 2
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "eCalle"
                    .Documentation = "Campo de la calle"
                    .FieldName = "eCalle"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 8
                    .Width = 437
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "eNumExt"
                    .Documentation = "eNumExt"
                    .FieldName = "eNumExt"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 12
                    .Width = 437
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    ' The second visible column at X 325 holds eClaveEstado at 100,
                    ' eClaveMunicipio 120, eEmail 140, eCiudere 160 and eCMDAMAR 180, so each sits
                    ' level with a left-column row.
                    .Coord_X = 325
                    .Coord_Y = 120
                    .Description = "eClaveMunicipio"
                    .Documentation = "eClaveMunicipio"
                    .FieldName = "eClaveMunicipio"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' Tab order alternates between the two columns row by row: eClaveLocalidad 20,
                    ' eClaveEstado 24, eTelefono1 28, eClaveMunicipio 32, eRamo 36, eEmail 40,
                    ' eEstado 44, eCiudere 48, eMunicipio 52, eCMDAMAR 56.
                    .TabIndex = 32
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 325
                    .Coord_Y = 100
                    .Description = "eCP"
                    .Documentation = "eCP"
                    ' Searches by name, as in VerifyHelpinFields and cxcCampo_CveCtaContable, go
                    ' by FieldName, so this field is found as eClaveEstado. eCP is only its
                    ' Description.
                    .FieldName = "eClaveEstado"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 24
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "eColonia"
                    .Documentation = "eColonia"
                    .FieldName = "eColonia"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 16
                    .Width = 437
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "eClaveLocalidad"
                    .Documentation = "eClaveLocalidad"
                    .FieldName = "eClaveLocalidad"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 200
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "eTelefono1"
                    .Documentation = "eTelefono1"
                    .FieldName = "eTelefono1"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 28
                    .Width = 200
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = "eRamo"
                    .Documentation = "eRamo"
                    .FieldName = "eRamo"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 36
                    .Width = 200
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 160
                    ' VerifyHelpinFields later finds this field by the name eEstado in section "E"
                    ' and links it to the Country help while its HelpId is still 0.
                    .Description = "eEstado"
                    .Documentation = "eEstado"
                    .FieldName = "eEstado"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 44
                    .Width = 200
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 180
                    ' VerifyHelpinFields links this field to the State help and sets its
                    ' ParentField to eEstado, so both names must stay as written here.
                    .Description = "eMunicipio"
                    .Documentation = "eMunicipio"

                    .FieldName = "eMunicipio"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 52
                    .Width = 200

                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 325
                    .Coord_Y = 140
                    .Description = "eEmail"
                    .Documentation = "eEmail"
                    .FieldName = "eEmail"
                    .FieldType = "String"
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    ' A third column at X 600 holds eAgregadoEnBaseClientes at 0, eContacto 20,
                    ' eAgente 40, ePaginaWeb 50, eCIUDEV 60, eClaveBanco 70 and eNombreBanco 90.
                    ' eAgregadoEnBaseClientes sets Hide to False, eContacto and eAgente leave Hide
                    ' unset, and the rest set it True.
                    .Coord_X = 600
                    .Coord_Y = 20
                    .Description = "Contacto"
                    .Documentation = "eContacto"
                    .FieldName = "eContacto"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 42
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 40
                    .Description = "Agente"
                    .Documentation = "eAgente"
                    .FieldName = "eAgente"
                    .FieldType = "String"
                    .isMandatory = False
                    ' eAgente is the only field in this list that sets ActualizaChecka.
                    .ActualizaChecka = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 44
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 60
                    .Description = "eCIUDEV"
                    .Documentation = "eCIUDEV"
                    .FieldName = "eCIUDEV"
                    .FieldType = "DateTime"
                    .isMandatory = True
                    .Hide = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 46
                    .Width = 112
                End With
                List.Add(L)



                L = New CLS_Template_Fields
                With L
                    .Coord_X = 325
                    .Coord_Y = 160
                    .Description = "eCiudere"
                    .Documentation = "eCiudere"
                    .FieldName = "eCiudere"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 48
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 325
                    .Coord_Y = 180
                    .Description = "eCMDAMAR"
                    .Documentation = "eCMDAMAR"
                    .FieldName = "eCMDAMAR"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 56
                    .Width = 112
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 201
                    .Description = "eCorreos"
                    .Documentation = "eCorreos"
                    .FieldName = "eCorreos"
                    .FieldType = "String"
                    .isMandatory = True
                    ' eCorreos is the only field in this list that sets IsEmail. It is also
                    ' mandatory and allows 500 characters.
                    .IsEmail = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 60
                    .Width = 437
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = "eGiroComercial"
                    .Documentation = "eGiroComercial"
                    .FieldName = "eGiroComercial"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 255
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 255
                    .Width = 500
                    .Hide = True
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 0
                    .Coord_Y = 320
                    .Description = "eNombreComercial"
                    .Documentation = "eNombreComercial"
                    .FieldName = "eNombreComercial"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 250
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 62
                    .Width = 500
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    ' The hidden column at X 538 steps Coord_Y by 20 from eCodigoPostal at 0 to
                    ' eEsCliente at 240, and TabIndex by 5 from 65 to 125.
                    .Coord_X = 538
                    .Coord_Y = 0
                    .Description = "CódigoPostal"
                    .Documentation = "eCódigoPostal"
                    .FieldName = "eCodigoPostal"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 65
                    .Width = 112
                    .Hide = True
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 20
                    .Description = "eCreditoDisponible"
                    .Documentation = "eCodigoPostal"
                    .FieldName = "eCreditoDisponible"
                    .FieldType = "String"
                    .isMandatory = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 70
                    .Width = 112
                    .Hide = True
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 40
                    .Description = "eDiasCredito"
                    .Documentation = "eDiasCredito"
                    .FieldName = "eDiasCredito"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 4
                    .Letter = String.Empty
                    ' eDiasCredito is the only field in this list that sets Read_Only to True.
                    ' Like the fields after it in this column up to eEsCliente, it sets no Width.
                    .Read_Only = True
                    .SectionType = "E"
                    .TabIndex = 75
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 60
                    ' DefaultValue is set twice to the same value 0.
                    .DefaultValue = 0
                    .Description = "eLimitedeCredito"
                    .Documentation = "eLimitedeCredito"
                    .DefaultValue = 0
                    .FieldName = "eLimitedeCredito"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    ' On these hidden Decimal fields, Letter holds the same digit as DefaultValue:
                    ' "0" with 0 here, and "1" with 1 on eCargoFinanciero.
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 80
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 80
                    .DefaultValue = 1
                    .Description = "eCargoFinanc"
                    .Documentation = "eCargoFinanc"
                    ' The stored name is eCargoFinanciero; the shorter eCargoFinanc is only the
                    ' Description.
                    .FieldName = "eCargoFinanciero"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "1"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 85
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 100
                    .DefaultValue = 0
                    .Description = "ePrecioProducto"
                    .Documentation = "ePrecioProducto"
                    .FieldName = "ePrecioProducto"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 90
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 120
                    .DefaultValue = 0
                    .Description = "ePlazoPromedio"
                    .Documentation = "ePlazoPromedio"
                    .FieldName = "ePlazoPromedio"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 95
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 140
                    .DefaultValue = 0
                    .Description = "eCreditoUtilizado"
                    .Documentation = "eCreditoUtilizado"
                    .FieldName = "eCreditoUtilizado"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 100
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 160
                    .DefaultValue = 0
                    .Description = "eServicioFinanciero"
                    .Documentation = "eServicioFinanciero"
                    .FieldName = "eServicioFinanciero"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 105
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 180
                    .Description = "eCuenta"
                    .Documentation = "eFilterCta"
                    .FieldName = "eFilterCta"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 100
                    .Letter = "eEntero"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 110
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 200
                    .Description = "eCuentaContable"
                    .Documentation = "eFilterCC"
                    ' This FieldName must equal TEMPLATE_CONST.BOOKFIELD_CONST.eFilterCC.
                    ' cxcCampo_CveCtaContable searches for that name when it links the cxc
                    ' accounts help and un-hides the field.
                    .FieldName = "eFilterCC"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 100
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 115
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 220
                    .Description = "SaldoDolares"
                    .Documentation = "Saldo en dolares "
                    .FieldName = "SaldoDolares"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 120
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 240
                    .Description = "eEsCliente"
                    .Documentation = "eEsCliente"
                    .FieldName = "eEsCliente"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 125
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    ' eFechaPago, eFormaPago and eUsoCfdi are all placed at (538, 400), and all
                    ' three are hidden.
                    .Coord_Y = 400
                    .Description = "eFechaPago"
                    .Documentation = "eFechaPago"
                    .FieldName = "eFechaPago"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 130
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 280
                    .Description = "eFrecuentePago"
                    .Documentation = "eFrecuentePago"
                    .FieldName = "eFrecuentePago"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 125
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 300
                    .Description = "eModeloPago"
                    .Documentation = "eModeloPago"
                    .FieldName = "eModeloPago"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 100
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 125
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 0
                    .Description = "eEsActivo"
                    .Documentation = "eEsActivo"
                    ' The stored name eAgregadoEnBaseClientes differs from the Description
                    ' eEsActivo. It is one of five fields here that set Hide to False explicitly.
                    .FieldName = "eAgregadoEnBaseClientes"
                    .FieldType = "Decimal"
                    .isMandatory = False
                    .Hide = False
                    .Length = 50
                    .Letter = "eBool"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 125
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 50
                    .Description = "ePaginaWeb"
                    .Documentation = "ePaginaWeb"
                    .FieldName = "ePaginaWeb"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Width = 200
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 120
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 70
                    .Description = "eClaveBanco"
                    .Documentation = "eClaveBanco"
                    .FieldName = "eClaveBanco"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "0"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 125
                    ' Building the field list calls into the help store here. This can create the
                    ' bank catalog help as a side effect, and it leaves HelpId at 0 when the
                    ' catalog book is absent.
                    .HelpId = GetHelpCatalogoBancosSAT()
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 600
                    .Coord_Y = 90
                    .Description = "eNomBanco"
                    .Documentation = "eNomBanco"
                    .FieldName = "eNombreBanco"
                    .FieldType = "String"
                    .isMandatory = False
                    .Hide = True
                    .Length = 150
                    .Width = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 120
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    ' A further column at X 601 starts at Y 93 and steps by about 20 (93, 114,
                    ' 134, 154, 174, 194, 214). Its TabIndex values are 145, 150, 155, 160 and
                    ' then 165 for the last three.
                    .Coord_X = 601
                    .Coord_Y = 93
                    .Description = "eImportarMovimiento"
                    .Documentation = "eImportarMovimiento"
                    .FieldName = "eImportarMovimiento"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "eNumero"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 145
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 114
                    .Description = "eImportarMovimientoAPartirDe"
                    .Documentation = "eImportarMovimientoAPartirDe"
                    .FieldName = "eImportarMovimientoAPartirDe"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "eDateTime"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 150
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 134
                    .Description = "eImportarMovimientoHasta"
                    .Documentation = "eImportarMovimientoHasta"
                    .FieldName = "eImportarMovimientoHasta"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 155
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 154
                    .Description = "eCreacionAutomatica"
                    .Documentation = "eCreacionAutomatica"
                    .FieldName = "eCreacionAutomatica"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    ' eCreacionAutomatica, eExpedienteINAPAM, eFechaExpedienteInap and
                    ' eFechaLimite all set Hide to False and leave Letter unset.
                    .Hide = False
                    .Length = 10
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 160
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 174
                    .Description = "eExpediente"
                    .Documentation = "Numero de expediente INAPAM"
                    .FieldName = "eExpedienteINAPAM"
                    .FieldType = "String"
                    .DefaultValue = "eTexto"
                    .isMandatory = False
                    .Hide = False
                    .Length = 10
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 165
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 194
                    .Description = "eFechaExpediente"
                    .Documentation = "eFechaExpediente"
                    .FieldName = "eFechaExpedienteInap"
                    .FieldType = "DateTime"
                    ' These two date fields set DefaultValue to an empty string rather than to a
                    ' number.
                    .DefaultValue = String.Empty
                    .isMandatory = False
                    .Hide = False
                    .Length = 10
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 165
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 601
                    .Coord_Y = 214
                    .Description = "eFechaVigencia"
                    .Documentation = "eFechaVigencia"
                    ' The stored name is eFechaLimite; eFechaVigencia is only its Description.
                    .FieldName = "eFechaLimite"
                    .FieldType = "DateTime"
                    .DefaultValue = String.Empty
                    .isMandatory = False
                    .Hide = False
                    .Length = 10
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 165
                End With
                List.Add(L)

                ' eRFC sets only Description, SectionType, FieldType, Length, TabIndex, FieldName,
                ' coordinates and Width. isMandatory, Hide, Letter and Read_Only keep the
                ' CLS_Template_Fields defaults.
                L = New CLS_Template_Fields
                With L
                    .Description = "eRFC"
                    .SectionType = "E"
                    .FieldType = "String"
                    .Length = 50
                    .TabIndex = 304
                    .FieldName = "eRFC"
                    .Coord_X = 597
                    .Coord_Y = 334
                    .Width = 112
                End With
                List.Add(L)


                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 400
                    .Description = "Forma de pago"
                    .Documentation = "Forma de pago"
                    .FieldName = "eFormaPago"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "eFormaPago"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 130
                End With
                List.Add(L)

                L = New CLS_Template_Fields
                With L
                    .Coord_X = 538
                    .Coord_Y = 400
                    .Description = "eUsoCfdi"
                    .Documentation = "eUsoCfdi"
                    .FieldName = "eUsoCfdi"
                    .FieldType = "DateTime"
                    .isMandatory = False
                    .Hide = True
                    .Length = 50
                    .Letter = "eUsoCfdi"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 130
                End With
                List.Add(L)

                ' Like eRFC, this block leaves isMandatory, Hide, Letter and Read_Only at their
                ' defaults. Its FieldName is the same text as its Description.
                L = New CLS_Template_Fields
                With L
                    .Description = "Uso de CFDI"
                    .SectionType = "E"
                    .FieldType = "String"
                    .Length = 100
                    .TabIndex = 134
                    .FieldName = "Uso de CFDI"
                    .Coord_X = 538
                    .Coord_Y = 421
                    .Width = 112
                End With
                List.Add(L)


                ' Below the form's fields, the columns CLS_ClientDAL and CLS_SupplierDAO write and read (CLS_ClientInfo.FieldName, CLS_SupplierInfo.FieldName).
                Return InternalBooks.CLS_SinfCatalogBook.AddFields(List,
                    New String() {"Clave", "RFC", "RazonSocial", "NombreComercial", "Calle", "NoExterior", "NoInterior", "Referencia", "Colonia", "Localidad",
                                  "Municipio", "Estado", "Pais", "CodigoPostal", "Telefono", "Telefono2", "Fax", "Web", "Email", "Observaciones", "RefCliente",
                                  "DescDepartamento", "Departamento", "DescCtaContable", "ClaveCliente", "ClaveProveedor", "CveCtaContable", "cxpFormaPago",
                                  "CtaDestSAT", "BancoDestNalSAT", "BancoDestExtranjeroSAT", "NumCtaPago", "Grupo", "ValInterna", "CveFlujoPagosClientes",
                                  "CveFlujoPagosProv", "CveCtaContableExtra", "CveDeptoContableExtra"},
                    New String() {"CoreBusinessId", "ExecutiveId", "ParentId", "IsActive", "MarketSegmentId", "RFCType", "StatusId", "IdEstado",
                                  "DiasCredito", "IdPais", "ValidaCtaContable"})
            Catch ex As Exception
                ' Callers such as GetClientsBookStructure wrap this message once more with their
                ' own prefix.
                Dim sqlError As String = String.Format("Ocurrio el siguiente error al leer los campos de clientes. {0}", ex.Message)
                Console.WriteLine(sqlError)
                Throw New Exception(sqlError)
            End Try
        End Function

        ''' <summary>
        ''' Returns the id of the help over the BSAT_CATALOGO_BANCOS book, creating it on first use.
        ''' It returns 0 when that book is not registered or has Id 0.
        ''' </summary>
        Public Shared Function GetHelpCatalogoBancosSAT() As Integer

            Try
                Dim BO As New CLS_Book
                ' GetBook returns the whole book record. Its Id gates the help, and its
                ' HeaderTableName becomes the help's TableName.
                Dim BookInfo As CLS_BookInfo = BO.GetBook("BSAT_CATALOGO_BANCOS")

                ' Both a Nothing result and an Id of 0 or less skip to Return 0, so
                ' ClientsFieldCollection then stores HelpId 0 for eClaveBanco.
                If BookInfo IsNot Nothing AndAlso BookInfo.Id > 0 Then

                    Dim AyudaId As Integer

                    Dim H As New CLS_HELP
                    Dim Info As New CLS_TabEstInfo
                    ' As with the client helps, only Description is set for FindBy, so an existing
                    ' help described as "Catalogo bancos SAT" is reused whatever it points at.
                    Info.Description = "Catalogo bancos SAT"

                    Dim List As List(Of CLS_TabEstInfo) = H.FindBy(Info)
                    If List IsNot Nothing AndAlso List.Count > 0 Then
                        AyudaId = List(0).Id
                    Else
                        ' eClave and eBanco fill the first and second Field and Header slots, the
                        ' same pairing GetOrCreateRFCHelp uses for eClave and eRazonSocial.
                        Info.Field1 = "eClave"
                        Info.Field2 = "eBanco"
                        Info.Header1 = "eClave"
                        Info.Header2 = "eBanco"
                        ' TableName is taken from the bank book's own record, whereas the client
                        ' helps call Functions.GetHeaderTableName.
                        Info.TableName = BookInfo.HeaderTableName
                        ' Unlike the client helps, this query has no Status filter. For book id 7
                        ' it reads "Select * from 7".
                        Info.Code = "Select * from " + BookInfo.Id.ToString()
                        Info.Status = 1
                        ' This help is stored through Save with Status 1, whereas the client helps
                        ' use Insert.
                        AyudaId = H.Save(Info)
                    End If

                    ' Both the reuse branch and the create branch return through this line.
                    Return AyudaId
                End If

            Catch S As Exception
                ' The caught exception is rethrown as is, so ClientsFieldCollection receives it
                ' and adds its own prefix.
                Throw S
            End Try

            Return 0

        End Function

        ''' <summary>
        ''' Builds the book definition used to register eClient: folios start at 1, Status is
        ''' Active, and the mandatory process is eSystemInfoUserItems. It is paired with the default
        ''' integrador code and the template from ClientsFieldCollection.
        ''' </summary>
        Public Function GetClientsBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Nothing is saved by this method itself; it only assembles objects.
            ' ClientsFieldCollection, called inside it, can still create the bank catalog help.
            Try

                Dim locBookInfo As New CLS_BookInfo
                With locBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads gUsuario, so a user must be logged in before the structure is built.
                    .LastUser = gUsuario.Login
                    ' Name, HeaderTableName and the template Description all use "eClient", the
                    ' same literal the lookup methods pass to GetBook and GetId.
                    .Name = "eClient"
                    .Description = "Clientes de Hotel"
                    .HeaderTableName = "eClient"
                    .Status = CLS_BookInfo.eStatus.Active
                    .MandatoryProcess = "eSystemInfoUserItems"
                    ' MandatoryParameters is a single key=value string, here setting AppName to
                    ' the book name.
                    .MandatoryParameters = "AppName=eClient"
                End With

                Dim locTemplateInfo As New CLS_Template
                With locTemplateInfo
                    .Description = "eClient"
                    .Fields = ClientsFieldCollection()
                    ' This literal matches the TemplateVersion constant. Change both together.
                    .Version = "4.7.0.5"
                End With

                ' Only the integrador code is passed. GetOrCreateDefaultIntegrador is not called
                ' here, so this method does not create the integrador record.
                Return New CLS_BookStructure(AssemblyName, locBookInfo, m_DefaultIntegradorCode, locTemplateInfo)

            Catch ex As Exception
                ' Field errors arrive already prefixed and get this second prefix, for example "Ha
                ' generado el siguiente erro al obtener la estructura del libro de clientes:
                ' Ocurrio el siguiente error al leer los campos de clientes. <message>".
                Dim sqlError As String = String.Format("Ha generado el siguiente erro al obtener la estructura del libro de clientes: {0}", ex.Message)
                Console.WriteLine(sqlError)
                Throw New Exception(sqlError)
            End Try
        End Function


        ''' <summary>
        ''' The call is written without parentheses, which VB accepts for a method that takes no
        ''' arguments.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return m_DAL.GetSimpleHelpTable
        End Function

        Public Function GetClientsByClave(ByVal Clave As String) As DataTable
            Return m_DAL.GetClientsByClave(Clave)
        End Function


        ''' <summary>
        ''' List starts as Nothing and is replaced only by the DAL result. A failure is logged and
        ''' rethrown, so the Return yields exactly what the DAL returned.
        ''' </summary>
        Public Function FindBy(ByVal Client As CLS_ClientInfo) As List(Of CLS_ClientInfo)
            Dim List As List(Of CLS_ClientInfo) = Nothing
            Try
                List = m_DAL.FindBy(Client)
            Catch ex As Exception
                Console.WriteLine(String.Format("Error obteniendo los clientes {0}", ex.Message))
                Throw ex
            End Try
            Return List
        End Function

        ''' <summary>
        ''' Runs the lookup inside the caller's transaction, so it sees that transaction's
        ''' uncommitted rows.
        ''' </summary>
        Public Function FindBy(ByVal Client As CLS_ClientInfo, ByVal Transaction As CLS_SqlCommandWithTransaction) As List(Of CLS_ClientInfo)
            Dim List As List(Of CLS_ClientInfo) = Nothing
            Try
                ' The transaction object is passed to the DAL untouched. This layer neither
                ' commits nor rolls it back.
                List = m_DAL.FindBy(Client, Transaction)
            Catch ex As Exception
                Console.WriteLine(String.Format("Error obteniendo los clientes {0}", ex.Message))
                Throw ex
            End Try
            Return List
        End Function


        Public Function UpdateClientTree(ByVal Rows() As DataRow) As Boolean
            ' The DAL's Boolean for the given rows is returned as is.
            Return m_DAL.UpdateClientTree(Rows)


        End Function

        Public Shared Function GetNextClientCode() As String
            Try

                Dim value As Object
                ' Reads the last eID among rows with eEstatus = '0' through
                ' CONFIG.SystemConnectionString. This is a Shared method, so the ConnectionString
                ' set on an instance does not apply here.
                value = SQLFunctions.GetLastAssignedKey("eClient", "eID", "eEstatus = '0'", CONFIG.SystemConnectionString)
                ' A Nothing result and a DBNull result are told apart. Nothing leads to the
                ' permissions exception, and DBNull leads to the first code.
                Dim BF As Boolean = value IsNot Nothing
                If BF Then
                    If IsDBNull(value) Then
                        ' A DBNull result means no row matched the filter, so numbering starts at
                        ' "00000001". Any other non-numeric value never reaches the formatting
                        ' below.
                        Return "00000001"
                    Else
                        ' A value that is neither DBNull nor numeric passes every Return, and so
                        ' does a last key of 99999999. The function then ends without a Return and
                        ' yields Nothing, the default for a String function.
                        If IsNumeric(value) Then
                            ' CInt is applied before the +1, so a stored key beyond the Integer
                            ' range raises an OverflowException, which the Catch rewraps. Worked
                            ' numbers: 99999998 gives "99999999", while 99999999 gives 100000000,
                            ' fails the test and produces no code.
                            If CInt(value) + 1 < 100000000 Then
                                ' Worked example: a last key of 41 gives 42, formatted with "D8"
                                ' as "00000042". A code is produced here only while the next
                                ' number fits the eight digits, so the last one formatted is
                                ' "99999999".
                                Return (CInt(value) + 1).ToString("D8")
                            End If
                        End If
                    End If
                Else
                    ' A Nothing result is reported as a permissions problem. The Catch below wraps
                    ' this message again with its own prefix.
                    Throw New Exception("El libro no puede ser creado. Verifique los permisos de acceso a la base de datos")
                End If
            Catch ex As Exception
                Dim sqlError As String = String.Format("Ha generado el siguiente erro al obtener el próximo Código: {0}", ex.Message)
                Console.WriteLine(sqlError)
                Throw New Exception(sqlError)
            End Try
        End Function

        Public Function GetSimpleSearchTable(ByVal ComercialName As String, ByVal RFC As String, ByVal Code As String, ByVal CoreBusinessId As Integer, ByVal ExecutiveId As Integer, ByVal MarketSegmentId As Integer, ByVal StatusId As Integer, ByVal ContactName As String, ByVal CountryId As Integer, ByVal StateId As Integer, ByVal Phone As String, ByVal CampainId As Integer) As DataTable
            ' All twelve filters are forwarded positionally in the same order. No argument is
            ' checked or defaulted here.
            Return m_DAL.GetSimpleSearchTable(ComercialName, RFC, Code, CoreBusinessId, ExecutiveId, MarketSegmentId, StatusId, ContactName, CountryId, StateId, Phone, CampainId)
        End Function

        Public Function GetClientTreeProduction(ByVal HotelId As Integer, ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
            ' The hotel id and the date range go straight to the DAL with no check on their order.
            Return m_DAL.GetClientTreeProduction(HotelId, InitialDate, FinalDate)

        End Function

        Public Function GetSimpleTreeReport() As DataTable
            Return m_DAL.GetSimpleTreeReport()


        End Function

        Public Function GetStatisticReport(ByVal CloseDate As Date, ByVal HotelId As Integer, ByVal StatCode1 As String, ByVal StatCode2 As String) As DataTable
            ' The close date, the hotel and both statistic codes are forwarded unchanged.
            Return m_DAL.GetStatisticReport(CloseDate, HotelId, StatCode1, StatCode2)
        End Function


        ''' <summary>
        ''' Returns the integrador with code eIntegradorClientes. If none exists, it builds one
        ''' together with its schedule, its mailing subset link and a Contacts tab. It returns
        ''' Nothing when the eClient book is not registered. An integrador found with Id &gt; 0 is
        ''' returned as is, without checking its subset or tab.
        ''' </summary>
        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo

            Dim Integrador As CLS_IntegradorConfigInfo = Nothing
            Dim Subconjunto As CLS_SubsetInfo = Nothing
            Dim Pestaña As CLS_IntegradorPestanasInfo = Nothing

            ' One CLS_IntegradorConfigBAL serves both the lookup by code and the later Save.
            Dim Bal As New CLS_IntegradorConfigBAL


            Integrador = Bal.GetEntityObject(m_DefaultIntegradorCode)
            If Integrador IsNot Nothing AndAlso Integrador.Id > 0 Then
                Return Integrador
            Else
                Dim BookBO As New CLS_Book
                ' This is the one method that uses the BookName constant for the book lookup.
                Dim BookId As Integer = BookBO.GetId(BookName)
                ' With BookId 0 or less nothing is created and the method falls through to Return
                ' Nothing. This happens even when an integrador object with Id 0 or less was
                ' found.
                If BookId > 0 Then

                    Dim SchedulerInfo As CLS_ScheduleConfigInfo

                    ' The schedule must exist before the integrador, because its Id is stored in
                    ' ScheduleId.
                    SchedulerInfo = GetOrCreateDefaultSchedule()

                    ' An object returned with Id 0 or less is reused and filled in rather than
                    ' replaced.
                    If Integrador Is Nothing Then
                        Integrador = New CLS_IntegradorConfigInfo
                    End If
                    With Integrador
                        .BookId = BookId
                        .Clave = m_DefaultIntegradorCode
                        .Descripcion = "Este integrador ha sido creado automáticamente. "
                        .Nombre = "Integrador de Clientes"
                        ' A Nothing schedule, which happens when there is no eAgenda book, leaves
                        ' ScheduleId at 0 while UsarAgenda is still set to True.
                        .ScheduleId = If(SchedulerInfo IsNot Nothing, SchedulerInfo.Id, 0)
                        .UsarAgenda = True

                    End With

                    ' The integrador must be saved first. Its new Id is the key for the subset
                    ' link and the Contacts tab below.
                    Integrador.Id = Bal.Save(Integrador)

                    ' GetOrCreateDefaultSubset makes the same GetId("eClient") test that passed
                    ' above, so Subconjunto comes from its found or created branch rather than
                    ' from its Nothing return.
                    Subconjunto = GetOrCreateDefaultSubset()

                    Dim SubconjuntoBAL As New CLS_SubConjuntosIntegradorBAL
                    Dim SubconjuntoInfo As New CLS_SubConjuntosIntegradorInfo

                    With SubconjuntoInfo
                        .IntegradorId = Integrador.Id
                        ' SubconjuntoName copies the subset's Title, which is "Cuentas habilitadas
                        ' para mailing." when the subset was created by this class.
                        .SubconjuntoId = Subconjunto.Id
                        .SubconjuntoName = Subconjunto.Title
                    End With

                    ' Unlike the tab below, no search runs before this Save, so whether a repeated
                    ' link is stored depends on CLS_SubConjuntosIntegradorBAL.
                    SubconjuntoBAL.Save(SubconjuntoInfo)


                    ' The Contacts tab is added only when the eContactos book is registered.
                    Dim LibroContactos As Integer = BookBO.GetId("eContactos")
                    If LibroContactos > 0 Then
                        Dim BalIntegradorPestañas As New CLS_IntegradorPestanasBAL
                        ' Pestaña first acts as the search example, with only BookId and
                        ' IdConfiguracion set. The same object is then filled in and saved if the
                        ' search finds nothing.
                        Pestaña = New CLS_IntegradorPestanasInfo
                        With Pestaña
                            .BookId = LibroContactos
                            .IdConfiguracion = Integrador.Id
                        End With
                        Dim Pestañas As List(Of CLS_IntegradorPestanasInfo) = BalIntegradorPestañas.FindBy(Pestaña)

                        ' The tab is saved only if no tab for this book and integrador exists yet,
                        ' so repeated calls do not duplicate it.
                        If Pestañas Is Nothing OrElse Pestañas.Count <= 0 Then
                            With Pestaña
                                .BookId = LibroContactos
                                .IdConfiguracion = Integrador.Id
                                .OrderIndex = 1
                                .PageDescription = "Contactos de clientes"
                                .PageName = "Contactos"
                                ' Contact rows are related to the client when their "Clave" field
                                ' equals the source value (one client, many contacts).
                                .RelationFieldName = "Clave"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToMany
                            End With

                            ' The value Save returns is not kept, so Pestaña keeps whatever Id it
                            ' already had.
                            BalIntegradorPestañas.Save(Pestaña)
                        End If

                    End If
                    ' The returned object carries the Id that Bal.Save assigned above.
                    Return Integrador

                End If

            End If

            Return Nothing


        End Function

        ''' <summary>
        ''' Returns the schedule with code eAgendaCRM, creating it on first use. It returns Nothing
        ''' when the eAgenda book is not registered.
        ''' </summary>
        Public Function GetOrCreateDefaultSchedule() As CLS_ScheduleConfigInfo
            ' Schedule holds the lookup result or the new record. loaddefault is the value
            ' returned and stays Nothing when the eAgenda book is missing.
            Dim loaddefault As CLS_ScheduleConfigInfo = Nothing
            Dim Schedule As CLS_ScheduleConfigInfo = Nothing

            Dim Bal As New CLS_ScheduleConfigBAL
            Schedule = Bal.GetScheduleConfig(m_DefaultScheduleCode)
            ' A found schedule is returned as is, with no Id check, unlike
            ' GetOrCreateDefaultIntegrador.
            If Schedule IsNot Nothing Then
                loaddefault = Schedule
            Else
                Dim BookBO As New CLS_Book
                ' The schedule belongs to the eAgenda book. Without that book the method returns
                ' Nothing, and the integrador then gets ScheduleId 0.
                Dim BookId As Integer = BookBO.GetId("eAgenda")
                If BookId > 0 Then
                    Schedule = New CLS_ScheduleConfigInfo
                    With Schedule
                        .BookId = BookId
                        .Code = m_DefaultScheduleCode
                        .Description = "Agenda de clientes - Creado por Sistema"
                        ' This may create the "Clientes" help as a side effect. It yields 0 when
                        ' the eClient book is missing.
                        .Help1Id = GetOrCreateHelp()
                        .Name = "Agenda de Clientes"
                        ' EsAvanzada is stored as the string "False", not as a Boolean.
                        .EsAvanzada = "False"
                    End With
                    ' The new Id from Save is written onto the object before it is returned, and
                    ' GetOrCreateDefaultIntegrador reads it as ScheduleId.
                    Schedule.Id = Bal.Save(Schedule)
                    loaddefault = Schedule
                End If
            End If
            Return loaddefault

        End Function
        ''' <summary>
        ''' Returns the subset with code eSubconjuntoClientes, creating it over the eClient book on
        ''' first use. It returns Nothing when that book is not registered.
        ''' </summary>
        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim returndefault As CLS_SubsetInfo = Nothing
            Dim Subset As CLS_SubsetInfo = Nothing
            ' The same CLS_SubSet object looks the configuration up by code and saves a new one.
            Dim Bal As New InternalBooks.CLS_SubSet

            Subset = Bal.GetSubSetConfiguration(m_DefaultSubsetCode)
            ' A found subset is returned without any check of its source book or Id.
            If Subset IsNot Nothing Then
                returndefault = Subset
            Else
                Dim BookBO As New CLS_Book
                Dim BookId As Integer = BookBO.GetId("eClient")
                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo
                    With Subset
                        .AllowEdit = True
                        .AllowNew = True
                        .Code = m_DefaultSubsetCode
                        .DisplayEmailButton = True
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        ' SourceId, together with SourceType Book, ties the subset to the eClient
                        ' book id returned by GetId.
                        .SourceId = BookId
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                        .Title = "Cuentas habilitadas para mailing."
                    End With
                    ' The id from Save is stored on the object, so GetOrCreateDefaultIntegrador
                    ' can copy it into the subset link.
                    Subset.Id = Bal.Save(Subset)
                    returndefault = Subset
                End If
            End If
            Return returndefault

        End Function 'GetOrCreateDefaultSubset

        Public Function GetClient(ByVal RFC As String, ByVal ID As Integer) As CLS_ClientInfo
            Return m_DAL.GetClient(RFC, ID)
        End Function

        ''' <summary>
        ''' Links the eFilterCC template field to the existing "Cuentas contables cxc" help and
        ''' makes the field visible. The help is never created here; if it does not exist, nothing
        ''' changes. Unlike VerifyHelpinFields, this overwrites any HelpId already set.
        ''' </summary>
        Public Shared Sub cxcCampo_CveCtaContable()

            ' Each call creates new CLS_Book and CLS_HELP objects, so nothing is cached between
            ' calls.
            Dim BookBo As New CLS_Book
            ' BookInfo is read only inside the Try, and only when the help was found. If eClient
            ' is not registered at that point, reading TemplateId fails there and the exception is
            ' rethrown.
            Dim BookInfo As CLS_BookInfo = BookBo.GetBook("eClient")
            Dim FieldBD As New CLS_Template_Fields
            ' AyudId stays 0 when no help matches, and that skips all the template work below.
            Dim AyudId As Integer = 0
            Dim AyudBO As New CLS_HELP
            Dim AyudInfo As New CLS_TabEstInfo
            AyudInfo.Description = "Cuentas contables cxc"
            ' The help lookup runs outside the Try, so its errors propagate without passing
            ' through the handler below.
            Dim list As List(Of CLS_TabEstInfo) = AyudBO.FindBy(AyudInfo)
            ' If several helps are described as "Cuentas contables cxc", the first one wins.
            If Not list Is Nothing AndAlso list.Count > 0 Then
                AyudId = list.Item(0).Id
            End If
            Try
                If AyudId > 0 Then
                    ' Using the TEMPLATE_CONST value keeps this search in step with the FieldName
                    ' declared in ClientsFieldCollection.
                    FieldBD.FieldName = TEMPLATE_CONST.BOOKFIELD_CONST.eFilterCC
                    FieldBD.SectionType = "E"
                    FieldBD.TemplateId = BookInfo.TemplateId
                    Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(FieldBD)
                    If Fields IsNot Nothing AndAlso Fields.Count > 0 Then
                        FieldBD = Fields.Item(0)
                        FieldBD.HelpId = AyudId
                        ' Hide False reverses the Hide True that ClientsFieldCollection gives
                        ' eFilterCC, so the field shows once it has a help.
                        FieldBD.Hide = False
                        FieldBD.Save()
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Shared pass-through that does not use this instance's connection string.
        ''' </summary>
        Public Shared Function cxc_ObtenClientesSinCuenta() As DataTable
            Return CLS_ClientDAL.cxc_ObtenClientesSinCuenta()
        End Function

    End Class

End Namespace
