' Builds and checks the connection settings of a project that spans several SQL databases: eBook,
' Welravia and Pass, plus a Minetra one that the connection-string builders do not use. It creates
' those databases and their tables, and stores project records in a local database, through a web
' service and in an encrypted XML file. Most ProjectInfo-based methods copy the project's fields
' into a CLS_Config99 through GetConnectionStringsObject and hand its connection strings to
' data-layer helpers. Backup reads its folder from the Welravia database, backs up the three
' databases in turn and writes a log entry, while restore reads a backup file's contents before
' restoring. Errors are mostly written to the console and rethrown as a new Exception that carries
' only the original message, though a few methods show a message box and return a default instead.
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Chk_Net.BusinessLayer
    Public Class CLS_Project
        ''' <summary>
        ''' Data-layer object shared by the create and verification methods; the list, entity and
        ''' version methods create a fresh data-layer instance on each call instead.
        ''' </summary>
        Private _Dal As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.CLS_Project
        Public Const SerializeFile As String = "Projects.sys"
        ''' <summary>
        ''' Copies every connection and license field of ProjectInfo into a new CLS_Config99 and
        ''' returns it; the config object builds the connection strings from those fields. CONFIG is
        ''' assigned only after all assignments succeed, and any failure, such as a Nothing
        ''' ProjectInfo, is rethrown as a new Exception whose message wraps ex.Message.
        ''' VerifyConnectionToProjectDatabases and the ProjectInfo overloads of the schema methods
        ''' all start here.
        ''' </summary>
        Public Function GetConnectionStringsObject(ByVal ProjectInfo As CLS_ProjectInfo) As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99

            Dim UsuarioLogin As String
            Dim CONFIG As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = Nothing
            Try

                ' Fallback login, used when no global user is set or its Login is empty.
                UsuarioLogin = p.a(1344436769)

                ' AndAlso keeps the Login read from running when gUsuario is Nothing.
                If LORVAVEX.EVRERA.[GLOBAL].gUsuario IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login) Then
                    UsuarioLogin = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                End If

                ' The login chosen above goes to the constructor, and the database fields are
                ' filled in afterwards.
                Dim gConfig As New CLS_Config99(UsuarioLogin)
                With gConfig
                    .DbWelravia = ProjectInfo.WelraviaDatabase
                    .DbPass = ProjectInfo.PasswordDatabase
                    .DbSystem = ProjectInfo.EbookDatabase
                    ' This value does not last, because ProjectCode is assigned again from Id
                    ' further down.
                    .ProjectCode = ProjectInfo.ProjectKey
                    .ProjectName = ProjectInfo.ConfigurationName
                    .Server = ProjectInfo.EbookServer
                    .Username = ProjectInfo.EbookUser
                    .Password = ProjectInfo.EbookPassword
                    .ServerPassword = ProjectInfo.PasswordServer
                    .UsernamePassword = ProjectInfo.PasswordUser
                    .PasswordPassword = ProjectInfo.PasswordPassword

                    .ServerWelravia = ProjectInfo.WelraviaServer
                    .UsernameWelravia = ProjectInfo.WelraviaUser
                    .PasswordWelravia = ProjectInfo.WelraviaPassword

                    ' CStr turns the numeric serial into text, so an IdSerial of 12345 becomes the
                    ' LicenseCode "12345" and a zero serial becomes "0". ConfigurationIsValid
                    ' rejects a zero serial when it runs first.
                    .LicenseCode = CStr(ProjectInfo.IdSerial)
                    ' Replaces the ProjectKey assigned above: a project with Id 12 ends up with
                    ' ProjectCode "12", whatever its ProjectKey is.
                    .ProjectCode = CStr(ProjectInfo.Id)
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    .LicenseSerial = ProjectInfo.LicenseSerial

                    ' These are copied once, after every server, user and database field above is
                    ' set. BOOK takes the eBook (DbSystem) string and SIST the Welravia one.
                    ' Changing a field after this point does not change the copies.
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_SIST = .WelraviaConnectionString
                End With

                CONFIG = gConfig
            Catch ex As Exception
                ' Only ex.Message is carried into the new exception; the original is not attached
                ' as an inner exception, so its type and stack trace stop here.
                Dim msg As String = String.Format(p.a(1344436796), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return CONFIG

        End Function

        ''' <summary>
        ''' Same mapping as GetConnectionStringsObject, but the config first loads its stored values
        ''' with Read. Every field assigned below replaces what Read loaded, so only the properties
        ''' this method never sets keep their stored values.
        ''' </summary>
        Public Function ReadAndGetConnectionStringsObject(ByVal ProjectInfo As CLS_ProjectInfo) As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99

            Dim CONFIG As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = Nothing
            Try

                ' Always uses the fixed default login; unlike GetConnectionStringsObject, this
                ' method does not consult the global user's login.
                Dim gConfig As New CLS_Config99(p.a(1344436769))

                ' Read must come before the With block. Moving it after would let stored values
                ' overwrite the project's server, user and database settings.
                gConfig.Read()

                With gConfig
                    .DbWelravia = ProjectInfo.WelraviaDatabase
                    .DbPass = ProjectInfo.PasswordDatabase
                    .DbSystem = ProjectInfo.EbookDatabase
                    .ProjectCode = ProjectInfo.ProjectKey
                    .ProjectName = ProjectInfo.ConfigurationName
                    .Server = ProjectInfo.EbookServer
                    .Username = ProjectInfo.EbookUser
                    .Password = ProjectInfo.EbookPassword
                    .ServerPassword = ProjectInfo.PasswordServer
                    .UsernamePassword = ProjectInfo.PasswordUser
                    .PasswordPassword = ProjectInfo.PasswordPassword

                    .ServerWelravia = ProjectInfo.WelraviaServer
                    .UsernameWelravia = ProjectInfo.WelraviaUser
                    .PasswordWelravia = ProjectInfo.WelraviaPassword

                    .LicenseCode = CStr(ProjectInfo.IdSerial)
                    .ProjectCode = CStr(ProjectInfo.Id)
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    .LicenseSerial = ProjectInfo.LicenseSerial

                    ' As in GetConnectionStringsObject, these copies are taken only after all
                    ' server, user and database fields are set.
                    .CONN_STRING_BOOK = .SystemConnectionString
                    .CONN_STRING_PASS = .PassConnectionString
                    .CONN_STRING_SIST = .WelraviaConnectionString
                End With
                CONFIG = gConfig
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344437218), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return CONFIG

        End Function

        ''' <summary>
        ''' Returns whatever the config reports for its databases. A failure while building the
        ''' config is already wrapped once by GetConnectionStringsObject, so here it arrives wrapped
        ''' a second time, with this method's message around the inner one.
        ''' </summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                Dim gConfig As CLS_Config99 = GetConnectionStringsObject(ProjectInfo)
                Return gConfig.VerifyConnectionToDatabases()
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344437163), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function


