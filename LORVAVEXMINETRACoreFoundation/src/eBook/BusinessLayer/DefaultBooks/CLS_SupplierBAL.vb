' Provides supplier data access and first-run setup for the "eSupplier" book. The data methods
' build a fresh CLS_SupplierDAO per call, give it the connection string held by the m_Dao field
' (or a caller's transaction), and pass its result straight back. The setup methods find
' configuration records by fixed codes and create them when they are missing.
' GetOrCreateDefaultIntegrador saves the integrador, links it to the subset from
' GetOrCreateDefaultSubset, and adds a users tab for the "eSupplierUsers" book. The
' GetBookStructure methods build book metadata and a field template for the two books.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' Esta clase define soporte para la tabla del libro ESupplier, y algunos metodos de ayuda
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_SupplierBAL
        Inherits CLS_BaseDefaultBook

        Public Const BookName As String = "eSupplier"

        ''' <summary>
        ''' Has no storage of its own: it reads and writes the connection string of m_Dao, so it
        ''' depends on m_Dao being created by its field initializer. Every other method copies this
        ''' value into the DAOs it creates.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_Dao.ConnectionString
            End Get
            Set(ByVal value As String)
                m_Dao.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the connection string for the whole instance. Save replaces this object, and the
        ''' new DAO copies the current string, so the setting survives the replacement.
        ''' </summary>
        Dim m_Dao As New CLS_SupplierDAO
        Public Function GetSupplier(ByVal Id As Integer) As CLS_SupplierInfo
            ' A new DAO is built on each call, so no DAO state is shared between calls. What comes
            ' back for an unknown Id is decided by the DAO.
            Dim Dao As New CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
            Return Dao.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Obtiene un proveedor con el rfc especificado
        ''' </summary>
        ''' <param name="Rfc">Rfc del proveedor</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetEntityObjectByRfc(ByVal Rfc As String) As CLS_SupplierInfo
            Dim Dao As New CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
            ' The result is stored in the function's name and then returned, which gives the same
            ' value as a direct Return.
            GetEntityObjectByRfc = Dao.GetEntityObjectByRfc(Rfc)
            Return GetEntityObjectByRfc
        End Function

        Public Function GetSuppliers() As List(Of CLS_SupplierInfo)
            Dim Dao As New CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
            ' There is no Return statement; the list assigned to the function name is what the
            ' caller receives.
            GetSuppliers = Dao.GetEntityObjects
        End Function

        Public Function UpdateObservacion(ByVal id As Integer, ByVal observ As String) As Integer
            Dim Dao As New CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
            ' Passes back the DAO's integer result unchanged.
            UpdateObservacion = Dao.UpdateObservacion(id, observ)
        End Function

        Public Function Save(ByVal SupplierInfo As CLS_SupplierInfo) As Integer
            Try
                ' Me.ConnectionString is evaluated before m_Dao is replaced, so the new DAO takes
                ' the string from the previous one.
                Me.m_Dao = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
                ' An Id of 0 marks a record not yet stored. For example, Id 0 goes to Insert,
                ' while Id 15 goes to Update.
                Dim I As Boolean = (SupplierInfo.Id = 0)
                If I Then
                    Return m_Dao.Insert(SupplierInfo)
                Else
                    Return m_Dao.Update(SupplierInfo)
                End If
            Catch ex As Exception
                ' Rethrows the caught exception to the caller.
                Throw ex
            End Try
        End Function
        Public Function FindBy(ByVal SupplierInfo As CLS_SupplierInfo) As List(Of CLS_SupplierInfo)
            Dim Dao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAO With {.ConnectionString = Me.ConnectionString}
            Return Dao.FindBy(SupplierInfo)
        End Function

        Public Function FindBy(ByVal SupplierInfo As CLS_SupplierInfo, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As List(Of CLS_SupplierInfo)
            ' Only Transaction is set here, not ConnectionString, so the search runs inside the
            ' caller's open transaction.
            Dim Dao As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks.CLS_SupplierDAO With {.Transaction = Transaction}
            Return Dao.FindBy(SupplierInfo)
        End Function

        ''' <summary>
        ''' These codes are the lookup keys. They are also written into the records that get
        ''' created, so the next lookup finds those records instead of creating them again.
        ''' </summary>
        Public Const m_DefaultIntegradorCode As String = "eIntegradorProveedores"
        Public Const m_DefaultSubsetCode As String = "eSubconjuntoProveedores"
        Public Const TemplateVersion As String = "4.1.5.9"

        Public Function GetOrCreateDefaultSubset() As CLS_SubsetInfo
            Dim Result As CLS_SubsetInfo = Nothing
            Dim Bal As New CLS_SubSet
            ' If a subset with the default code exists, it is returned as stored and none of its
            ' settings are changed.
            Dim Subset As CLS_SubsetInfo = Bal.GetSubSetConfiguration(m_DefaultSubsetCode)
            If Subset IsNot Nothing Then
                Result = Subset
            Else
                Dim Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book
                Dim BookId As Integer = Book.GetId(CLS_SupplierBAL.BookName)
                ' A subset is created only if the "eSupplier" book is registered (Id above 0);
                ' otherwise the method returns Nothing.
                If BookId > 0 Then
                    Subset = New CLS_SubsetInfo
                    With Subset
                        .AllowEdit = True
                        .AllowNew = True
                        .Code = CLS_SupplierBAL.m_DefaultSubsetCode
                        .DisplayEmailButton = True
                        .DisplayExcelButton = True
                        .DisplayPreviewButton = True
                        .SourceId = BookId
                        .SourceType = CLS_SubsetInfo.eSubSetSourceType.Book
                        .Title = "SubConjunto"
                    End With
                    ' The Id returned by Save is copied onto the object so callers can use it for
                    ' links.
                    Subset.Id = Bal.Save(Subset)
                    Result = Subset
                End If
            End If
            Return Result
        End Function


        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Dim Result As CLS_IntegradorConfigInfo = Nothing
            Dim Integrador As CLS_IntegradorConfigInfo
            Dim ConfigValue As Integer
            Dim DefaultSubset As CLS_SubsetInfo
            Dim DefinicionPestana As CLS_IntegradorPestanasInfo
            '
            Dim IntegradorBal As New CLS_IntegradorConfigBAL
            Integrador = IntegradorBal.GetEntityObject(m_DefaultIntegradorCode)
            ' A record found with an Id of 0 or less counts as missing; that same object is filled
            ' in and saved below.
            If (Integrador IsNot Nothing) AndAlso (Integrador.Id > 0) Then
                Result = Integrador
            Else
                Dim Book As New CLS_Book
                ConfigValue = Book.GetId(CLS_SupplierBAL.BookName)
                If ConfigValue > 0 Then
                    If Integrador Is Nothing Then
                        Integrador = New CLS_IntegradorConfigInfo
                    End If
                    With Integrador
                        .BookId = ConfigValue
                        .Clave = CLS_SupplierBAL.m_DefaultIntegradorCode
                        .Descripcion = "Configuración Default de Integraciones de los Clientes"
                        .Nombre = "Default"
                        .UsarAgenda = True
                    End With
                    ' The integrador has to be saved first, because its new Id is needed for the
                    ' subset link and the tab definition that follow.
                    Integrador.Id = IntegradorBal.Save(Integrador)

                    ' Relies on GetOrCreateDefaultSubset finding or creating the subset for the
                    ' same "eSupplier" book whose Id was already confirmed above 0.
                    DefaultSubset = Me.GetOrCreateDefaultSubset
                    Dim SubconjuntosBal As New CLS_SubConjuntosIntegradorBAL
                    Dim SubconjuntoIntegrador As New CLS_SubConjuntosIntegradorInfo With {.IntegradorId = Integrador.Id, .SubconjuntoId = DefaultSubset.Id, .SubconjuntoName = DefaultSubset.Title}
                    SubconjuntosBal.Save(SubconjuntoIntegrador)

                    'Verificamos las definición de pestañas del integrador
                    ConfigValue = Book.GetId("eSupplierUsers")
                    If ConfigValue > 0 Then
                        Dim PestanasBal As New CLS_IntegradorPestanasBAL
                        DefinicionPestana = New CLS_IntegradorPestanasInfo With {.BookId = ConfigValue, .IdConfiguracion = Integrador.Id}
                        ' The search uses the book Id and the integrador Id as criteria, so the
                        ' users tab is added at most once for each integrador.
                        Dim Found As List(Of CLS_IntegradorPestanasInfo) = PestanasBal.FindBy(DefinicionPestana)
                        If Found Is Nothing OrElse Found.Count <= 0 Then
                            With DefinicionPestana
                                .BookId = ConfigValue
                                .IdConfiguracion = Integrador.Id
                                .OrderIndex = 1
                                .PageDescription = "Catálogo de usuarios"
                                .PageName = "Users"
                                .RelationFieldName = "UserCode"
                                .RelationType = CLS_IntegradorPestanasInfo.eRelationType.OneToMany
                            End With
                            PestanasBal.Save(DefinicionPestana)
                        End If
                    End If
                    Result = Integrador
                End If
            End If
            Return Result
        End Function

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' Has the same value as TemplateVersion. It is passed both to the template and to
                ' CLS_BookStructure.
                Const Version As String = "4.1.5.9"
                ' The book starts with folio 1, Inactive status and the login of the global
                ' current user as LastUser.
                Dim Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With _
                {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, .Name = CLS_SupplierBAL.BookName _
                , .Description = "Catálogo de Proveedores eSupplier", .Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Inactive _
                }
                Dim Template As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template With _
                {.Description = Book.Name, .Fields = Client.ClientsFieldCollection(), .Version = Version}
                Return New CLS_BookStructure(AssemblyName, Book, Version, Template)
            Catch ex As Exception
                ' Any failure is printed to the console and thrown again as a new Exception. Only
                ' the original message is carried over into it.
                Dim Message As String = String.Format("No se pudo crear la estructura del libro. Error: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function


        Public Shared Function VerifyData() As Boolean
            Try

            Catch ex As Exception
                Dim Message As String = String.Format("No es posible verificacion, Error: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        Public Function GetBookStructureSupplierUsers(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The users book has its own version value, separate from the "eSupplier"
                ' template.
                Const Version As String = "1.1.1.6"
                Dim Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo With _
                {.ActualFolio = 1, .InitialFolio = 1, .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, .Name = "eSupplierUsers" _
                , .Description = "Catálogo de Proveedores eSupplierUsers", .Status = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Inactive _
                }
                Dim Template As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template With _
                {.Description = Book.Name, .Fields = EndUser.EndUserFieldCollection(), .Version = Version}
                Return New CLS_BookStructure(AssemblyName, Book, Version, Template)
            Catch ex As Exception
                Dim Message As String = String.Format("No se pudo crear la estructura del libro. Error: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function

        Public Shared Function GetSupplierHelpConfiguration() As Integer
            Try
                ' Reads the "eSupplier" book record; its Id and HeaderTableName are used to build
                ' the help entry.
                Dim Book As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = (New CLS_Book).GetBook(CLS_SupplierBAL.BookName)
                If Book.Id > 0 Then
                    Dim Bal As New CLS_HELP
                    ' The description is the lookup key. If there are several matches, the Id of
                    ' the first one is returned.
                    Dim CriteriaInfo As New CLS_TabEstInfo With {.Description = "Ayuda Proveedores"}
                    Dim Found As List(Of CLS_TabEstInfo) = Bal.FindBy(CriteriaInfo)
                    If Found IsNot Nothing AndAlso Found.Count > 0 Then
                        Return Found(0).Id
                    Else
                        ' The same criteria object is filled in and saved as the new help entry.
                        ' It shows the supplier's code and business name as its two columns.
                        With CriteriaInfo
                            .Field1 = "eSupplier.Codigo"
                            .Field2 = "eSupplier.Razon_social"
                            ' The book Id is inserted right before a literal 0. For example, with
                            ' Book.Id 12 the filter ends with "eSupplier.codigo<>120".
                            .Code = String.Format("eSupplier.Codigo IS NOT NULL AND eSupplier.codigo<>{0}0" _
                                                  , Book.Id.ToString())
                            .Header1 = "eSupplier.Codigo"
                            .Header2 = "eSupplier.Razon_social"
                            .TableName = Book.HeaderTableName
                        End With
                        ' Returns the value from CLS_HELP.Save, which is used as the Id of the
                        ' help configuration.
                        Return Bal.Save(CriteriaInfo)
                    End If
                End If
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Overrides ReadOnly Property Book_Name As String
            Get

                ' Returns the "eSupplier" constant that the lookups in this class also use.
                Return BookName
            End Get
        End Property

        Public Overrides Sub VerifyHelpinFields()
            Try

            Catch ex As Exception
                Dim Message As String = String.Format("No es posible verificacion, Error: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Sub
    End Class
End Namespace
