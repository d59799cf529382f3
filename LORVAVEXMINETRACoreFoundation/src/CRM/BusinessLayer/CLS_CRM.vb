' Supplies the CRM module's assembly configuration: its description and name from resources, every
' book structure the module declares, and, after the base installation step, seeding of reference
' data, schedules, reports, a default client-subset view and the module's menu tree.
' GetDefaultBookStruct gathers structures from other business classes plus two built here by
' CreateIndividualBook and CreateClientBook, all tagged with the CRM assembly name resource.
' ExecuteAssemblyBookStructure runs the base class's step first and then the follow-up checks in a
' fixed order, ending with CreateMenu, which builds the menu only when no top-level CRM entry
' exists yet. Each method that catches an error writes a formatted message to the console and
' throws a new plain Exception carrying only that text.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
''' <summary>
''' Representa la Cofiguracion de un Ensamblado 
''' </summary>
''' <remarks></remarks>
Namespace CRM.BusinessLayer
''' <summary>
''' Plugs the CRM module into the assembly framework by overriding the CLS_AssemblyStructure
''' members; the only state it holds is the icon field.
''' </summary>
Public Class CLS_CRM : Inherits CLS_AssemblyStructure

#Region "Configuracion del Ensamblado"
#Region "Descripcion"
    Public Overrides Function GetAssemblyDescription() As String
        Return CRM.My.Resources.CRM_ModuleDescription
    End Function
#End Region
#Region "Nombre"
    ''' <summary>
    ''' The same CLS_CRM resource string is passed as the owning assembly name to every book
    ''' structure and menu entry below, so the reported name and those tags stay in step.
    ''' </summary>
    Public Overrides Function GetAssemblyName() As String
        Return CRM.My.Resources.CLS_CRM
    End Function
#End Region
#Region "Imagen"
    ''' <summary>
    ''' Never assigned after its initializer, so GetAssemblyIcon always returns Nothing and callers
    ''' get no icon for this module.
    ''' </summary>
    Private ReadOnly _Image As System.Drawing.Image = Nothing
    Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
        Return _Image
    End Function
#End Region
#Region "Url"
    Public Overrides Function GetAssemblyUrl() As String
        Return String.Empty
    End Function