#Region " Create Databases "

        ''' <summary>
        ''' Runs the eBook creation script on the given server through the shared data layer and
        ''' returns True. It never returns False, since every failure ends in an exception.
        ''' </summary>
        Public Function CreateEbookDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Try
                _Dal.CreateProjectDatabase(Server, Database, UserName, Password, ModGlobal.eBookCreateDatabaseScript)
                Return True
            Catch ex As Exception
                ' Any exception from the create call leads to a drop of the named database, using
                ' the same credentials, before the error is rethrown. If the drop itself throws,
                ' that exception leaves the method instead of the wrapped message.
                LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Dim msg As String = String.Format(p.a(1344437137), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Reads the eBook server, database, user and password from the project; failure handling
        ''' matches the string overload, including the drop.
        ''' </summary>
        Public Function CreateEbookDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean

            Try
                With ProjectInfo
                    _Dal.CreateProjectDatabase(.EbookServer, .EbookDatabase, .EbookUser, .EbookPassword, ModGlobal.eBookCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception

                With ProjectInfo
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(.EbookServer, .EbookUser, .EbookPassword, .EbookDatabase)
                End With
                Dim msg As String = String.Format(p.a(1344437137), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        Public Function CreatePassDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Try

                ' VB treats Nothing as equal to String.Empty here, so a null UserName also takes
                ' the Windows authentication path. Only this overload and the string overload of
                ' CreateDbMinetraDatabase switch on an empty user; the other create methods
                ' always pass credentials.
                If UserName <> String.Empty Then
                    _Dal.CreateProjectDatabase(Server, Database, UserName, Password, ModGlobal.PassCreateDatabaseScript)
                Else
                    _Dal.CreateProjectDatabaseWithWindowsAuth(Server, Database, ModGlobal.PassCreateDatabaseScript)
                End If

                Return True
            Catch ex As Exception
                LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Dim msg As String = String.Format(p.a(1344437081), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Unlike the string overload, this one always uses SQL credentials, even when PasswordUser
        ''' is empty.
        ''' </summary>
        Public Function CreatePassDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    _Dal.CreateProjectDatabase(.PasswordServer, .PasswordDatabase, .PasswordUser, .PasswordPassword, ModGlobal.PassCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception
                With ProjectInfo
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(.PasswordServer, .PasswordUser, .PasswordPassword, .PasswordDatabase)
                End With
                Dim msg As String = String.Format(p.a(1344437081), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same pattern as the eBook create, with the Welravia script and its own error message;
        ''' there is no Windows authentication path.
        ''' </summary>
        Public Function CreateWelraviaDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Try
                _Dal.CreateProjectDatabase(Server, Database, UserName, Password, ModGlobal.WelraviaCreateDatabaseScript)
                Return True
            Catch ex As Exception
                LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(Server, UserName, Password, Database)
                Dim msg As String = String.Format(p.a(1344436992), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Uses the project's Welravia fields both for the create and for the drop on failure.
        ''' </summary>
        Public Function CreateWelraviaDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Try
                With ProjectInfo
                    _Dal.CreateProjectDatabase(.WelraviaServer, .WelraviaDatabase, .WelraviaUser, .WelraviaPassword, ModGlobal.WelraviaCreateDatabaseScript)
                End With
                Return True
            Catch ex As Exception
                With ProjectInfo
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(.WelraviaServer, .WelraviaUser, .WelraviaPassword, .WelraviaDatabase)
                End With
                Dim msg As String = String.Format(p.a(1344436992), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region " Verificar Bases de Datos"
        ''' <summary>
        ''' Each of the four Server/Database/UserName/Password verification methods passes straight
        ''' through to the data layer and returns its answer unchanged. None has a Try block, so
        ''' data-layer exceptions reach the caller exactly as raised.
        ''' </summary>
        Public Function EbookDatabaseVerification(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return _Dal.EbookVerificationScript(Server, Database, UserName, Password)
        End Function

        Public Function WelraviaDatabaseVerification(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return _Dal.WelraviaVerificationScript(Server, Database, UserName, Password)
        End Function

        Public Function PassDatabaseVerification(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return _Dal.PassVerificationScript(Server, Database, UserName, Password)
        End Function

        Public Function FinaleBookVerificationStruct(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Return _Dal.FinaleBookVerificationStruct(Server, Database, UserName, Password)
        End Function

        ''' <summary>
        ''' Verifica si existen las tablas en una conexion dada (ConnectionString)
        ''' </summary>
        Public Function EbookDatabaseVerification(ByVal ConnectionString As String) As Boolean
            ' The schema methods below call these connection-string overloads after they create or
            ' check tables.
            Return _Dal.EbookVerificationScript(ConnectionString)
        End Function

        ''' <summary>
        ''' Verifica si existen las tablas en una conexion dada (ConnectionString)
        ''' </summary>
        Public Function WelraviaDatabaseVerification(ByVal ConnectionString As String) As Boolean
            Return _Dal.WelraviaVerificationScript(ConnectionString)
        End Function

        ''' <summary>
        ''' Verifica si existen las tablas en una conexion dada (ConnectionString)
        ''' </summary>
        Public Function PassDatabaseVerification(ByVal ConnectionString As String) As Boolean

            Return _Dal.PassVerificationScript(ConnectionString)
        End Function

        ''' <summary>
        ''' Verifica si existen las tablas en una conexion dada (ConnectionString)
        ''' </summary>
        Public Function FinaleBookVerificationStruct(ByVal ConnectionString As String) As Boolean

            Return _Dal.FinaleBookVerificationStruct(ConnectionString)
        End Function

#End Region

#Region " Update||Create Databases Schema "

        ''' <summary>
        ''' Builds the config from the project and checks the eBook schema through its
        ''' SystemConnectionString; errors raised while building the config are wrapped before the
        ''' schema step starts.
        ''' </summary>
        Public Function VerifyEbookDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyEbookDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Returns True or throws. Tables from the eBook structure set that are missing are created
        ''' and existing ones are checked, and only then does the verification script run, so it
        ''' sees tables the first step may have just created. The script's Boolean answer is
        ''' discarded, so a False from it does not change the result.
        ''' </summary>
        Public Function VerifyEbookDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try

                ' The table definitions come from the eBook module's own structure set, not from
                ' the server.
                Dim Tables As DataSet = LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_EBOOKSTRUCT.getTableStruct()

                VerifyDatabaseTables(Tables, gConfig.SystemConnectionString)

                EbookDatabaseVerification(gConfig.SystemConnectionString)
                Return True

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344435406), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        Public Function VerifyPasswordsDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyPasswordsDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Runs the same two steps as the eBook version, applied to the Pass structure set and
        ''' PassConnectionString.
        ''' </summary>
        Public Function VerifyPasswordsDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try
                Dim Tables As DataSet = LORVAVEX.MINETRA.CoreFoundation.ABCP.CLS_ABCPSTRUCT.getTableStruct()

                VerifyDatabaseTables(Tables, gConfig.PassConnectionString)

                PassDatabaseVerification(gConfig.PassConnectionString)

                Return True

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344435336), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)

            End Try
        End Function

        Public Function VerifyWelraviaDatabaseSchema(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Return VerifyWelraviaDatabaseSchema(GetConnectionStringsObject(ProjectInfo))
        End Function

        ''' <summary>
        ''' Runs the same two steps, applied to the Welravia structure set and
        ''' WelraviaConnectionString.
        ''' </summary>
        Public Function VerifyWelraviaDatabaseSchema(ByVal gConfig As CLS_Config99) As Boolean
            Try
                Dim Tables As DataSet = LORVAVEX.MINETRA.CoreFoundation.Welravia.CLS_TableStruct.getTableStruct()

                VerifyDatabaseTables(Tables, gConfig.WelraviaConnectionString)

                WelraviaDatabaseVerification(gConfig.WelraviaConnectionString)

                Return True

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344435278), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Walks every table of the structure set. A table absent from the database is created from
        ''' its definition, and an existing one is passed to VerifyTableDefinition. A Nothing or
        ''' empty set does nothing and still returns True, and any helper failure is rethrown
        ''' wrapped.
        ''' </summary>
        Private Function VerifyDatabaseTables(ByVal Tables As DataSet, ByVal ConnectionString As String) As Boolean
            Dim Schema As LORVAVEX.EVRERA.Data.GeneralTables.DatabaseSchemaDataTable

            Try

                Dim Ok As Boolean = (Not Tables Is Nothing AndAlso Tables.Tables.Count > 0)

                If Ok Then
                    ' The loop converts each table to DatabaseSchemaDataTable, so every table in
                    ' the set must be of that type, or the conversion throws and the whole call
                    ' fails.
                    For Each Schema In Tables.Tables
                        ' Existe holds the negation of TableExists, so it is True when the table
                        ' is absent. Example: with tables A and B where only A exists on the
                        ' server, A goes to VerifyTableDefinition and B to CreateTable.
                        Dim Existe As Boolean = Not LORVAVEX.EVRERA.DataAccess.SqlHelper.TableExists(Schema.TableName, ConnectionString)

                        If Existe Then
                            LORVAVEX.EVRERA.DataAccess.SqlHelper.CreateTable(Schema, ConnectionString)
                        Else
                            LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyTableDefinition(Schema, ConnectionString)
                        End If
                    Next
                End If

                Return True

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344435214), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

#End Region

        ''' <summary>
        ''' Checks run in a fixed order and the first missing value throws, so the method never
        ''' returns False. Zero counts as missing for ClientId and IdSerial. WindowsAuth skips only
        ''' the user and password checks for the three databases; server and database names are
        ''' always required. The Minetra fields are not checked. There is no Catch, so these
        ''' exceptions reach the caller unwrapped.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal ProjectInfo As CLS_ProjectInfo, ByVal WindowsAuth As Boolean) As Boolean

            With ProjectInfo

                'Client 
                If .ClientId = 0 Then
                    Throw New Exception(p.a(1344435703))
                End If

                'ConfigurationName 
                If String.IsNullOrEmpty(.ConfigurationName) Then
                    Throw New Exception(p.a(1344435597))
                End If

                'EbookDatabase
                If String.IsNullOrEmpty(.EbookDatabase) Then
                    Throw New Exception(p.a(1344435580))
                End If
                'EbookServer
                If String.IsNullOrEmpty(.EbookServer) Then
                    Throw New Exception(p.a(1344435519))
                End If
                'EbookPassword
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.EbookPassword) Then
                    Throw New Exception(p.a(1344435917))
                End If
                'EbookUser
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.EbookUser) Then
                    Throw New Exception(p.a(1344435869))
                End If


                'WelraviaDatabase
                If String.IsNullOrEmpty(.WelraviaDatabase) Then
                    Throw New Exception(p.a(1344435748))
                End If
                'WelraviaServer
                If String.IsNullOrEmpty(.WelraviaServer) Then
                    Throw New Exception(p.a(1344436197))
                End If

                'WelraviaPassword
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.WelraviaPassword) Then
                    Throw New Exception(p.a(1344436105))
                End If

                'WelraviaUser
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.WelraviaUser) Then
                    Throw New Exception(p.a(1344436063))
                End If

                'PasswordDatabase
                If String.IsNullOrEmpty(.PasswordDatabase) Then
                    Throw New Exception(p.a(1344434404))
                End If
                'PasswordServer
                If String.IsNullOrEmpty(.PasswordServer) Then
                    Throw New Exception(p.a(1344434363))
                End If
                'PasswordPassword
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.PasswordPassword) Then
                    Throw New Exception(p.a(1344434253))
                End If
                'PasswordUser
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(.PasswordUser) Then
                    Throw New Exception(p.a(1344434193))
                End If

                'ProductVersion
                If String.IsNullOrEmpty(.Exe_Version) Then
                    ' Exe_Version is also written into the local license by
                    ' SaveLicenseToLocalServer and sent with the project by both save methods.
                    Throw New Exception(p.a(1344434620))
                End If

                'SerialNumber
                If .IdSerial = 0 Then
                    Throw New Exception(p.a(1344434540))
                End If

                'Object
                If String.IsNullOrEmpty(.LicenseObjectId) Then
                    Throw New Exception(p.a(1344434484))
                End If

                'ClientKey
                If String.IsNullOrEmpty(.LicenseSerial) Then
                    Throw New Exception(p.a(1344434889))
                End If

                'ProjectKey
                If String.IsNullOrEmpty(.ProjectKey) Then
                    Throw New Exception(p.a(1344434844))
                End If

            End With

            Return True

        End Function

        ''' <summary>
        ''' Creates the Minetra database from the project's Minetra fields, always with SQL
        ''' credentials. Unlike the other create methods, it returns the data layer's own Boolean
        ''' rather than a fixed True.
        ''' </summary>
        Public Function CreateDbMinetraDatabase(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean

            Try
                With ProjectInfo
                    Return _Dal.CreateProjectDatabase(.MinetraServer, .MinetraDatabase, .MinetraUser, .MinetraPassword, ModGlobal.MinetraCreateDatabaseScript)
                End With
            Catch ex As Exception

                With ProjectInfo
                    ' The drop on failure targets the Minetra server and database with the Minetra
                    ' login.
                    LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(.MinetraServer, .MinetraUser, .MinetraPassword, .MinetraDatabase)
                End With
                Dim msg As String = String.Format(p.a(1344434766), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Switches to Windows authentication when UserName is empty or Nothing, as the string
        ''' overload of CreatePassDatabase does.
        ''' </summary>
        Public Function CreateDbMinetraDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
            Try


                If UserName <> String.Empty Then
                    _Dal.CreateProjectDatabase(Server, Database, UserName, Password, ModGlobal.MinetraCreateDatabaseScript)
                Else
                    _Dal.CreateProjectDatabaseWithWindowsAuth(Server, Database, ModGlobal.MinetraCreateDatabaseScript)
                End If

                Return True
            Catch ex As Exception
                LORVAVEX.EVRERA.DataAccess.SqlHelper.DropDatabase(Server, UserName, Password, Database)
                ' This overload rethrows without first writing the message to the console.
                Dim msg As String = String.Format(p.a(1344434698), ex.Message)
                Throw New Exception(msg)
            End Try
        End Function


        ''' <summary>
        ''' Copies client, license and project data into the local license record and saves it. An
        ''' existing stored record is loaded and updated; otherwise a new one is built. Returns True
        ''' or throws.
        ''' </summary>
        Public Function SaveLicenseToLocalServer(ByVal ProjectInfo As CLS_ProjectInfo, ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            Try
                Dim LocalLicense As CLS_LocalLicenseInfo

                ' Both arguments are required. Either one being Nothing raises the exception in
                ' the Else branch, which the Catch below wraps again, so the caller sees that
                ' message inside the outer one.
                If Not LicenseInfo Is Nothing AndAlso (ProjectInfo IsNot Nothing) Then

                    Dim dao As New CLS_LocalLicense

                    ' Because the existing record is loaded first, any field not assigned below
                    ' keeps its stored value.
                    LocalLicense = dao.GetEntityObject

                    If LocalLicense Is Nothing Then
                        LocalLicense = New CLS_LocalLicenseInfo
                    End If

                    With LocalLicense
                        ' ClientId, product version, project id and project name come from the
                        ' project; all other fields come from the license.
                        .ClientId = ProjectInfo.ClientId
                        .ClientType = LicenseInfo.ClientType
                        .ExpirationDate = LicenseInfo.ExpirationDate
                        .IsLibrary = LicenseInfo.IsLibrary
                        .LastVerification = LicenseInfo.VerificationDate
                        .LicenseCode = LicenseInfo.LicenseKey
                        .LicenseId = LicenseInfo.Id
                        .LicenseStatus = LicenseInfo.Status
                        .LicenseType = LicenseInfo.LicenseType
                        .MaxProjects = LicenseInfo.MaximumProjects
                        .MaxUsers = LicenseInfo.MaximumUsers
                        .ProductVersion = ProjectInfo.Exe_Version
                        .ProjectId = ProjectInfo.Id
                        .ProjectName = ProjectInfo.ConfigurationName
                    End With

                    ' Save receives either the loaded record or the newly built one.
                    dao.Save(LocalLicense)
                    Return True
                Else
                    Throw New Exception(p.a(1344425588))
                End If

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344435177), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' Sends the project to the web service and returns the service's integer answer.
        ''' Connection fields are AES-encrypted before sending, while identifiers, license fields,
        ''' date, sequence and version go as plain values. On any failure, a message box is shown
        ''' and 0 is returned without rethrowing.
        ''' </summary>
        Public Function SaveProjectsWS(ByVal ProjectInfo As CLS_ProjectInfo) As Integer

            Try
                ' A new service proxy is created on each call.
                Dim Minetra As New LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.Minetra
                Dim Project As New LORVAVEX.MINETRA.CoreFoundation.DbMinetraWS.CLS_ProjectInfo
                With Project

                    .Id = ProjectInfo.Id
                    .ProjectName = ProjectInfo.ConfigurationName
                    ' ProjectCode is taken here from ProjectInfo.ProjectCode, whereas the config
                    ' builders derive their ProjectCode from Id.
                    .ProjectCode = ProjectInfo.ProjectCode
                    .ProjectKey = ProjectInfo.ProjectKey
                    ' SaveProjectsLocal also uses CLS_AES, and GetEntityObjectDecrypt reverses it;
                    ' the XML file uses CLS_Encryption instead.
                    .MinetraServer = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.MinetraServer)
                    .MinetraUser = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.MinetraUser)
                    .MinetraPassword = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.MinetraPassword)
                    .MinetraDataBase = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.MinetraDatabase)
                    .EbookServer = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.EbookServer)
                    .EbookUser = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.EbookUser)
                    .EbookPassword = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.EbookPassword)
                    .EbookDataBase = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.EbookDatabase)
                    .WelraviaServer = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.WelraviaServer)
                    .WelraviaUser = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.WelraviaUser)
                    .WelraviaPassword = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.WelraviaPassword)
                    .WelraviaDataBase = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.WelraviaDatabase)
                    .PasswordServer = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.PasswordServer)
                    .PasswordUser = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.PasswordUser)
                    .PasswordPassword = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.PasswordPassword)
                    .PasswordDataBase = LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(ProjectInfo.PasswordDatabase)
                    .LicenseObjectId = ProjectInfo.LicenseObjectId
                    .LicenseSerial = ProjectInfo.LicenseSerial
                    .CreationDate = ProjectInfo.CreationDate
                    .Consecutivo = ProjectInfo.Consecutivo
                    .Exe_Version = ProjectInfo.Exe_Version

                End With

                Return Minetra.SaveProjects(Project)

            Catch ex As Exception
                ' No rethrow: the user sees the message and the caller receives 0.
                MessageBox.Show(String.Format(p.a(1344435161), ex.Message))
                Return 0
            End Try

        End Function
        ''' <summary>
        ''' Inserts one project row into the corporate Minetra database and returns, through CInt,
        ''' the scalar that the insert statement yields. It first reads a scalar from the same
        ''' database and stores that value plus one as the new row's sequence. On failure, a message
        ''' box is shown and the default 0 is returned.
        ''' </summary>
        Public Function SaveProjectsLocal(ByVal ProjectInfo As CLS_ProjectInfo, ByVal License As String) As Integer

            Dim result As Integer
            Dim sql As New Text.StringBuilder

            Try

                sql.Clear()
                ' AppendFormat with no arguments still parses its format, so that text must
                ' contain no unescaped braces.
                sql.AppendFormat(p.a(1344435117))
                Dim Consecutivo As Object = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, LORVAVEX.EVRERA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

                ' A DBNull scalar becomes 0. Example: a scalar of 7 gives con = 7, so the row
                ' below stores 8, while DBNull leads to 1.
                Dim con As Integer = CInt(If((IsDBNull(Consecutivo)), 0, Consecutivo))

                sql.Clear()
                ' The insert's column list is assembled in pieces, and the values appended in the
                ' With block must follow the same order.
                sql.Append(p.a(1344435099))
                sql.Append("("c)
                sql.Append(p.a(1344435045))
                sql.Append(p.a(1344435061))
                sql.Append(p.a(1344434976))
                sql.Append(p.a(1344408815))
                sql.Append(p.a(1344408744))
                sql.Append(p.a(1344408685))
                sql.Append(p.a(1344408610))
                sql.Append(p.a(1344409071))
                sql.AppendLine()
                ' Text values are escaped with EscapeSqlText or encrypted with CLS_AES. Id and the
                ' sequence use a second format, the final value uses a third, and a closing piece
                ' then ends the statement.
                With ProjectInfo
                    sql.Append("("c)
                    ' The creation date is turned into text with a fixed pattern before it is
                    ' placed in the statement.
                    sql.AppendFormat(p.a(1344409087), Format(.CreationDate, p.a(1344409032)))
                    sql.AppendFormat(p.a(1344409046), .Id.ToString)
                    sql.AppendFormat(p.a(1344409087), EscapeSqlText(.ProjectKey))
                    sql.AppendFormat(p.a(1344409087), EscapeSqlText(.ConfigurationName))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.EbookDatabase))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.EbookPassword))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.EbookServer))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.EbookUser))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.WelraviaDatabase))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.WelraviaPassword))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.WelraviaServer))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.WelraviaUser))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.PasswordDatabase))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.PasswordPassword))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.PasswordServer))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.PasswordUser))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.MinetraDatabase))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.MinetraPassword))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.MinetraServer))
                    sql.AppendFormat(p.a(1344409087), LORVAVEX.EVRERA.Components.CLS_AES.Encrypt(.MinetraUser))
                    sql.AppendFormat(p.a(1344409087), EscapeSqlText(.LicenseObjectId))
                    sql.AppendFormat(p.a(1344409087), EscapeSqlText(.LicenseSerial))
                    ' The new sequence is con + 1, computed from the scalar read at the start of
                    ' this call.
                    sql.AppendFormat(p.a(1344409046), con + 1)
                    sql.AppendFormat(p.a(1344409005), EscapeSqlText(.Exe_Version))
                    sql.Append(p.a(1344409017))
                End With

                ' Uses the same connection as the first query; CInt converts whatever the
                ' statement returns into the method's result.
                result = CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(sql.ToString, LORVAVEX.EVRERA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString))

            Catch ex As Exception
                ' There is no rethrow, so result keeps its default of 0.
                MessageBox.Show(String.Format(p.a(1344435161), ex.Message))
            End Try
            Return result

        End Function

        ''' <summary>
        ''' Doubles each single quote so a value can sit inside a quoted SQL literal, and turns
        ''' Nothing into an empty string. Example: it's becomes it''s.
        ''' </summary>
        Private Shared Function EscapeSqlText(ByVal value As String) As String
            Return If(value, String.Empty).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Rebuilds a CLS_ProjectInfo from a row of the projects table, AES-decrypting the
        ''' connection fields that SaveProjectsLocal encrypts and reading identifiers, license
        ''' fields, version and sequence as plain values. Any failure, such as a missing column or a
        ''' DBNull passed to CStr or CInt, is replaced by one fixed message with no detail from the
        ''' original error.
        ''' </summary>
        Public Function GetEntityObjectDecrypt(ByVal row As DataRow) As CLS_ProjectInfo

            Dim entity As New CLS_ProjectInfo
            Try

                With entity
                    ' GetProjectsTable uses this same column as the table's primary key.
                    .Id = CInt(row(p.a(1344408982)))
                    .ConfigurationName = CStr(row(p.a(1344408934)))
                    .ProjectKey = CStr(row(p.a(1344408948)))
                    .CreationDate = CDate(row(p.a(1344408901)))
                    .EbookDatabase = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344408916))))
                    .EbookPassword = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344408888))))
                    .EbookServer = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344408844))))
                    .EbookUser = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344408850))))
                    .PasswordDatabase = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409314))))
                    .PasswordPassword = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409333))))
                    .PasswordServer = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409308))))
                    .PasswordUser = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409249))))
                    .WelraviaDatabase = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409268))))
                    .WelraviaPassword = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409241))))
                    .WelraviaServer = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409186))))
                    .WelraviaUser = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409201))))
                    .MinetraDatabase = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409158))))
                    .MinetraPassword = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409128))))
                    .MinetraServer = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409138))))
                    .MinetraUser = LORVAVEX.EVRERA.Components.CLS_AES.Decrypt(CStr(row(p.a(1344409094))))
                    ' LicenseSerial and LicenseObjectId are read as plain text, matching the
                    ' escaped but unencrypted values that SaveProjectsLocal writes.
                    .LicenseSerial = CStr(row(p.a(1344409108)))
                    .LicenseObjectId = CStr(row(p.a(1344409592)))
                    .Exe_Version = CStr(row(p.a(1344409538)))
                    .Consecutivo = CInt(row(p.a(1344409552)))
                End With
                Return entity
            Catch ex As Exception
                ' The original exception and its message are dropped here.
                Throw New Exception(p.a(1344409510))
            End Try

        End Function

        ''' <summary>
        ''' Delegates the row mapping to a new data-layer object; on failure, it shows a message box
        ''' and returns Nothing.
        ''' </summary>
        Public Function GetEntityObject(ByVal row As DataRow) As CLS_ProjectInfo
            Try
                Dim dao As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.CLS_Project
                Return dao.GetEntityObject(row)
            Catch ex As Exception
                MessageBox.Show(String.Format(p.a(1344435161), ex.Message))
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the projects from the corporate Minetra database whose serial column matches
        ''' SerialKey, or Nothing when the query yields no table or no rows. The query is formatted
        ''' with the column name and the escaped key, so a key such as ab'c is sent as ab''c.
        ''' </summary>
        Public Function GetProjectsTable(ByVal SerialKey As String) As DataTable
            Try


                Dim sql As New Text.StringBuilder
                sql.AppendFormat(p.a(1344409475), p.a(1344409108), EscapeSqlText(SerialKey))


                Dim tblExe As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, LORVAVEX.EVRERA.[GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
                ' Nothing and an empty table are both reported as Nothing, so callers need only
                ' one check.
                Dim ArchivosExe As Boolean = If(tblExe IsNot Nothing, tblExe.Rows.Count > 0, False)

                If ArchivosExe Then

                    ' Making the id column the primary key lets callers use Rows.Find by id. The
                    ' key is skipped when that column is absent, and setting it throws if ids
                    ' repeat.
                    If tblExe.Columns.Contains(p.a(1344408982)) Then
                        tblExe.PrimaryKey = New DataColumn() {tblExe.Columns(p.a(1344408982))}
                    End If

                    Return tblExe
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                ' The error is wrapped with this method's message and not written to the console.
                Throw New Exception(String.Format(p.a(1344409456), ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Delegates the list query to a new data-layer object. Errors show a message box and
        ''' return Nothing, so Nothing is also what a failure produces.
        ''' </summary>
        Public Function GetProjects(ByVal Seriakey As String) As List(Of CLS_ProjectInfo)
            Try
                Dim dao As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.CLS_Project
                Return dao.GetProjects(Seriakey)
            Catch ex As Exception
                MessageBox.Show(String.Format(p.a(1344435161), ex.Message))
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' There is no Try block, so data-layer exceptions reach the caller, and the data layer's
        ''' result is returned as given.
        ''' </summary>
        Public Function UpdateVersion(ByVal ProjectId As Integer, ByVal Version As String) As Integer
            Dim rslt As Integer
            Dim dao As New LORVAVEX.MINETRA.CoreFoundation.CHK_NET.DataLayer.CLS_Project
            rslt = dao.UpdateVersion(ProjectId, Version)
            Return rslt
        End Function


        ''' <summary>
        ''' Writes the projects to an XML file. Seventeen fields are each encrypted with
        ''' CLS_Encryption and stored as string columns, and the table is then placed in a DataSet
        ''' and written with WriteXml. A Nothing or empty list writes nothing, so any earlier file
        ''' stays as it was, and the method still returns True.
        ''' </summary>
        Public Function SerializeProjects(ByVal Projects As List(Of CLS_ProjectInfo)) As Boolean

            Try

                If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                    ' DeserializeProjects reads back the column names created here, so the two
                    ' lists must change together.
                    Using tblProjects As New DataTable(p.a(1344409435))

                        tblProjects.Columns.Add(p.a(1344409429), GetType(String))
                        tblProjects.Columns.Add(p.a(1344409381), GetType(String))
                        tblProjects.Columns.Add(p.a(1344409354), GetType(String))
                        tblProjects.Columns.Add(p.a(1344409368), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407788), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407792), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407750), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407766), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407736), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407682), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407702), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407652), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407631), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407638), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407611), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407566), GetType(String))
                        tblProjects.Columns.Add(p.a(1344407568), GetType(String))

                        For Each Project As CLS_ProjectInfo In Projects

                            With Project

                                ' Id is converted to text before it is encrypted, and
                                ' DeserializeProjects turns it back with CInt.
                                Dim row As DataRow = tblProjects.NewRow

                                ' Only these seventeen fields are written. Minetra connection
                                ' values, version, creation date, client and Consecutivo come back
                                ' at their defaults after DeserializeProjects.
                                row(p.a(1344409429)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(CStr(.Id))
                                row(p.a(1344409381)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.ProjectKey)
                                row(p.a(1344409354)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.ConfigurationName)
                                row(p.a(1344409368)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.EbookDatabase)
                                row(p.a(1344407788)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.EbookPassword)
                                row(p.a(1344407792)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.EbookServer)
                                row(p.a(1344407750)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.EbookUser)
                                row(p.a(1344407766)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.WelraviaDatabase)
                                row(p.a(1344407736)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.WelraviaPassword)
                                row(p.a(1344407682)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.WelraviaServer)
                                row(p.a(1344407702)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.WelraviaUser)
                                row(p.a(1344407652)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.PasswordDatabase)
                                row(p.a(1344407631)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.PasswordPassword)
                                row(p.a(1344407638)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.PasswordServer)
                                row(p.a(1344407611)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.PasswordUser)
                                row(p.a(1344407566)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseObjectId)
                                row(p.a(1344407568)) = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Encrypt(.LicenseSerial)

                                tblProjects.Rows.Add(row)
                            End With
                        Next

                        Using dsProjects As New DataSet(p.a(1344408036))

                            dsProjects.Tables.Add(tblProjects)
                            ' WriteXml replaces any existing file at that path, so the file holds
                            ' only the list passed in this call. No schema is written, so on
                            ' reading, every column is inferred as text, which matches the string
                            ' columns here.
                            dsProjects.WriteXml(p.a(1344408055))

                        End Using

                    End Using
                End If
                Return True

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344408026), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function


        ''' <summary>
        ''' Reads the XML file written by SerializeProjects and decrypts each row into a
        ''' CLS_ProjectInfo. Returns Nothing when the file is absent or holds no table or rows; read
        ''' and decrypt failures are rethrown wrapped.
        ''' </summary>
        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)

            Dim msg As String
            Dim listProjects As List(Of CLS_ProjectInfo) = Nothing

            Try

                ' This is the same path that SerializeProjects passes to WriteXml.
                If File.Exists(p.a(1344408055)) Then

                    Using dsProjects As New DataSet(p.a(1344407987))

                        dsProjects.ReadXml(p.a(1344408055))

                        ' Only the first table in the file is read.
                        Dim Ok As Boolean = (dsProjects IsNot Nothing AndAlso dsProjects.Tables.Count > 0 AndAlso dsProjects.Tables(0).Rows.Count > 0)

                        If Ok Then
                            Dim Project As DataRow
                            Dim projectList As New List(Of CLS_ProjectInfo)
                            For Each Project In dsProjects.Tables(0).Rows
                                Dim ProjectItem As New CLS_ProjectInfo
                                With ProjectItem

                                    ' Id stays at its default when the column is DBNull. The other
                                    ' columns are not checked this way: DBNull.ToString gives an
                                    ' empty string, which is then passed to Decrypt.
                                    If Not IsDBNull(Project(p.a(1344409429))) Then
                                        .Id = CInt(LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(CStr(Project(p.a(1344409429)))))
                                    End If

                                    ' Trim removes surrounding whitespace from the stored text
                                    ' before it is decrypted.
                                    .ProjectKey = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344409381)).ToString.Trim)
                                    .ConfigurationName = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344409354)).ToString.Trim)
                                    .EbookDatabase = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344409368)).ToString.Trim)
                                    .EbookPassword = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407788)).ToString.Trim)
                                    .EbookServer = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407792)).ToString.Trim)
                                    .EbookUser = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407750)).ToString.Trim)
                                    .WelraviaDatabase = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407766)).ToString.Trim)
                                    .WelraviaPassword = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407736)).ToString.Trim)
                                    .WelraviaServer = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407682)).ToString.Trim)
                                    .WelraviaUser = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407702)).ToString.Trim)
                                    .PasswordDatabase = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407652)).ToString.Trim)
                                    .PasswordPassword = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407631)).ToString.Trim)
                                    .PasswordServer = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407638)).ToString.Trim)
                                    .PasswordUser = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407611)).ToString.Trim)
                                    .LicenseObjectId = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407566)).ToString.Trim)
                                    .LicenseSerial = LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption.Decrypt(Project(p.a(1344407568)).ToString.Trim)

                                    projectList.Add(ProjectItem)

                                End With
                            Next

                            listProjects = projectList

                            ' Returning from inside the Using still disposes the dataset.
                            Return listProjects

                        End If
                    End Using

                End If

            Catch ex As Exception
                msg = String.Format(p.a(1344407966), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            ' Reached only when the file is missing or has no rows, and listProjects is still
            ' Nothing at that point.
            Return listProjects

        End Function

        ''' <summary>
        ''' Looks up one project in the XML file by Id and returns the first match, or Nothing when
        ''' there is none or the file is missing or empty. Errors from DeserializeProjects propagate
        ''' as raised.
        ''' </summary>
        Public Function GetProjectFromSys(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Dim Project As CLS_ProjectInfo = Nothing
            Dim Projects As List(Of CLS_ProjectInfo) = DeserializeProjects()
            If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                For Each proj As CLS_ProjectInfo In Projects
                    ' Example: with stored Ids 3, 7 and 7, asking for 7 returns the first of the
                    ' two rows with that Id.
                    If proj.Id = ProjectId Then
                        Project = proj
                        Exit For
                    End If
                Next
            End If
            Return Project
        End Function
#Region " BackupProject "

        ''' <summary>
        ''' Tests a connection to each of the three databases, using one shared server and login, in
        ''' the order eBook, Pass, Welravia. The first database that cannot be reached throws its
        ''' own message, which the Catch wraps again, so the method returns True or throws and never
        ''' returns False.
        ''' </summary>
        Public Function BackupCanBeDone(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal WelraviaDatabase As String) As Boolean
            Try
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Server, User, Password, EbookDatabase) Then
                    Throw New Exception(p.a(1344407878))
                End If
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Server, User, Password, PasswordDatabase) Then
                    Throw New Exception(p.a(1344407811))
                End If
                If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Server, User, Password, WelraviaDatabase) Then
                    Throw New Exception(p.a(1344408256))
                End If

                Return True
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344408195), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Passes the connection details to CLS_SQL and returns its answer unchanged.
        ''' </summary>
        Public Function DatabaseServerIsThisComputer(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
            Dim rslt As Boolean
            rslt = LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer.CLS_SQL.MachineIsDatabaseServer(Server, User, Password, Database)
            Return rslt
        End Function

        ''' <summary>
        ''' Backs up the three databases named in the config. A Nothing config raises a message that
        ''' this method's own Catch then wraps, and errors from the string overload arrive here
        ''' wrapped twice.
        ''' </summary>
        Public Function BackupProject(ByVal CONFIG As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99) As Boolean

            Try

                If CONFIG IsNot Nothing Then

                    With CONFIG
                        ' All three databases are backed up using the eBook server and
                        ' credentials; the Pass and Welravia servers and users in the config are
                        ' not used.
                        Return BackupProject(.Server, .Username, .Password, .DbSystem, .DbPass, .DbWelravia)
                    End With

                Else
                    Throw New Exception(p.a(1344408186))
                End If

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344408127), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Checks that all three databases are reachable, reads the backup folder from the Welravia
        ''' database configuration, writes one backup per database and then logs the three file
        ''' names. An empty backup folder throws before any backup is made.
        ''' </summary>
        Public Function BackupProject(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal eBookDatabase As String, ByVal PassDatabase As String, ByVal WelraviaDatabase As String) As Boolean
            Try

                ' BackupCanBeDone either returns True or throws, so the body runs whenever no
                ' exception is raised.
                If BackupCanBeDone(Server, User, Password, eBookDatabase, PassDatabase, WelraviaDatabase) Then

                    Dim clientConfig As New LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_ClientConfiguration

                    With clientConfig

                        ' The backup directory comes from the configuration stored in the Welravia
                        ' database.
                        .ConnectionString = LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, Password, WelraviaDatabase)

                    End With

                    ' GetConfig relies on the ConnectionString set just above to reach the
                    ' Welravia database.
                    Dim CONFIG As LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo = clientConfig.GetConfig()

                    Dim BackupPath As String
                    BackupPath = CONFIG.BackupDirectory

                    If Not String.IsNullOrEmpty(BackupPath) Then
                        ' Creates the folder, including any missing parent folders, when it does
                        ' not exist yet.
                        If Not IO.Directory.Exists(BackupPath) Then
                            IO.Directory.CreateDirectory(BackupPath)
                        End If


                        ' The three file names use one format and one date pattern and differ only
                        ' by database name.
                        Dim eBookBackupFile As String = String.Format(p.a(1344408080), eBookDatabase, Format(Now, p.a(1344408545)))
                        Dim passBackupFile As String = String.Format(p.a(1344408080), PassDatabase, Format(Now, p.a(1344408545)))
                        Dim welraviaBackupFile As String = String.Format(p.a(1344408080), WelraviaDatabase, Format(Now, p.a(1344408545)))

                        ' mod_path_ is applied to BackupPath before it is combined with each file
                        ' name.
                        Dim eBookBackupFolder As String = String.Format(p.a(1344408522), LORVAVEX.EVRERA.Funciones.mod_path_(BackupPath), eBookBackupFile)
                        Dim passBackupFolder As String = String.Format(p.a(1344408522), LORVAVEX.EVRERA.Funciones.mod_path_(BackupPath), passBackupFile)
                        Dim welraviaBackupFolder As String = String.Format(p.a(1344408522), LORVAVEX.EVRERA.Funciones.mod_path_(BackupPath), welraviaBackupFile)

                        ' Backups run in the order eBook, Pass, Welravia. A failure stops the
                        ' remaining ones, and files already written stay on disk.
                        LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.BackupDatabase(eBookBackupFolder, Server, User, Password, eBookDatabase)
                        LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.BackupDatabase(passBackupFolder, Server, User, Password, PassDatabase)
                        LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.BackupDatabase(welraviaBackupFolder, Server, User, Password, WelraviaDatabase)

                        'Se crea el objeto hasta que ya se tienen todos los datos de la bitacora

                        If LORVAVEX.EVRERA.[GLOBAL].gUsuario Is Nothing Then
                            ' When no user is set, one is loaded by fixed initials and stored in
                            ' the global gUsuario, so later code in the process sees that user
                            ' too; the log entry needs its ID.
                            LORVAVEX.EVRERA.[GLOBAL].gUsuario = LORVAVEX.EVRERA.Classes.CLS_USUARIO.GetUsuaurioByIniciales_(p.a(1344408519))
                        End If

                        ' The log entry records the three file names, not their full paths, and is
                        ' written only after all three backups succeed.
                        Dim Bitacora As New LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_Bitacora()

                        Bitacora.PushBitacora( _
                            LORVAVEX.EVRERA.[GLOBAL].gUsuario.ID, _
                            LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_BitacoraInfo.eType.Backup, _
                            String.Format(p.a(1344408530), eBookBackupFile, passBackupFile, welraviaBackupFile))


                        Return True
                    Else
                        ' An empty BackupDirectory in the Welravia configuration ends here, before
                        ' any backup file is written.
                        Throw New Exception(p.a(1344408509))
                    End If


                End If
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344408388), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

