' Wraps two SOAP license services behind one class. Each public method reads ActiveService,
' creates a fresh client for the matching service, and attaches the shared credential header and
' the optional Proxy. It then makes one remote call and maps any returned service type onto the
' program's own entity types. ActiveService starts at Ninguno, so callers need to run
' LicenseServiceActive, or set the property, before anything else; until then almost every method
' skips both branches and returns its type's default. Most methods echo failures to the console
' and rethrow a new Exception, while the satellite and training methods without a Try let service
' exceptions through unchanged.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ClientInfo
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObject
Imports LORVAVEX.EVRERA.BusinessLayer.CLS_Encryption
Imports LORVAVEX.EVRERA.DataAccess

Namespace Chk_Net.BusinessLayer
    ''' <summary>
    ''' Clase para activar el consumo de WebServices
    ''' </summary>
    Public Class CLS_LicenseServiceProxy

        ''' <summary>
        ''' Picks which of the two generated service clients every method uses. Ninguno is 0, the
        ''' default of an unset enum property, and with it every Select in this class matches no
        ''' service branch, so no request is ever sent.
        ''' </summary>
        Public Enum eActiveService
            Ninguno = 0
            Minetra_Com_Mx = 1
            Minetra_Mx = 2
        End Enum

        ''' <summary>
        ''' Set by LicenseServiceActive after a successful probe, or assigned directly by the
        ''' caller. It is read once at the start of each method, so changing it between calls
        ''' switches endpoints with no other state to reset.
        ''' </summary>
        Public Property ActiveService() As eActiveService
        ''' <summary>
        ''' Class-level Dim makes these private fields, initialised when the instance is created, so
        ''' Encrypt runs twice per new proxy. The encrypted strings, not the plain text, are what
        ''' every AuthSoapHd header below carries.
        ''' </summary>
        Dim UserName As String = Encrypt("YOUR_SERVICE_USER")
        Dim Password As String = Encrypt("YOUR_SERVICE_PASSWORD")

        ''' <summary>
        ''' Optional HTTP proxy copied onto each client just before its call; when it is Nothing the
        ''' client's Proxy property is simply not assigned.
        ''' </summary>
        Public Property Proxy As Net.WebProxy
        ''' <summary>
        ''' Método prueba para devolver un saludo
        ''' </summary>
        Public Function HelloWorld() As String
            ' Tries the first service and returns whatever it answers, even an empty string; only
            ' an exception moves on to the second service. If both throw, String.Empty comes back.
            ' Unlike LicenseServiceActive, this method never changes ActiveService.
            Dim Result As String = String.Empty

            Try
                Using Service As New MinetraLicenseService.Service
                    ' The credential header is rebuilt on every call because each client lives
                    ' only inside its Using block and is disposed afterwards.
                    Service.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                    If Proxy IsNot Nothing Then Service.Proxy = Proxy
                    Result = Service.HelloWorld()
                    ' Returning from inside Using still disposes the client before control leaves
                    ' the method.
                    Return Result
                End Using
            Catch
            End Try
            Try
                ' Reached only when the first attempt threw. Errors here are swallowed too, so
                ' Result keeps String.Empty and the caller sees no exception.
                Using Service As New MinetraMxLicenseService.Service
                    Service.AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                    If Proxy IsNot Nothing Then Service.Proxy = Proxy
                    Result = Service.HelloWorld()
                End Using
            Catch
            End Try
            Return Result
        End Function


        ''' <summary>
        ''' Declared with no As clause, so the return type is Object and whatever the service
        ''' returns is handed back without conversion. With ActiveService at Ninguno no request is
        ''' made and Nothing is returned.
        ''' </summary>
        Public Function GetLicenseOwner(LicenseId As Integer)
            Dim Result As Object = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        ' Every method in this class follows this shape. It opens a new client,
                        ' sets the header, and applies the proxy when one is present. It makes
                        ' exactly one remote call and disposes the client, so no connection state
                        ' is shared between calls.
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .GetLicenseOwner(LicenseId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .GetLicenseOwner(LicenseId)
                            End With
                        End Using

                End Select

            Catch ex As Exception
                ' Formats ex.Message into a format string assembled from character codes; most
                ' methods below repeat this pattern. The text is written to the console, and the
                ' new Exception carries only that text, so the original exception type, inner
                ' exception and stack trace are not attached.
                Dim Message As String = String.Format(Chr(101)&Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)

            End Try
            Return Result
        End Function


        ''' <summary>
        ''' Converts the program's project entity into the active service's own project type and
        ''' forwards it to CreateProject(Object), which makes the request. Result stays 0 when
        ''' ActiveService is Ninguno, since Case Else assigns nothing.
        ''' </summary>
        Public Function CreateProject(ProjectInfo As CLS_ProjectInfo) As Integer
            Dim Result As Integer
            Try
                ' Thrown inside the Try, so a Nothing argument reaches the caller through the
                ' Catch below with its text reformatted rather than as this exception directly.
                If ProjectInfo Is Nothing Then Throw New Exception(Chr(78)&Chr(117)&Chr(108)&Chr(97))
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        ' Several names differ between the local type and the service type:
                        ' IdSerial becomes LicenseId, Exe_Version becomes ProductVersion,
                        ' ProjectKey becomes ProjectCode and LicenseSerial becomes SerialKey.
                        ' WelraviaDatabsase is spelled the way the service type spells it.
                        ' CreationDate and the Library fields are not sent.
                        Dim Project As New MinetraLicenseService.CLS_ProjectInfo With {
                                .ClientId = ProjectInfo.ClientId,
                                .Comment = ProjectInfo.Comment,
                                .ConfigurationName = ProjectInfo.ConfigurationName,
                                .EbookDatabase = ProjectInfo.EbookDatabase,
                                .EbookPassword = ProjectInfo.EbookPassword,
                                .EbookServer = ProjectInfo.EbookServer,
                                .EbookUser = ProjectInfo.EbookUser,
                                .WelraviaDatabsase = ProjectInfo.WelraviaDatabase,
                                .WelraviaPassword = ProjectInfo.WelraviaPassword,
                                .WelraviaServer = ProjectInfo.WelraviaServer,
                                .WelraviaUser = ProjectInfo.WelraviaUser,
                                .Id = ProjectInfo.Id,
                                .LicenseId = ProjectInfo.IdSerial,
                                .LicenseObjectId = ProjectInfo.LicenseObjectId,
                                .PasswordDatabase = ProjectInfo.PasswordDatabase,
                                .PasswordPassword = ProjectInfo.PasswordPassword,
                                .PasswordServer = ProjectInfo.PasswordServer,
                                .PasswordUser = ProjectInfo.PasswordUser,
                                .ProductVersion = ProjectInfo.Exe_Version,
                                .ProjectCode = ProjectInfo.ProjectKey,
                                .SerialKey = ProjectInfo.LicenseSerial
                            }
                        ' Project's static type is the service class, not the local
                        ' CLS_ProjectInfo, so overload resolution picks CreateProject(Object).
                        ' That method's own Catch wraps any failure once, and this method's Catch
                        ' wraps the resulting message a second time.
                        Result = CreateProject(Project)
                    Case eActiveService.Minetra_Mx
                        ' Same field mapping as the first branch, built on the second service's
                        ' generated type so that the matching client will accept it.
                        Dim Project As New MinetraMxLicenseService.CLS_ProjectInfo With {
                                .ClientId = ProjectInfo.ClientId,
                                .Comment = ProjectInfo.Comment,
                                .ConfigurationName = ProjectInfo.ConfigurationName,
                                .EbookDatabase = ProjectInfo.EbookDatabase,
                                .EbookPassword = ProjectInfo.EbookPassword,
                                .EbookServer = ProjectInfo.EbookServer,
                                .EbookUser = ProjectInfo.EbookUser,
                                .WelraviaDatabsase = ProjectInfo.WelraviaDatabase,
                                .WelraviaPassword = ProjectInfo.WelraviaPassword,
                                .WelraviaServer = ProjectInfo.WelraviaServer,
                                .WelraviaUser = ProjectInfo.WelraviaUser,
                                .Id = ProjectInfo.Id,
                                .LicenseId = ProjectInfo.IdSerial,
                                .LicenseObjectId = ProjectInfo.LicenseObjectId,
                                .PasswordDatabase = ProjectInfo.PasswordDatabase,
                                .PasswordPassword = ProjectInfo.PasswordPassword,
                                .PasswordServer = ProjectInfo.PasswordServer,
                                .PasswordUser = ProjectInfo.PasswordUser,
                                .ProductVersion = ProjectInfo.Exe_Version,
                                .ProjectCode = ProjectInfo.ProjectKey,
                                .SerialKey = ProjectInfo.LicenseSerial
                            }
                        ' Resolves to CreateProject(Object) for the same reason as the first
                        ' branch, with the same double wrapping of any error message.
                        Result = CreateProject(Project)
                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101)&Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Takes Object so one method can forward either service's project type. The value is
        ''' converted to the generated client's parameter type only at run time. It must therefore
        ''' be an instance of the type belonging to the active service, otherwise the conversion
        ''' throws and the Catch reports it. Returns the service's new Integer, or 0 when no service
        ''' is active.
        ''' </summary>
        Public Function CreateProject(ProjectInfo As Object) As Integer
            Dim Result As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                ' Project objects built for the other service fail here at run
                                ' time, not at compile time, because the parameter is Object.
                                Result = .CreateProject(ProjectInfo)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .CreateProject(ProjectInfo)
                            End With
                        End Using
                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101)&Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Sends a new product version for one project id and returns the service's Boolean. False
        ''' also comes back when no service is active, because Result is never assigned in that
        ''' case.
        ''' </summary>
        Public Function UpdateProjectVersion(ProjectId As Integer, ProductVersion As String) As Boolean
            Dim Result As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .UpdateProjectVersion(ProjectId, ProductVersion)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .UpdateProjectVersion(ProjectId, ProductVersion)
                            End With
                        End Using
                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101)&Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Returns Nothing, not an empty list, when the service finds no projects or no service is
        ''' active, so callers must check for Nothing before iterating. Each returned item is
        ''' converted through GetProject(Object).
        ''' </summary>
        Public Function GetProjects(SerialKey As String) As List(Of CLS_ProjectInfo)
            Dim Result As List(Of CLS_ProjectInfo) = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                ' ToList copies the returned array into a List. A Nothing array
                                ' would make ToList throw ArgumentNullException, which the Catch
                                ' below rewraps like any service failure.
                                Dim Projects = .GetProjects(SerialKey).ToList
                                If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                                    Dim Temp As New List(Of CLS_ProjectInfo)
                                    For Each Project In Projects
                                        ' Project has the generated service type, so this binds to
                                        ' GetProject(Object) and not to the Integer or String
                                        ' overloads that call the service.
                                        Temp.Add(GetProject(Project))
                                    Next
                                    ' Result is only assigned when at least one project came back.
                                    ' For example, a serial with zero projects leaves Result as
                                    ' Nothing.
                                    Result = Temp
                                End If
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                ' Same conversion as the first branch, applied to the second
                                ' service's array.
                                Dim Projects = .GetProjects(SerialKey).ToList
                                If Projects IsNot Nothing AndAlso Projects.Count > 0 Then
                                    Dim Temp As New List(Of CLS_ProjectInfo)
                                    For Each Project In Projects
                                        Temp.Add(GetProject(Project))
                                    Next
                                    Result = Temp
                                End If
                            End With
                        End Using
                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Copies a service project onto the local entity through late binding. The same code
        ''' therefore serves both generated types, provided each exposes these member names. A
        ''' missing member fails at run time with MissingMemberException. Nothing in gives Nothing
        ''' out. Unlike the outgoing mapping in CreateProject, this direction also reads
        ''' CreationDate and the three Library fields.
        ''' </summary>
        Public Function GetProject(sProject As Object) As CLS_ProjectInfo
            Dim Result As CLS_ProjectInfo = Nothing
            If sProject IsNot Nothing Then
                Result = New CLS_ProjectInfo
                Result.ClientId = sProject.ClientId
                Result.Comment = sProject.Comment
                Result.ConfigurationName = sProject.ConfigurationName
                Result.CreationDate = sProject.CreationDate
                Result.EbookDatabase = sProject.EbookDatabase
                Result.EbookPassword = sProject.EbookPassword
                Result.EbookServer = sProject.EbookServer
                Result.EbookUser = sProject.EbookUser
                ' The service-side member keeps the spelling WelraviaDatabsase. Names are resolved
                ' at run time here, so changing the spelling on this line alone would fail when
                ' the line runs, not at build time.
                Result.WelraviaDatabase = sProject.WelraviaDatabsase
                Result.WelraviaPassword = sProject.WelraviaPassword
                Result.WelraviaServer = sProject.WelraviaServer
                Result.WelraviaUser = sProject.WelraviaUser
                ' These four renames mirror the ones applied when sending. A project read here and
                ' passed back through CreateProject keeps the same version, license id, serial and
                ' project code.
                Result.Exe_Version = sProject.ProductVersion
                Result.Id = sProject.Id
                Result.IdSerial = sProject.LicenseId
                Result.LibraryCategory = sProject.LibraryCategory
                Result.LibraryName = sProject.LibraryName
                Result.LibraryPrice = sProject.LibraryPrice
                Result.LicenseObjectId = sProject.LicenseObjectId
                Result.LicenseSerial = sProject.SerialKey
                Result.PasswordDatabase = sProject.PasswordDatabase
                Result.PasswordPassword = sProject.PasswordPassword
                Result.PasswordServer = sProject.PasswordServer
                Result.PasswordUser = sProject.PasswordUser
                Result.ProjectKey = sProject.ProjectCode
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Late-bound counterpart of GetProject(Object) for licenses. It is called only by
        ''' GetLicense(String), to map whichever service's license type came back. Returns Nothing
        ''' for Nothing.
        ''' </summary>
        Private Function GetLicense(s As Object) As CLS_LicenseInfo
            Dim Result As CLS_LicenseInfo = Nothing
            If s IsNot Nothing Then
                Result = New CLS_LicenseInfo
                Result.ClientId = s.ClientId
                Result.Comment = s.Comment
                Result.CreationDate = s.CreationDate
                Result.Email = s.Email
                Result.ExpirationDate = s.ExpirationDate
                Result.Id = s.Id
                ' Initial is filled from the service's HasNeverBeenUsed flag, the one field in
                ' this mapping whose name differs between the two types.
                Result.Initial = s.HasNeverBeenUsed
                Result.IsLibrary = s.IsLibrary
                Result.IsMaster = s.IsMaster
                Result.LibraryName = s.LibraryName
                Result.LicenseKey = s.LicenseKey
                Result.LicenseType = s.LicenseType
                Result.MaximumProjects = s.MaximumProjects
                Result.MaximumUsers = s.MaximumUsers
                Result.SecretAnswer = s.SecretAnswer
                Result.SecretQuestion = s.SecretQuestion
                Result.SecurityCode = s.SecurityCode
                Result.SerialKey = s.SerialKey
                Result.Status = s.Status
                Result.VerificationDate = s.VerificationDate
                Result.ClientType = s.ClientType
            End If
            Return Result

        End Function

        ''' <summary>
        ''' Obtiene la información del cliente que usa una serial
        ''' </summary>
        ''' <param name="SerialKey">Serial del cliente</param>
        ''' <returns>Información de la serial</returns>
        Public Function GetLicense(SerialKey As String) As CLS_LicenseInfo
            ' Result stays Nothing when no service is active, or when the service answers Nothing,
            ' because the private overload passes Nothing straight through.
            Dim Result As CLS_LicenseInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                ' The service's answer is handed to the private
                                ' GetLicense(Object), which copies it field by field onto the
                                ' local CLS_LicenseInfo.
                                Result = GetLicense(.GetLicense(SerialKey))
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = GetLicense(.GetLicense(SerialKey))
                            End With
                        End Using
                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' (SERVICIO) Valida que una licencia pueda crear un nuevo proyecto.
        ''' </summary>
        ''' <param name="SerialKey">Llave de seguridad</param>
        ''' <returns>Falso cuando alcanzó el limite, Verdadero en caso contrario</returns>
        ''' <remarks>Requiere servicios de Internet.</remarks>
        Public Function CanCreateNewProject(SerialKey As String) As Boolean
            ' Returns the service's verdict on the project limit for this serial. False also comes
            ' back when no service is active, because Result is never assigned in that case.
            Dim Result As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .CanCreateNewProject(SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .CanCreateNewProject(SerialKey)
                            End With
                        End Using
                    Case Else

                End Select
            Catch ex As Exception
                ' Unlike most methods, this one uses a fixed Spanish message with ex.Message
                ' appended, so its errors read differently in the console and to the caller.
                Dim Message As String = String.Format("Fallo al validar si la licencia posee licencia suficiente para crear mas proyectos. {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Verifica y retorna la fecha de la expiración de una liquencia        
        ''' </summary>
        ''' <param name="SerialKey">Serial del cliente</param>
        ''' <returns>Fecha sin validez: Expirada</returns>
        Public Function VerifyLicenseExpiration(SerialKey As String) As String
            ' The service answers with a string. ValidateLicense treats any non-empty answer as
            ' the reason the license is invalid and an empty or Nothing answer as valid. Nothing
            ' is returned when no service is active, which ValidateLicense then reads as valid.
            Dim Result As String = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .VerifyLicenseExpiration(SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .VerifyLicenseExpiration(SerialKey)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Obtiene cual es el servicio activo        
        ''' </summary>        
        Public Function LicenseServiceActive() As eActiveService

            'Nueva versión del servicio MX y Net
            Try
                ' Probes the first service. A non-empty greeting both records this service in
                ' ActiveService and returns it. An exception or an empty greeting moves on to the
                ' second service.
                Using WS As New MinetraLicenseService.Service
                    WS.AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                    If Proxy IsNot Nothing Then WS.Proxy = Proxy
                    Dim Saludo As String = WS.HelloWorld()
                    If Not String.IsNullOrEmpty(Saludo) Then
                        ActiveService = eActiveService.Minetra_Com_Mx
                        Return ActiveService
                    End If
                End Using
            Catch
            End Try

            'Servicio Vigente MX
            Try
                ' Fallback probe with the same rule. If neither service answers with text, the
                ' function ends without a Return and yields the enum default, Ninguno, while the
                ' ActiveService property keeps whatever value it had before the call.
                Using WS As New MinetraMxLicenseService.Service
                    WS.AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                    If Proxy IsNot Nothing Then WS.Proxy = Proxy
                    Dim Saludo As String = WS.HelloWorld()
                    If Not String.IsNullOrEmpty(Saludo) Then
                        ActiveService = eActiveService.Minetra_Mx
                        Return ActiveService
                    End If
                End Using
            Catch
            End Try
        End Function

        ''' <summary>
        ''' Método para actualizar los datos generales
        ''' </summary>
        Public Function SaveSecurityInfo(LicenseId As Integer, SecurityCode As String, Email As String, SecretQuestion As String, SecretAnswer As String) As Boolean
            ' Validates before contacting either service. The checks throw inside the Try, so
            ' their Spanish messages reach the caller wrapped in the same reformatted Exception as
            ' service failures.
            Dim Result As Boolean
            Try
                ' LicenseId must be at least 1; for example, 0 or -5 fail here before any client
                ' is created.
                If LicenseId <= 0 Then Throw New Exception("No se ha proporcionado un identificador de licencia válido.")
                If String.IsNullOrEmpty(SecurityCode) Then Throw New Exception("No se ha proporcionado el código de verificación")
                If String.IsNullOrEmpty(Email) Then Throw New Exception("No se ha proporcionado el email de verificación.")
                ' SecretQuestion and SecretAnswer are sent without any check, so empty or Nothing
                ' values pass through to the service.
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .SaveSecurityInfo(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .SaveSecurityInfo(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Passes only the license id to the service and returns its Boolean. There are no argument
        ''' checks here, unlike SaveSecurityInfo, and the result is False when no service is active.
        ''' </summary>
        Public Function RecoverSecurityCode(LicenseId As Integer) As Boolean
            Dim Result As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .RecoverSecurityCode(LicenseId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .RecoverSecurityCode(LicenseId)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Builds connection details for a database from the service's answer. Server, UserName and
        ''' Password are passed through Decrypt before use. The database type is fixed to SQL, and
        ''' the program and section names are fixed strings built from character codes. Nothing is
        ''' returned when no service is active.
        ''' </summary>
        Public Function GetMinetraConnectionInfo() As CLS_DatabaseConnectionInfo
            Dim Result As CLS_DatabaseConnectionInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Dim Info = .GetMinetraConnectionInfo()
                                ' Info is read without a null check, so a Nothing answer raises
                                ' NullReferenceException, which the Catch rewraps. Decrypt
                                ' failures are reported the same way.
                                Result = New CLS_DatabaseConnectionInfo With {.Server = Decrypt(Info.Server), .UserName = Decrypt(Info.UserName), .Password = Decrypt(Info.Password), .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQL, .ProgramName = Chr(69) & Chr(67) & Chr(78) & Chr(79) & Chr(83) & Chr(79) & Chr(70) & Chr(84), .ProgramSectionName = Chr(67) & Chr(111) & Chr(110) & Chr(115) & Chr(111) & Chr(102) & Chr(116)}
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Dim Info = .GetMinetraConnectionInfo()
                                ' Identical construction for the second service, so both endpoints
                                ' yield the same fixed type and names.
                                Result = New CLS_DatabaseConnectionInfo With {.Server = Decrypt(Info.Server), .UserName = Decrypt(Info.UserName), .Password = Decrypt(Info.Password), .DatabaseType = CLS_DatabaseConnectionInfo.eDatabaseType.SQL, .ProgramName = Chr(69) & Chr(67) & Chr(78) & Chr(79) & Chr(83) & Chr(79) & Chr(70) & Chr(84), .ProgramSectionName = Chr(67) & Chr(111) & Chr(110) & Chr(115) & Chr(111) & Chr(102) & Chr(116)}
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Obtiene el numero de servidores de Bases de Datos usados por el sistema
        ''' </summary>
        ''' <param name="ProjectId">Identificador del proyecto</param>
        Public Function GetProjectDatabaseUse(ProjectId As Integer) As Integer
            ' Calls the service operation named GetDatabaseUse. The count it returns decides, in
            ' DeleteProject(CLS_ProjectInfo), whether the project's databases are dropped. Returns
            ' 0 when no service is active.
            Dim Result As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .GetDatabaseUse(ProjectId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .GetDatabaseUse(ProjectId)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format("Fallo al obtener el numero de servidores de Bases de Datos usados por un proyecto. {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Removes the project record on the service side only. DeleteProject(CLS_ProjectInfo)
        ''' calls this after deciding whether to drop the project's databases.
        ''' </summary>
        Public Function DeleteProject(ProjectId As Integer) As Boolean
            Dim Result As Boolean
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .DeleteProject(ProjectId)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .DeleteProject(ProjectId)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' The only method that sets Timeout on the client, and it does so on both branches before
        ''' the request. The answer goes through GetProject(Object), so a Nothing from the service
        ''' becomes Nothing here.
        ''' </summary>
        Public Function GetProject(ProjectId As Integer) As CLS_ProjectInfo
            Dim Result As CLS_ProjectInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                .Timeout = 300
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = GetProject(.GetProject(ProjectId))
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                .Timeout = 300
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = GetProject(.GetProject(ProjectId))
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                ' Uses a different character-code format string from the rest of the class, so
                ' errors from this lookup carry a different prefix in the console and in the
                ' thrown message.
                Dim Message As String =String.Format(Chr(69)&Chr(82)&Chr(82)&Chr(79)&Chr(82)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Busca y obtiene un proyecto
        ''' </summary>
        ''' <param name="SerialKey">Serial de la licencia</param>
        ''' <param name="ProjectCode">Código de identificación de proyecto</param>
        Public Function GetProject(SerialKey As String, ProjectCode As String) As CLS_ProjectInfo
            ' Looks a project up by license serial and project code through the service operation
            ' GetProjectByCode, then maps it with GetProject(Object). Returns Nothing when not
            ' found or when no service is active.
            Dim Result As CLS_ProjectInfo = Nothing
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = GetProject(.GetProjectByCode(SerialKey, ProjectCode))
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = GetProject(.GetProjectByCode(SerialKey, ProjectCode))
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Valida un licencia
        ''' </summary>
        ''' <param name="LicenseInfo">Clave serial</param>
        Public Function ValidateLicense(LicenseInfo As CLS_LicenseInfo) As Boolean
            ' Never returns False: it either returns True or throws. A Bloqueada status fails
            ' without contacting any service. Otherwise the expiration check runs against
            ' ActiveService, so with no active service the answer is Nothing and the license
            ' passes.
            Dim Result As Boolean
            If LicenseInfo IsNot Nothing Then
                If LicenseInfo.Status = eStatus.Bloqueada Then Throw New Exception("LICENCIA BLOQUEADA")
                ' Example: if the service answers an empty string, Result becomes True. If it
                ' answers any text, that text becomes the exception message unchanged, with no
                ' reformatting, because this method has no Catch.
                Dim Message As String = VerifyLicenseExpiration(LicenseInfo.SerialKey)
                If Not String.IsNullOrEmpty(Message) Then Throw New Exception(Message)
                Result = True
            Else
                'siempre que se lea la serial debe llegar diferente de nothing
                Throw New Exception("NO HAY LICENCIA")
            End If
            Return Result
        End Function


        ''' <summary>
        ''' Borra el proyecto
        ''' </summary>
        ''' <param name="ProjectInfo">Objeto proyecto</param>
        ''' <returns>Devuelve verdadero cuando es borrado</returns>
        Public Function DeleteProject(ProjectInfo As CLS_ProjectInfo) As Boolean
            ' Returns False without doing anything when ProjectInfo is Nothing or its Id is 0 or
            ' less. Otherwise it may drop up to three databases, then removes the project record
            ' through DeleteProject(Integer).
            Dim Result As Boolean
            Try
                If ProjectInfo IsNot Nothing AndAlso ProjectInfo.Id > 0 Then
                    Dim Password As String = ProjectInfo.PasswordDatabase
                    Dim Welravia As String = ProjectInfo.WelraviaDatabase
                    Dim Ebook As String = ProjectInfo.EbookDatabase
                    Dim RecordCount As Integer

                    '2. Eliminando servidores
                    Try
                        ' A failed count is swallowed, and RecordCount keeps its default 0, which
                        ' the check below treats exactly like a reported count of zero.
                        RecordCount = GetProjectDatabaseUse(ProjectInfo.Id)
                    Catch
                    End Try
                    ' Databases are dropped only when the reported use is 0 or below. For example,
                    ' a count of 2 skips all three drops, and the project record is still deleted.
                    ' Each drop has its own Try, so one failing drop does not stop the others.
                    If RecordCount <= 0 Then
                        Try
                            ' Each drop uses the server, user, password and database name stored
                            ' on the project itself for that database.
                            SqlHelper.DropDatabase(ProjectInfo.PasswordServer, ProjectInfo.PasswordUser, ProjectInfo.PasswordPassword, ProjectInfo.PasswordDatabase)
                        Catch
                        End Try
                        Try
                            SqlHelper.DropDatabase(ProjectInfo.WelraviaServer, ProjectInfo.WelraviaUser, ProjectInfo.WelraviaPassword, ProjectInfo.WelraviaDatabase)
                        Catch
                        End Try
                        Try
                            SqlHelper.DropDatabase(ProjectInfo.EbookServer, ProjectInfo.EbookUser, ProjectInfo.EbookPassword, ProjectInfo.EbookDatabase)
                        Catch
                        End Try
                    End If

                    '3. Borrar la licencia del proyecto
                    DeleteProject(ProjectInfo.Id)
                    ' Reached only if DeleteProject(Integer) did not throw. Its failures are
                    ' already wrapped once there and are wrapped again by this method's Catch.
                    Result = True
                Else
                    Result = False
                End If


            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Método para registrar los sistemas satélites de Minetra
        ''' </summary>
        Public Function RegisterSatellite(ProjectId As Decimal, ProgramName As String) As Long
            ' No Try here, so service exceptions reach the caller unchanged. With no active
            ' service, the function falls off the end and returns the Long default, 0.
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Return .RegisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Return .RegisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using

                Case Else

            End Select
        End Function

        ''' <summary>
        ''' Same shape as RegisterSatellite, but the explicit False below covers the case where no
        ''' service is active.
        ''' </summary>
        Public Function UnregisterSatellite(ProjectId As Decimal, ProgramName As String) As Boolean
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Return .UnregisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Return .UnregisterSatellite(ProjectId, ProgramName)
                        End With
                    End Using

                Case Else

            End Select
            Return False
        End Function

        ''' <summary>
        ''' Valida si una serial existe
        ''' </summary>
        ''' <param name="ProgramCode">Programa de clave serial</param>
        ''' <param name="SerialKey">Serial buscada</param>
        ''' <returns>Clave de serial válida</returns>
        Public Function GetSatelliteSerialKey(ProgramCode As String, SerialKey As String) As CLS_SatelliteSerialKeyInfo
            ' Maps a single satellite serial record. SaleCode and SaleQuantity are not copied
            ' here, although GetProjectSerialKey copies them. The service result is used without a
            ' null check and there is no Try, so any failure propagates as thrown.
            Dim Result As CLS_SatelliteSerialKeyInfo = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim Temp As MinetraLicenseService.CLS_SatelliteSerialKeyInfo = .GetSatelliteSerialKey(ProgramCode, SerialKey)
                            Result = New CLS_SatelliteSerialKeyInfo With {.CreationDate = Temp.CreationDate, .ExpirationDate = Temp.ExpirationDate, .IsActive = Temp.IsActive, .ProgramCode = Temp.ProgramCode, .SerialKey = Temp.SerialKey}
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim Temp As MinetraMxLicenseService.CLS_SatelliteSerialKeyInfo = .GetSatelliteSerialKey(ProgramCode, SerialKey)
                            Result = New CLS_SatelliteSerialKeyInfo With {.CreationDate = Temp.CreationDate, .ExpirationDate = Temp.ExpirationDate, .IsActive = Temp.IsActive, .ProgramCode = Temp.ProgramCode, .SerialKey = Temp.SerialKey}
                        End With
                    End Using

                Case Else

            End Select
            Return Result
        End Function

        ''' <summary>
        ''' Valida que una serial satélite pueda ser registrada
        ''' </summary>
        Public Function SatelliteSerialIsValidForRegister(ProgramName As String, SerialKey As String) As String
            ' Returns the service's string unchanged. It is Nothing when no service is active.
            Dim Result As String = Nothing
            Try

                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .SatelliteSerialIsValidForRegister(ProgramName, SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .SatelliteSerialIsValidForRegister(ProgramName, SerialKey)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Método para registrar la serial satélite
        ''' </summary>
        ''' <param name="ProjectId">Código de proyecto</param>
        ''' <param name="ProgramName">Programa de satélite</param>
        ''' <param name="SerialKey">Serial asignada para el servicio</param>
        Public Function RegisterSatelliteSerialKey(ProjectId As Integer, ProgramName As String, SerialKey As String) As Boolean
            ' Registers a satellite serial against a project and returns the service's Boolean,
            ' which keeps its initial False when no service is active.
            Dim Result As Boolean = False
            Try

                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .RegisterSatelliteSerialKey(ProjectId, ProgramName, SerialKey)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .RegisterSatelliteSerialKey(ProjectId, ProgramName, SerialKey)
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        Public Function GetProjectSerialKey(ProjectId As Integer) As List(Of CLS_SatelliteSerialKeyInfo)
            ' Unlike GetProjects, this returns an empty list when the service gives no records,
            ' and Nothing only when no service is active. There is no Try, so service errors
            ' propagate unchanged.
            Dim Result As List(Of CLS_SatelliteSerialKeyInfo) = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim Temp1 = .GetProjectSerialKey(ProjectId)
                            Dim Temp2 As New List(Of CLS_SatelliteSerialKeyInfo)
                            If Temp1 IsNot Nothing AndAlso Temp1.Length > 0 Then
                                For Each s In Temp1
                                    ' Copies seven fields, including SaleCode and SaleQuantity,
                                    ' into a new local object per record, so the list holds no
                                    ' service types.
                                    Temp2.Add(New CLS_SatelliteSerialKeyInfo With {.CreationDate = s.CreationDate, .ExpirationDate = s.ExpirationDate, .IsActive = s.IsActive, .ProgramCode = s.ProgramCode, .SerialKey = s.SerialKey, .SaleCode = s.SaleCode, .SaleQuantity = s.SaleQuantity})
                                Next
                            End If
                            Result = Temp2
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim Temp1 = .GetProjectSerialKey(ProjectId)
                            Dim Temp2 As New List(Of CLS_SatelliteSerialKeyInfo)
                            If Temp1 IsNot Nothing AndAlso Temp1.Length > 0 Then
                                For Each s In Temp1
                                    Temp2.Add(New CLS_SatelliteSerialKeyInfo With {.CreationDate = s.CreationDate, .ExpirationDate = s.ExpirationDate, .IsActive = s.IsActive, .ProgramCode = s.ProgramCode, .SerialKey = s.SerialKey, .SaleCode = s.SaleCode, .SaleQuantity = s.SaleQuantity})
                                Next
                            End If
                            Result = Temp2
                        End With
                    End Using
                Case Else

            End Select
            Return Result
        End Function

        ''' <summary>
        ''' Obtiene la lista de proyectos de entrenamiento
        ''' </summary>
        Public Function GetTrainingSatellites() As List(Of CLS_TrainingSatelliteInfo)
            ' Same pattern as GetProjectSerialKey: an empty list when there are no records,
            ' Nothing when no service is active, and no Try around the request.
            Dim Result As List(Of CLS_TrainingSatelliteInfo) = Nothing
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim temp1 = .GetTrainingSatellites()
                            Dim Temp2 As New List(Of CLS_TrainingSatelliteInfo)
                            If temp1 IsNot Nothing AndAlso temp1.Length > 0 Then
                                For Each T In temp1
                                    ' Each training entry is copied field by field, including its
                                    ' video URL, so callers work only with the local
                                    ' CLS_TrainingSatelliteInfo type.
                                    Temp2.Add(New CLS_TrainingSatelliteInfo With {.CreationDate = T.CreationDate, .Description = T.Description, .ProgramCode = T.ProgramCode, .TrainingProject = T.TrainingProject, .TrainingProjectVersion = T.TrainingProjectVersion, .UrlTrainingVideo = T.UrlTrainingVideo})
                                Next
                            End If
                            Result = Temp2
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Dim temp1 = .GetTrainingSatellites()
                            Dim Temp2 As New List(Of CLS_TrainingSatelliteInfo)
                            If temp1 IsNot Nothing AndAlso temp1.Length > 0 Then
                                For Each T In temp1
                                    Temp2.Add(New CLS_TrainingSatelliteInfo With {.CreationDate = T.CreationDate, .Description = T.Description, .ProgramCode = T.ProgramCode, .TrainingProject = T.TrainingProject, .TrainingProjectVersion = T.TrainingProjectVersion, .UrlTrainingVideo = T.UrlTrainingVideo})
                                Next
                            End If
                            Result = Temp2
                        End With
                    End Using
            End Select
            Return Result

        End Function

        ''' <summary>
        ''' Crea un proyecto de entrenamiento
        ''' </summary>
        ''' <param name="TrainingProjectId">Identificador del proyecto de entrenamiento</param>
        ''' <param name="SerialKey">Serial de registro</param>
        Public Function CreateTrainingProject(TrainingProjectId As Integer, SerialKey As String) As Integer
            ' Returns the service's Integer, or 0 when no service is active. With no Try,
            ' exceptions reach the caller unwrapped.
            Dim Result As Integer
            Select Case ActiveService
                Case eActiveService.Minetra_Com_Mx
                    Using Service As New MinetraLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Result = .CreateTrainingProject(TrainingProjectId, SerialKey)
                        End With
                    End Using
                Case eActiveService.Minetra_Mx
                    Using Service As New MinetraMxLicenseService.Service
                        With Service
                            .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                            If Proxy IsNot Nothing Then .Proxy = Proxy
                            Result = .CreateTrainingProject(TrainingProjectId, SerialKey)
                        End With
                    End Using

                Case Else

            End Select
            Return Result
        End Function

        ''' <summary>
        ''' Verifica si un RFC existe y devuelve el identificador de la licencia que le pertenece
        ''' </summary>
        ''' <param name="RFC">Rfc buscado</param>
        ''' <returns>0:No existe</returns>
        Public Function ExistsRFC(RFC As String) As Integer
            ' 0 is what the documentation marks as not found. It is also returned when no service
            ' is active, because Result is never assigned in that case.
            Dim Result As Integer
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .ExistsRFC(RFC)
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = 0
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Busca el RFC de los clientes que coinciden con la cadena enviada
        ''' </summary>
        ''' <param name="RFC">Cadena a buscar</param>
        ''' <returns>Lista de RFCs encontrados</returns>
        Public Function ListasRFC(RFC As String) As List(Of String)
            ' Result has no initialiser, so with no active service it ends as Nothing, the default
            ' for a reference type. In the first branch, ToList throws if the service answers
            ' Nothing, and the Catch rewraps that.
            Dim Result As List(Of String)
            Try
                Select Case ActiveService
                    Case eActiveService.Minetra_Com_Mx
                        Using Service As New MinetraLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = .ListasRFC(RFC).ToList
                            End With
                        End Using
                    Case eActiveService.Minetra_Mx
                        Using Service As New MinetraMxLicenseService.Service
                            With Service
                                .AuthSoapHdValue = New MinetraMxLicenseService.AuthSoapHd With {.UserName = UserName, .Password = Password}
                                If Proxy IsNot Nothing Then .Proxy = Proxy
                                Result = Nothing
                            End With
                        End Using

                    Case Else

                End Select
            Catch ex As Exception
                Dim Message As String = String.Format(Chr(101) & Chr(58)&Chr(32)&Chr(37)&Chr(115), ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
            Return Result
        End Function


    End Class
End Namespace