#End Region
#End Region
#Region "Bloque Contable"

    ''' <summary>
    ''' Builds the whole list of book structures in a fixed order: general configuration,
    ''' replication report, the two books built in this class, core business, market segment and
    ''' status, then the common masters (country, state, client, supplier, supplier users, end
    ''' user), then sales office, executives, campaigns, campaign details, additional customer data
    ''' and client subsets. Any failure aborts the whole list, so no partial list is ever returned.
    ''' </summary>
    Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Dim FaultMethod As String
        Dim _MetodList As New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
        Try
            ' Every entry receives the CLS_CRM resource as its owning assembly name.
            _MetodList.Add(CLS_GeneralConfigBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            ' Two general-configuration structures are added: one from the unqualified
            ' CLS_GeneralConfigBAL on the previous line and one from the class in the Front
            ' namespace.
            _MetodList.Add(Front.BusinessLayer.CLS_GeneralConfigBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_ReplicationReportBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            ' These two books are built locally; if either fails, its already wrapped exception is
            ' caught below and wrapped a second time with CaptMsg_RemoveBook.
            _MetodList.Add(CreateIndividualBook)
            _MetodList.Add(CreateClientBook)
            _MetodList.Add(CLS_CoreBusiness_BAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_MarketSegmentBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_StatusBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))

            '+–––––––––––––-
            'MAESTROS COMUNES
            '+–––––––––––––-
            'Pais
            With New DefaultBooks.Country
                ' The DefaultBooks masters expose instance methods, so each is reached through a
                ' temporary object created by the With block and dropped after the call.
                _MetodList.Add(.GetBookStructure(CRM.My.Resources.CLS_CRM))
            End With
            'Estado
            With New DefaultBooks.State
                _MetodList.Add(.GetBookStructure(CRM.My.Resources.CLS_CRM))
            End With
            'Cliente
            With New DefaultBooks.Client
                _MetodList.Add(.GetClientsBookStructure(CRM.My.Resources.CLS_CRM))
            End With
            'Proveedor
            With New DefaultBooks.CLS_SupplierBAL
                _MetodList.Add(.GetBookStructure(CRM.My.Resources.CLS_CRM))
            End With
            'Proveedor (Usuarios)
            With New DefaultBooks.CLS_SupplierBAL
                ' A second supplier instance contributes a separate structure for supplier users,
                ' so suppliers account for two entries in the list.
                _MetodList.Add(.GetBookStructureSupplierUsers(CRM.My.Resources.CLS_CRM))
            End With

            'End User
            With New DefaultBooks.EndUser
                _MetodList.Add(.GetEndUserBookStructure(CRM.My.Resources.CLS_CRM))
            End With
            _MetodList.Add(CRM.BusinessLayer.CLS_SalesOfficeBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_SalesOfficeExecutiveBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_CampainBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_CampainDetailBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_CustomerAdditionalBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            _MetodList.Add(CRM.BusinessLayer.CLS_ClientSubsetBAL.GetBookStructure(CRM.My.Resources.CLS_CRM))
            Return _MetodList
        Catch w_Exp As Exception
            ' The original exception is not kept as an inner exception, so callers see a plain
            ' Exception whose text is the resource format filled with the original message; its
            ' type and stack trace do not travel with it.
            FaultMethod = String.Format(CRM.My.Resources.Common.CaptMsg_RemoveBook, w_Exp.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Ejecua las operaciones personalizadas del ensamblado para actualizar los datos.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function ExecuteAssemblyBookStructure() As Integer
        Dim FaultMethod As String
        Try
            ' The base class step runs first and its integer result is what this method returns;
            ' the CRM-specific steps below run only if that call does not throw.
            Dim w_Result As Integer = MyBase.ExecuteAssemblyBookStructure()

            ' Countries are verified before states, the same order the two masters have in
            ' GetDefaultBookStruct.
            CoreFoundation.eBOOK.DataLayer.DefaultBooks.Country.VerifyCountryData()
            CoreFoundation.eBOOK.DataLayer.DefaultBooks.State.VerifyStateData()
            ' GetOrInstallDefaultSchedule is called only for its effect; any value it returns is
            ' ignored.
            With New InternalBooks.CLS_ScheduleConfigBAL
                .GetOrInstallDefaultSchedule()
            End With
            ' Runs before CreateMenu, which looks up report ids by caption through
            ' CLS_ReportBAL.GetId when it builds the report options.
            CLS_BasicReportsBAL.VerifyBaseReports()

            CLS_ClientSubsetBAL.CreateDefaultView()
            ' Menu creation comes last because it resolves book and report ids by name, after the
            ' books and reports have been handled by the steps above.
            CreateMenu()
            Return w_Result

        Catch ex As Exception
            ' An error raised inside CreateMenu is already wrapped there, so it arrives here
            ' wrapped and gets the resource text applied a second time.
            FaultMethod = String.Format(CRM.My.Resources.Common.CaptMsg_RemoveBook, ex.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Function
    ''' <summary>
    ''' Creates the CRM menu tree once: if a top-level entry named after the assembly already
    ''' exists, nothing is added or updated, so options added to this method will not appear where
    ''' that root entry is already present.
    ''' </summary>
    Private Sub CreateMenu()
        Dim FaultMethod As String
        Try
            'Verificar si el Menu ya existe
            Dim w_MenuFinder As New Welravia.EntityObjects.CLS_MenuInfo
            ' The search key is the assembly name at ParentId 0, the same values the root item is
            ' created with below, so a later run finds the root and skips the whole block.
            w_MenuFinder.OptionName = CRM.My.Resources.CLS_CRM
            w_MenuFinder.ParentId = 0
            Dim w_MenuData = New Welravia.BusinessLayer.CLS_MENU

            Dim w_MenuList As List(Of Welravia.EntityObjects.CLS_MenuInfo) = w_MenuData.FindBy(w_MenuFinder)

            ' A Nothing result and an empty list are both taken to mean the menu does not exist
            ' yet.
            If w_MenuList Is Nothing OrElse w_MenuList.Count = 0 Then

                ' Report options further down resolve their ids through this instance.
                Dim w_ReportBook As New CLS_ReportBAL

                'Crear Menu 
                'Menu Principal  y Books Principales
                'Modulo CRM ---------------------------------------
                Dim w_ParentId As Integer = w_MenuData.CreateMenuItem(0, CRM.My.Resources.CLS_CRM, String.Empty, CRM.My.Resources.CLS_CRM)
                ' Each CreateMenuItem call returns the new item's id, which is then used as the
                ' parent of the entries created under it; the root id from the line above anchors
                ' the Master, Manager, Reports and Segment analytic branches. Master options whose
                ' books are known by name resolve their ids through this instance.
                Dim w_bookData As New eBook.BusinessLayer.CLS_Book
                'Master
                Dim w_MasterId As Integer = w_MenuData.CreateMenuItem(w_ParentId, CRM.My.Resources.Common.CaptMenu_Maestro, String.Empty, CRM.My.Resources.CLS_CRM)
                'Libro de Tablas
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_Table, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), Front.My.Resources.CaptBook_Table, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                'Libros Maestros Comunes
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_Countries, String.Empty, Front.My.Resources.CaptAsm_Front, w_bookData.GetId(CoreFoundation.eBOOK.DataLayer.DefaultBooks.Country.BookName), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                ' Options come in two forms: those like this one pass a book id found by book
                ' name, while others pass the Front open-method string built with String.Format
                ' plus a book caption for that method to open.
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_States, String.Empty, Front.My.Resources.CaptAsm_Front, w_bookData.GetId(CoreFoundation.eBOOK.DataLayer.DefaultBooks.State.BookName), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                ' Supplier opens through the Front general-configuration method, with the
                ' Libro_Proveedores caption naming the book.
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_Supplier, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Libro_Proveedores, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_Clients, String.Empty, Front.My.Resources.CaptAsm_Front, w_bookData.GetId(CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client.BookName), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                ' Market segment and status ids are looked up by the NameBook_ resources, so those
                ' names have to match the ones the books were registered under.
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_MarketSegment, String.Empty, Front.My.Resources.CaptAsm_Front, w_bookData.GetId(CRM.My.Resources.Common.NameBook_MarketSegment), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_Status, String.Empty, Front.My.Resources.CaptAsm_Front, w_bookData.GetId(CRM.My.Resources.Common.NameBook_Status), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_CoreBusines, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), Front.My.Resources.CaptBook_CoreBusiness, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_EndUser, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Libro_Proveedores, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_SalesOffice, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Libro_Oficinas_Venta, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MasterId, CRM.My.Resources.Common.CaptMenu_SalesOfficeExecutive, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Libro_Ejecutivos_Venta, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)


                ' The Manager branch holds a single end-user option with the same target arguments
                ' as the end-user option under Master.
                Dim w_MenuManager As Integer = w_MenuData.CreateMenuItem(w_ParentId, CRM.My.Resources.Common.CaptMnu_Mngr, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_MenuManager, CRM.My.Resources.Common.CaptMenu_EndUser, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Libro_Proveedores, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                ' The Reports branch holds two sub-branches, basic reports and campaign management
                ' reports, each filled with report options below.
                Dim w_MenuReport As Integer = w_MenuData.CreateMenuItem(w_ParentId, CRM.My.Resources.Common.CaptMnu_Rpts, String.Empty, CRM.My.Resources.CLS_CRM)

                Dim w_ReportBasic As Integer = w_MenuData.CreateMenuItem(w_MenuReport, CRM.My.Resources.Common.CaptMenu_BasicReports, String.Empty, CRM.My.Resources.CLS_CRM)
                ' Report options pass BaseReports_Methods as their method and resolve the report
                ' id from the same caption used as the option text, so a menu caption and its
                ' report name must be identical.
                w_MenuData.CreateMenuOption(w_ReportBasic, CRM.My.Resources.Common.CaptBook_ListOfClients, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptBook_ListOfClients), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportBasic, CRM.My.Resources.Common.CaptMenu_ClientSubset, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptMenu_ClientSubset), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportBasic, CRM.My.Resources.Common.CaptBook_SalesVendorsRpts, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptBook_SalesVendorsRpts), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                ' Campaign management branch; its four options resolve report ids the same way as
                ' the basic reports above.
                Dim w_ReportGestion As Integer = w_MenuData.CreateMenuItem(w_MenuReport, CRM.My.Resources.Common.CaptBook_CampainGestion, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportGestion, CRM.My.Resources.Common.CaptMnu_GestionRpt, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptMnu_GestionRpt), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportGestion, CRM.My.Resources.Common.CaptMnu_GestionRptByClient, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptMnu_GestionRptByClient), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportGestion, CRM.My.Resources.Common.CaptMnu_Visit, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptMnu_Visit), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)
                w_MenuData.CreateMenuOption(w_ReportGestion, CRM.My.Resources.Common.CaptMnu_ZoneGestionRpt, String.Empty, CRM.My.Resources.BaseReports_Methods, w_ReportBook.GetId(CRM.My.Resources.Common.CaptMnu_ZoneGestionRpt), Nothing, String.Empty, CRM.My.Resources.CLS_CRM)

                'Analitica de Segmentos
                Dim w_ReportSegmentAnalytic As Integer = w_MenuData.CreateMenuItem(w_ParentId, CRM.My.Resources.Common.CaptSegment_Analytic, String.Empty, CRM.My.Resources.CLS_CRM)
                ' Segment analytic hangs directly off the root, not under Reports, and opens
                ' through the Front general-configuration method with the Cap_SegmentAnalytic
                ' caption as both option text and book caption.
                w_MenuData.CreateMenuOption(w_ReportSegmentAnalytic, CRM.My.Resources.Cap_SegmentAnalytic, String.Empty, Front.My.Resources.CaptAsm_Front, String.Format(Front.My.Resources.OpenMethod, Front.My.Resources.CLS_GeneralConfig), CRM.My.Resources.Cap_SegmentAnalytic, Nothing, String.Empty, CRM.My.Resources.CLS_CRM)


            End If

        Catch w_Exp As Exception
            ' Same wrapping as the other methods; the caller ExecuteAssemblyBookStructure wraps
            ' this exception again.
            FaultMethod = String.Format(CRM.My.Resources.Common.CaptMsg_RemoveBook, w_Exp.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Sub

    ''' <summary>
    ''' Links the client-code field of the campaign management book's template to a help entry,
    ''' filling HelpId only while it is still 0 so an existing link is left as it is.
    ''' </summary>
    Private Sub CreateHelpTemplate()
        Dim FaultMethod As String
        Try
            ' The help id is fetched or created first, so this happens even when no matching field
            ' is found afterwards.
            Dim w_TemplateId As Integer = DefaultBooks.Client.GetOrCreateHelp()

            With New CLS_Conf_Bloq
                'Crear los templates para el libro
                'Verificar si el libro tiene templates
                Dim w_Book As CLS_BookInfo = .GetBook(CRM.My.Resources.Libro_Gestion_Campanas)
                ' If GetBook returns Nothing, reading w_Book.TemplateId below throws, and the
                ' error is reported through the catch block as a template verification failure.
                ' The field object is used as a search filter: name, section and template id are
                ' set before FindBy.
                Dim w_FieldData As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                w_FieldData.FieldName = CRM.My.Resources.Common.CaptClientCode

                ' Section "E" matches the section type every field in this class's templates is
                ' created with.
                w_FieldData.SectionType = "E"c
                w_FieldData.TemplateId = w_Book.TemplateId
                Dim w_Fields As CLS_Template_Field_Collection = CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.FindBy(w_FieldData)
                ' A Nothing collection is treated the same as an empty one, and then nothing is
                ' changed.
                Dim w_HasFields As Boolean = If(w_Fields Is Nothing, False, w_Fields.Count > 0)
                If w_HasFields Then
                    ' Only the first match is updated; any further matches are left untouched.
                    w_FieldData = w_Fields(0)

                    ' Save runs only when HelpId was 0, so calling this method again after a link
                    ' is set writes nothing.
                    If w_FieldData.HelpId = 0 Then
                        w_FieldData.HelpId = w_TemplateId
                        w_FieldData.Save()
                    End If
                End If

            End With
        Catch w_Exp As Exception
            ' Uses MsgErr_VerifyTemplate rather than the book-removal message used by the other
            ' methods.
            FaultMethod = String.Format(CRM.My.Resources.Common.MsgErr_VerifyTemplate, w_Exp.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Sub

#Region "Bloque Contable"

    ''' <summary>
    ''' Builds the structure for the book named by the CLS_Client resource: one active book whose
    ''' folios start at 1, and one template of seven fields in section E, returned together with the
    ''' assembly name for the caller's list.
    ''' </summary>
    Private Function CreateIndividualBook() As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim FaultMethod As String

        Try
            'Variables para el caso del Manejo del Libro Contable
            Dim w_NameBook As String = CRM.My.Resources.CLS_Client

            'Crear Libro Contable
            Dim w_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With w_BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                ' Stamps the book with the login of the global gUsuario, so that global has to be
                ' set before GetDefaultBookStruct runs.
                .LastUser = gUsuario.Login
                .Name = w_NameBook
                .Description = w_NameBook
                .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active
            End With

            'Estructura de Forma para el Libro
            Dim w_Template As CoreFoundation.eBook.BusinessLayer.CLS_Template = Nothing
            Dim w_Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            ' Each field is configured on a newly created CLS_Template_Fields, and that instance's
            ' Fields_For_BrowserInfo object is what gets added to the collection.
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    ' Fields stack vertically at X 5, with Y growing by 20 and TabIndex by 4 per
                    ' field, so the seventh field sits at Y = 5 + 6 × 20 = 125 with TabIndex 6 × 4
                    ' = 24; inserting a field in the middle means shifting the values of every
                    ' field after it.
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = DefaultBooks.CaptMsg_Captions.Field_Client_Code_Desc
                    .Documentation = CRM.My.Resources.CaptBook_CampainManagment
                    .FieldName = CRM.My.Resources.CLS_Client
                    ' The first field is the LookFor field; the others here are DataBase fields
                    ' except the Number field further down.
                    .FieldType = eBook.eBOOK_FIELD_TYPE.LookFor
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = DefaultBooks.CaptMsg_Captions.Field_Name_Desc
                    .Documentation = DefaultBooks.CaptMsg_Captions.Field_Name_Desc
                    .FieldName = CRM.My.Resources.Common.CaptName
                    .FieldType = eBook.eBOOK_FIELD_TYPE.DataBase
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    ' Width is set only on some fields; where it is not set, the field object
                    ' keeps its own default.
                    .Width = 200
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = CRM.My.Resources.Common.CaptClientSurname
                    .Documentation = CRM.My.Resources.Common.CaptClientSurname
                    .FieldName = CRM.My.Resources.Common.CaptClientSurname
                    .FieldType = eBook.eBOOK_FIELD_TYPE.DataBase
                    .isMandatory = True
                    .Length = 400
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                    .Width = 400
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 65
                    .Description = CRM.My.Resources.CaptBook_EndUserName
                    .Documentation = CRM.My.Resources.CaptBook_EndUserName
                    .FieldName = CRM.My.Resources.Common.CaptClientType
                    .FieldType = eBook.eBOOK_FIELD_TYPE.DataBase
                    .isMandatory = True
                    .Length = 100
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 12
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 85
                    .Description = CRM.My.Resources.CaptColumn_Folder
                    .Documentation = CRM.My.Resources.CaptColumn_Folder
                    .FieldName = CRM.My.Resources.CaptColumn_Folder
                    .FieldType = eBook.eBOOK_FIELD_TYPE.Number
                    .MultiLine = False
                    .isMandatory = True
                    .Length = 50
                    ' A Number field with Letter "A" and length 50, the same settings the
                    ' client-code field in CreateClientBook uses.
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 16
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With

            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 105
                    .Description = CRM.My.Resources.CaptClientStatus
                    .Documentation = CRM.My.Resources.CaptClientStatus
                    .FieldName = CRM.My.Resources.Common.CaptClientStatus
                    .FieldType = eBook.eBOOK_FIELD_TYPE.DataBase
                    .MultiLine = False
                    .isMandatory = True
                    .Length = 1
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 20
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 125
                    .Description = CRM.My.Resources.CaptClientBirthDate
                    .Documentation = CRM.My.Resources.CaptClientBirthDate
                    .FieldName = CRM.My.Resources.Common.CaptClientBirthDate
                    .FieldType = eBook.eBOOK_FIELD_TYPE.DataBase
                    .MultiLine = False
                    ' Birth date is the only optional field in this template; the other six are
                    ' mandatory.
                    .isMandatory = False
                    .Length = 300
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 24
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With

            'Template Principal
            w_Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With w_Template
                ' The template reuses the book name as its description, so book and template carry
                ' the same label.
                .Description = w_BookInfo.Name
                .Fields = w_Fields
            End With
            'Retornar el Libro Contable
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(CRM.My.Resources.CLS_CRM, w_BookInfo, w_NameBook, w_Template)

        Catch w_Exp As Exception
            ' Errors here are formatted with ErrM_PO_Invalid_BooksInfo rather than the message the
            ' other methods use.
            FaultMethod = String.Format(CRM.My.Resources.ErrM_PO_Invalid_BooksInfo, w_Exp.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Function
    ''' <summary>
    ''' Metodo que Crea el Libro Contable de Clientes 
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateClientBook() As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Dim FaultMethod As String

        Try
            'Variables para el caso del Manejo del Libro Contable
            Dim w_NameBook As String = CRM.My.Resources.Common.NameBook_ClientsBook

            'Crear Libro Contable
            Dim w_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            ' Folio numbering and the gUsuario login stamp follow the same rules as in
            ' CreateIndividualBook.
            With w_BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = w_NameBook
                .Description = w_NameBook
                .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active
            End With

            'Estructura de Forma para el Libro
            Dim w_Template As CoreFoundation.eBook.BusinessLayer.CLS_Template = Nothing
            ' Same construction as CreateIndividualBook but with three fields, placed at Y 5, 25
            ' and 45 with TabIndex 0, 4 and 8.
            Dim w_Fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection

            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = CRM.My.Resources.CaptFields_ClientsBook
                    .Documentation = CRM.My.Resources.CaptFields_ClientsBook
                    .FieldName = CRM.My.Resources.CaptClientCode
                    .FieldType = eBook.eBOOK_FIELD_TYPE.Number
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 0
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With

            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = CRM.My.Resources.CaptFields_ClientsBookName
                    .Documentation = CRM.My.Resources.CaptFields_ClientsBookName
                    .FieldName = CRM.My.Resources.Common.CaptName
                    ' Here the name field is the LookFor field and the code field comes first as a
                    ' Number field, whereas in CreateIndividualBook the LookFor field is the first
                    ' one.
                    .FieldType = eBook.eBOOK_FIELD_TYPE.LookFor
                    .isMandatory = True
                    .Length = 10
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 4
                    .Width = 200
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With
            With New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With .Fields_For_BrowserInfo
                    .Coord_X = 5
                    .Coord_Y = 45
                    .Description = CRM.My.Resources.CaptFields_ClientsBookSurname
                    .Documentation = CRM.My.Resources.CaptFields_ClientsBookSurname
                    .FieldName = CRM.My.Resources.CaptFields_ClientsBookSurnameName
                    .FieldType = eBook.eBOOK_FIELD_TYPE.Number
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 8
                End With
                w_Fields.Add(.Fields_For_BrowserInfo)
            End With

            'Template Principal
            w_Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            With w_Template
                .Description = w_BookInfo.Name
                .Fields = w_Fields
            End With
            'Retornar el Libro Contable
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(CRM.My.Resources.CLS_CRM, w_BookInfo, w_NameBook, w_Template)

        Catch w_Exp As Exception
            ' Same message format as CreateIndividualBook; GetDefaultBookStruct, the caller, wraps
            ' this exception once more.
            FaultMethod = String.Format(CRM.My.Resources.ErrM_PO_Invalid_BooksInfo, w_Exp.Message)
            Console.WriteLine(FaultMethod)
            Throw New Exception(FaultMethod)
        End Try
    End Function


#End Region

End Class
End Namespace