#End Region

#Region " RestoreProject "

        Public Function RestoreCanBeDone(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal WelraviaDatabase As String) As Boolean
            Try
                Return True
            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344408330), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Passes nombreBase, archivoBAK and directRestauro to RestoreDatabase together with the
        ''' contents table of the backup file. Errors already wrapped by InfoBackUpToRestore are
        ''' wrapped a second time here.
        ''' </summary>
        Public Function RestoreBDD_SQL(ByVal nombreBase As String, ByVal archivoBAK As String, ByVal directRestauro As String) As Boolean

            Try
                ' The backup file's contents are read first. No restore runs (False) when that table is
                ' Nothing or empty; otherwise the table is passed on to the restore call, whose answer is returned.
                Dim tabla As DataTable = Me.InfoBackUpToRestore(archivoBAK)
                Dim exist As Boolean = If(tabla IsNot Nothing, tabla.Rows.Count > 0, False)
                If exist Then
                    Return LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.RestoreDatabase(nombreBase, archivoBAK, directRestauro, tabla)
                End If
                Return False

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344406758), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Reads the contents table of a backup file through SQLFunctions and wraps any failure
        ''' with this method's message; RestoreBDD_SQL uses the result to decide whether to restore.
        ''' </summary>
        Public Function InfoBackUpToRestore(ByVal archivoBAK As String) As DataTable

            Try
                Return LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLFunctions.InfoBackUpToRestore(archivoBAK)

            Catch ex As Exception
                Dim msg As String = String.Format(p.a(1344406741), ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

        End Function

#End Region

    End Class

End Namespace
