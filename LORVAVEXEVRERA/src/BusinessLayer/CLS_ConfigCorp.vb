' Holds connection settings for several SQL Server databases, plus a few license and project
' values, and keeps them encrypted in an XML configuration file. A constructor fixes the file path
' and Init fills in defaults. Read then either loads the file and decrypts every value into the
' properties, or builds a new document from the current values and writes it out. Save encrypts
' the current properties back into the nodes already held in the shared XmlDocument and rewrites
' the file, so it depends on Read having filled that document first. Connection strings are
' computed on demand from the properties, and the Verify methods test them through SqlHelper.
Imports System.Xml

Namespace BusinessLayer
    Public Class CLS_ConfigCorp
    ''' <summary>
    ''' These public fields are plain snapshots. ReadXMLSchema fills the first four from the
    ''' computed connection-string properties, and they do not follow later property changes, unlike
    ''' the properties themselves.
    ''' </summary>
    Public CONN_STRING_SIST As String = ""
    Public CONN_STRING_PASS As String = ""
    Public CONN_STRING_BOOK As String = ""
    Public CONN_STRING_MINETRA As String = ""
    Public CONN_STRING_LICENSE As String = ""
    Public CONN_STRING_CFD As String = ""
    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the working directory
    ''' once, at construction time.
    ''' </summary>
    Public PATH_STRING As String = Environment.CurrentDirectory
    Public CLAVE_SISTEMA As String = ""

    ''' <summary>
    ''' In-memory copy of the configuration file, shared by Read, Save, LoadXMLSchema and the
    ''' attribute helpers. It holds values only in their encrypted form, and only Read and Save move
    ''' it to or from disk.
    ''' </summary>
    Private bd As New XmlDocument

    ''' <summary>
    ''' Uses the process's current directory and a fixed file name. Like the other constructors it
    ''' only sets defaults, and nothing is read until Read is called.
    ''' </summary>
    Public Sub New()
      ConfigFileName =
        IO.Path.Combine(Environment.CurrentDirectory, "lorvavexManager.config")

      Call Init()
    End Sub

    ''' <summary>
    ''' Application.StartupPath is the folder of the running executable, so the file is found next
    ''' to the program whatever the current directory is.
    ''' </summary>
    Public Sub New(SystemName As String)
      ConfigFileName =
        IO.Path.Combine(Application.StartupPath, SystemName & ".config")

      Call Init()
    End Sub

    ''' <summary>
    ''' The caller supplies the folder, and the file name is SystemName plus the .config extension.
    ''' </summary>
    Public Sub New(SystemName As String, Path As String)
      ConfigFileName =
        IO.Path.Combine(Path, SystemName & ".config")

      Call Init()
    End Sub

    ''' <summary>
    ''' Gives every source field of the connection-string properties a non-null value, which their
    ''' Trim calls need before Read or a caller sets anything.
    ''' </summary>
    Private Sub Init()
      Me.Server = String.Empty
      Me.Username = String.Empty
      Me.Password = String.Empty
      Me.DbSystem = String.Empty
      Me.ServerPassword = String.Empty
      Me.UsernamePassword = String.Empty
      Me.PasswordPassword = String.Empty
      Me.DbPass = String.Empty
      Me.ServerWelravia = String.Empty
      Me.UsernameWelravia = String.Empty
      Me.PasswordWelravia = String.Empty
      Me.DbWelravia = String.Empty
      Me.DbMinetraServer = String.Empty
      Me.DbMinetraUser = String.Empty
      Me.DbMinetraPassword = String.Empty
      Me.DbMinetraDataBase = String.Empty
      ' Only the four license connection values get non-empty defaults. Read writes them into a
      ' newly created file when none exists, so that file already carries them.
      Me.LicenseServer = "10.10.1.9"
      Me.LicenseUsername = "usLicense"
      Me.LicensePassword = "YOUR_LICENSE_DB_PASSWORD"
      Me.DbLicense = "licAcumatica"
      Me.LicenseCode = String.Empty
      Me.ProjectCode = String.Empty
      Me.ProjectName = String.Empty
      Me.LicenseObjectId = String.Empty
      Me.LicenseSerial = String.Empty
    End Sub

    ''' <summary>
    ''' When the file is missing, the current property values (normally Init's defaults) are
    ''' encrypted into a new document and saved. In that branch ReadXMLSchema is not run, so the
    ''' CONN_STRING fields keep their previous contents.
    ''' </summary>
    Public Sub Read()
      If IO.File.Exists(Me.ConfigFileName) Then
        bd.Load(Me.ConfigFileName)
        Call ReadXMLSchema()
      Else
        Call LoadXMLSchema()

        bd.Save(Me.ConfigFileName)
      End If
    End Sub

    ''' <summary>
    ''' WriteXmlSchema can only update nodes already present in bd, so Read or LoadXMLSchema must
    ''' have run first. SetAttributeProperty skips any node it does not find, and such a value is
    ''' not written.
    ''' </summary>
    Public Sub Save()
      Call WriteXmlSchema()

      bd.Save(Me.ConfigFileName)
    End Sub

    Public Sub LoadXMLSchema()
      ' The XML declaration comes first so that LoadXml receives a complete document with a
      ' declared UTF-8 encoding.
      Dim txt As New System.Text.StringBuilder("<?xml version=""1.0"" encoding=""utf-8"" ?>")

      txt.Append("<configuration>")
      txt.Append("")
      txt.Append("")
      txt.Append("")
      txt.Append("")

      ' Each value passes through GetSecure, so the generated text contains only encrypted
      ' strings. The append order here sets the order in which the values appear in the new file.
      txt.AppendFormat("" & GetSecure(Server) & "", "")
      txt.AppendFormat("" & GetSecure(Username) & "", "")
      txt.AppendFormat("" & GetSecure(Password) & "", "")
      txt.AppendFormat("" & GetSecure(ServerPassword) & "", "")
      txt.AppendFormat("" & GetSecure(UsernamePassword) & "", "")
      txt.AppendFormat("" & GetSecure(PasswordPassword) & "", "")
      txt.AppendFormat("" & GetSecure(ServerWelravia) & "", "")
      txt.AppendFormat("" & GetSecure(UsernameWelravia) & "", "")
      txt.AppendFormat("" & GetSecure(PasswordWelravia) & "", "")
      txt.AppendFormat("" & GetSecure(DbSystem) & "", "")
      txt.AppendFormat("" & GetSecure(DbPass) & "", "")
      txt.AppendFormat("" & GetSecure(DbWelravia) & "", "")
      txt.AppendFormat("" & GetSecure(LicenseCode) & "", "")
      txt.AppendFormat("" & GetSecure(ProjectCode) & "", "")
      txt.AppendFormat("" & GetSecure(ProjectName) & "", "")
      txt.AppendFormat("" & GetSecure(LicenseObjectId) & "", "")
      txt.AppendFormat("" & GetSecure(LicenseSerial) & "", "")
      txt.AppendFormat("" & GetSecure(DbMinetraServer) & "", "")
      txt.AppendFormat("" & GetSecure(DbMinetraUser) & "", "")
      txt.AppendFormat("" & GetSecure(DbMinetraPassword) & "", "")
      txt.AppendFormat("" & GetSecure(DbMinetraDataBase) & "", "")
      txt.Append("")

      txt.Append("")
      ' The four license connection values are appended after the other settings, as a separate
      ' group before the root element is closed.
      txt.AppendFormat("" & GetSecure(LicenseServer) & "", "")
      txt.AppendFormat("" & GetSecure(LicenseUsername) & "", "")
      txt.AppendFormat("" & GetSecure(LicensePassword) & "", "")
      txt.AppendFormat("" & GetSecure(DbLicense) & "", "")
      txt.Append("")
      txt.Append("</configuration>")

      ' LoadXml replaces the whole content of bd, discarding anything loaded earlier from disk.
      bd.LoadXml(txt.ToString)
    End Sub

    Private Function GetAttributeProperty(ByVal section As String, ByVal element As String, ByVal defaultValue As String) As String
      Dim n As XmlNode

      ' The lookup path is section and element joined by a slash, and only the first matching node
      ' is used.
      n = bd.SelectSingleNode(section & "/" & element & "")

      ' Returns the text of the node's Value attribute as stored, that is, still encrypted;
      ' ReadXMLSchema decrypts it afterwards.
      If n IsNot Nothing Then Return n.Attributes("Value").InnerText

      Return defaultValue
    End Function

    Private Sub SetAttributeProperty(ByVal section As String, ByVal element As String, value As String)
      Dim n As XmlNode

      ' Uses the same path form as GetAttributeProperty, so reading and writing address the same
      ' node.
      n = bd.SelectSingleNode(section & "/" & element & "")

      ' A missing node is ignored silently and no node is ever created here, so the shape of the
      ' document is fixed by LoadXMLSchema or by the file on disk.
      If n IsNot Nothing Then n.Attributes("Value").InnerText = value
    End Sub

        ''' <summary> Copia las propiedades de <b>usuario</b> así como el valor asignado a cada de uno de ellas </summary>
        ''' <returns> Retorna un objeto de la clase <see cref="CLS_ConfigCorp"/> </returns>
        Public Function Copy() As CLS_ConfigCorp
            ' DirectCast requires the object returned by CLS_Reflection.CopyPropertyValues to
            ' really be a CLS_ConfigCorp at run time; any other type raises InvalidCastException.
            Return DirectCast(CLS_Reflection.CopyPropertyValues(Me), CLS_ConfigCorp)
    End Function


    ''' <summary>
    ''' Every property is encrypted with GetSecure before being stored, which mirrors
    ''' ReadXMLSchema's decryption pair by pair. Adding a setting means adding matching lines in
    ''' WriteXmlSchema, ReadXMLSchema and LoadXMLSchema.
    ''' </summary>
    Private Sub WriteXmlSchema()
      SetAttributeProperty("", "", GetSecure(Server))
      SetAttributeProperty("", "", GetSecure(Username))
      SetAttributeProperty("", "", GetSecure(Password))
      SetAttributeProperty("", "", GetSecure(DbSystem))

      SetAttributeProperty("", "", GetSecure(ServerPassword))
      SetAttributeProperty("", "", GetSecure(UsernamePassword))
      SetAttributeProperty("", "", GetSecure(PasswordPassword))
      SetAttributeProperty("", "", GetSecure(DbPass))

      SetAttributeProperty("", "", GetSecure(ServerWelravia))
      SetAttributeProperty("", "", GetSecure(UsernameWelravia))
      SetAttributeProperty("", "", GetSecure(PasswordWelravia))
      SetAttributeProperty("", "", GetSecure(DbWelravia))

      SetAttributeProperty("", "", GetSecure(DbMinetraServer))
      SetAttributeProperty("", "", GetSecure(DbMinetraUser))
      SetAttributeProperty("", "", GetSecure(DbMinetraPassword))
      SetAttributeProperty("", "", GetSecure(DbMinetraDataBase))

        SetAttributeProperty("", "", GetSecure(LicenseCode))
        SetAttributeProperty("", "", GetSecure(ProjectCode))
        SetAttributeProperty("", "", GetSecure(ProjectName))


        SetAttributeProperty("", "", GetSecure(LicenseObjectId))
      SetAttributeProperty("", "", GetSecure(LicenseSerial))


      SetAttributeProperty("", "", GetSecure(LicenseServer))
      SetAttributeProperty("", "", GetSecure(LicenseUsername))
      SetAttributeProperty("", "", GetSecure(LicensePassword))
      SetAttributeProperty("", "", GetSecure(DbLicense))
    End Sub

    Private Sub ReadXMLSchema()
      Dim s As String

      ' Each value is read with an empty default and then decrypted. A missing node therefore
      ' gives GetUnsecure an empty string, and whatever it returns becomes the property value.
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      Server = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      Username = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      Password = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbSystem = s

      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      ServerPassword = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      UsernamePassword = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      PasswordPassword = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbPass = s

      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      ServerWelravia = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      UsernameWelravia = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      PasswordWelravia = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbWelravia = s

        ' Project and license identifiers follow the same read-and-decrypt pattern as the database
        ' settings.
        s = GetAttributeProperty("", "", String.Empty)
        s = GetUnsecure(s)
        LicenseCode = s

        s = GetAttributeProperty("", "", String.Empty)
        s = GetUnsecure(s)
        ProjectCode = s

        s = GetAttributeProperty("", "", String.Empty)
        s = GetUnsecure(s)
        ProjectName = s

        s = GetAttributeProperty("", "", String.Empty)
            s = GetUnsecure(s)
      LicenseObjectId = s

      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      LicenseSerial = s

      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbMinetraServer = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbMinetraUser = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbMinetraPassword = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      DbMinetraDataBase = s

      ' The license connection values loaded here overwrite the defaults that Init set.
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      LicenseServer = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      LicenseUsername = s
      s = GetAttributeProperty("", "", String.Empty)
      s = GetUnsecure(s)
      LicensePassword = s
      s = GetAttributeProperty("", "", String.Empty)
            s = GetUnsecure(s)
      DbLicense = s

      ' These snapshots are taken only after every property has been decrypted, because each
      ' connection-string property reads four of them. Only these four fields are refreshed here.
      CONN_STRING_SIST = Me.SystemConnectionString
      CONN_STRING_PASS = Me.PassConnectionString
      CONN_STRING_BOOK = Me.WelraviaConnectionString
      CONN_STRING_MINETRA = Me.DbMinetraConnectionString
    End Sub

    Private Function GetSecure(value As String) As String
      ' Encryption parameters must match GetUnsecure exactly, or values written by Save cannot be
      ' read back by Read.
      GetSecure = Components.CLS_AES.Encrypt(value, "YOUR_PASS_PHRASE", "YOUR_SALT_VALUE", "", 2, "YOUR_INIT_VECTOR", 256)
    End Function

    Private Function GetUnsecure(value As String) As String
      Try
        ' Uses the same parameters as GetSecure, so a value written by Save decrypts to the
        ' original text.
        Return Components.CLS_AES.Decrypt(value, "YOUR_PASS_PHRASE", "YOUR_SALT_VALUE", "", 2, "YOUR_INIT_VECTOR", 256)
      Catch
        ' Any decryption failure, such as a damaged or hand-edited value, yields an empty string
        ' instead of an exception. The affected setting silently becomes empty.
        Return String.Empty
      End Try
    End Function

    Private Shared Function GetConnectionString(server As String, user As String, pass As String, db As String) As Object
      ' SQL login form. For example, server srv, user u, password p and database d give
      ' "Server=srv;User ID=u;Password=p;Database=d".
      GetConnectionString = String.Format("Server={0};User ID={1};Password={2};Database={3}", server, user, pass, db)
    End Function

    Private Shared Function GetConnectionString(server As String, db As String) As Object
      ' The placeholders are swapped relative to the argument order: {1} is the server and {0} is
      ' the database. For example, server srv and database d give
      ' "Server=srv;Database=d;Integrated Security=True".
      GetConnectionString = String.Format("Server={1};Database={0};Integrated Security=True", db, server)
    End Function

    ''' <summary>
    ''' The databases are checked in order Sistema, Password, Booking, and checking stops at the
    ''' first failure. Minetra and license are not checked. The method returns True or throws; it
    ''' never returns False. The thrown message wraps the message of the first failure, including
    ''' exceptions raised by SqlHelper itself.
    ''' </summary>
    Public Function VerifyConnectionToDatabases() As Boolean
      Dim cadena As String
      Dim ok As Boolean

      Try
        If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.SystemConnectionString) Then
          Throw New Exception("La cadena de conexion para base de datos Sistema no es valida.")
        End If

        If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.PassConnectionString) Then
          Throw New Exception("La cadena de conexion para base de datos Password no es valida.")
        End If

        If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.WelraviaConnectionString) Then
          Throw New Exception("La cadena de conexion para base de datos Booking no es valida.")
        End If

        ' Reached only when all three checks pass. On any failure control goes to the Catch block,
        ' so ok is never returned as False.
        ok = True
      Catch ex As Exception
        ' Only the message text of the first failure is carried over, and the inner exception is
        ' not attached. For example, a failure with message X becomes "...no es valida [X]." and
        ' is also written to the console before being thrown.
        cadena = String.Format("La cadena de conexion para las bases de datos no es valida [{0}].", ex.Message)
        Console.WriteLine(cadena)

        Throw New Exception(cadena)
      End Try

      Return ok
    End Function

    Public Function VerifyExistDbMinetra() As Boolean
      ' Forwards a fixed value of 30 as the TimeOut argument to the overload below.
      Return VerifyExistDbMinetra(30)
    End Function

    Public Function VerifyExistDbMinetra(TimeOut As Integer) As Boolean
      ' Unlike VerifyConnectionToDatabases, this returns SqlHelper's result directly and does not
      ' wrap or throw its own exception.
      Return LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(Me.DbMinetraConnectionString, TimeOut)
    End Function

#Region "Properties"

    Private msConfigFileName As String

        ''' <summary>
        ''' Set by every constructor and used by both Read and Save. Changing it afterwards makes
        ''' the next Save write to the new path.
        ''' </summary>
        Public Property ConfigFileName() As String
            Get
                Return msConfigFileName
            End Get
            Set(value As String)
                msConfigFileName = value
            End Set
        End Property

#Region "System"

        Private _Server As String

        Public Property Server() As String
            Get
                Return _Server
            End Get
            Set(ByVal value As String)
                _Server = value
            End Set
        End Property

        Private _Username As String

        Public Property Username() As String
            Get
                Return _Username
            End Get
            Set(ByVal value As String)
                _Username = value
            End Set
        End Property

        Private _Password As String

        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(ByVal value As String)
                _Password = value
            End Set
        End Property

        Private _DbSystem As String

        Public Property DbSystem() As String
            Get
                Return _DbSystem
            End Get
            Set(ByVal value As String)
                _DbSystem = value
            End Set
        End Property

#End Region

#Region "Password"

        Private _ServerPassword As String

        Public Property ServerPassword As String
            Get
                Return _ServerPassword
            End Get
            Set(value As String)
                _ServerPassword = value
            End Set
        End Property

        Private _UsernamePassword As String

        Public Property UsernamePassword As String
            Get
                Return _UsernamePassword
            End Get
            Set(value As String)
                _UsernamePassword = value
            End Set
        End Property

        Private _PasswordPassword As String

        Public Property PasswordPassword As String
            Get
                Return _PasswordPassword
            End Get
            Set(value As String)
                _PasswordPassword = value
            End Set
        End Property

        Private _DbPass As String

        Public Property DbPass As String
            Get
                Return _DbPass
            End Get
            Set(value As String)
                _DbPass = value
            End Set
        End Property

#End Region

#Region "Welravia"

        Private _ServerWelravia As String

        Public Property ServerWelravia As String
            Get
                Return _ServerWelravia
            End Get
            Set(value As String)
                _ServerWelravia = value
            End Set
        End Property

        Private _UsernameWelravia As String

        Public Property UsernameWelravia As String
            Get
                Return _UsernameWelravia
            End Get
            Set(value As String)
                _UsernameWelravia = value
            End Set
        End Property

        Private _PasswordWelravia As String

        Public Property PasswordWelravia As String
            Get
                Return _PasswordWelravia
            End Get
            Set(value As String)
                _PasswordWelravia = value
            End Set
        End Property

        Private _DbWelravia As String

        Public Property DbWelravia As String
            Get
                Return _DbWelravia
            End Get
            Set(value As String)
                _DbWelravia = value
            End Set
        End Property

#End Region

#Region "Licenses"

        Private _LicenseServer As String

        Public Property LicenseServer As String
            Get
                Return _LicenseServer
            End Get
            Set(value As String)
                _LicenseServer = value
            End Set
        End Property

        Private _LicenseUsername As String

        Public Property LicenseUsername As String
            Get
                Return _LicenseUsername
            End Get
            Set(value As String)
                _LicenseUsername = value
            End Set
        End Property

        Private _LicensePassword As String

        Public Property LicensePassword As String
            Get
                Return _LicensePassword
            End Get
            Set(value As String)
                _LicensePassword = value
            End Set
        End Property

        Private _DbLicense As String

        Public Property DbLicense As String
            Get
                Return _DbLicense
            End Get
            Set(value As String)
                _DbLicense = value
            End Set
        End Property

#End Region

#Region "Minetra"

        Private _DbMinetraServer As String

        Public Property DbMinetraServer As String
            Get
                Return _DbMinetraServer
            End Get
            Set(value As String)
                _DbMinetraServer = value
            End Set
        End Property

        Private _DbMinetraUser As String

        Public Property DbMinetraUser As String
            Get
                Return _DbMinetraUser
            End Get
            Set(value As String)
                _DbMinetraUser = value
            End Set
        End Property

        Private _DbMinetraPassword As String

        Public Property DbMinetraPassword As String
            Get
                Return _DbMinetraPassword
            End Get
            Set(value As String)
                _DbMinetraPassword = value
            End Set
        End Property

        Private _DbMinetraDataBase As String

        Public Property DbMinetraDataBase As String
            Get
                Return _DbMinetraDataBase
            End Get
            Set(value As String)
                _DbMinetraDataBase = value
            End Set
        End Property

#End Region

#Region "SGL"

        Private _LicenseCode As String

        Public Property LicenseCode As String
            Get
                Return _LicenseCode
            End Get
            Set(value As String)
                _LicenseCode = value
            End Set
        End Property

        Private _ProjectCode As String

        Public Property ProjectCode As String
            Get
                Return _ProjectCode
            End Get
            Set(value As String)
                _ProjectCode = value
            End Set
        End Property

        Private _ProjectName As String

        Public Property ProjectName As String
            Get
                Return _ProjectName
            End Get
            Set(value As String)
                _ProjectName = value
            End Set
        End Property

#End Region

#Region "Acumatica"

        Private _LicenseObjectId As String

        Public Property LicenseObjectId As String
            Get
                Return _LicenseObjectId
            End Get
            Set(value As String)
                _LicenseObjectId = value
            End Set
        End Property

        Private _LicenseSerial As String

        Public Property LicenseSerial As String
            Get
                Return _LicenseSerial
            End Get
            Set(value As String)
                _LicenseSerial = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' A non-empty Username selects SQL login. Otherwise integrated security is used and
        ''' Password is ignored, so a password without a user has no effect.
        ''' </summary>
        Public ReadOnly Property SystemConnectionString As String
            Get
                If Not String.IsNullOrEmpty(Me.Username) Then
                    ' Every part is trimmed, so stray spaces around values in the configuration
                    ' file do not reach the connection string.
                    SystemConnectionString = Me.GetConnectionString(Me.Server.Trim, Me.Username.Trim, Me.Password.Trim, Me.DbSystem.Trim)
                Else
                    SystemConnectionString = Me.GetConnectionString(Me.Server.Trim, Me.DbSystem.Trim)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same choice as SystemConnectionString, keyed on UsernamePassword: SQL login when it is
        ''' set, integrated security otherwise.
        ''' </summary>
        Public ReadOnly Property PassConnectionString As String
            Get
                If Not String.IsNullOrEmpty(Me.UsernamePassword) Then
                    PassConnectionString = Me.GetConnectionString(Me.ServerPassword.Trim, Me.UsernamePassword.Trim, Me.PasswordPassword.Trim, Me.DbPass.Trim)
                Else
                    PassConnectionString = Me.GetConnectionString(Me.ServerPassword.Trim, Me.DbPass.Trim)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same choice, keyed on UsernameWelravia. This is the string that
        ''' VerifyConnectionToDatabases checks third.
        ''' </summary>
        Public ReadOnly Property WelraviaConnectionString As String
            Get
                If Not String.IsNullOrEmpty(Me.UsernameWelravia) Then
                    WelraviaConnectionString = Me.GetConnectionString(Me.ServerWelravia.Trim, Me.UsernameWelravia.Trim, Me.PasswordWelravia.Trim, Me.DbWelravia.Trim)
                Else
                    WelraviaConnectionString = Me.GetConnectionString(Me.ServerWelravia.Trim, Me.DbWelravia.Trim)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Same choice, keyed on DbMinetraUser. VerifyExistDbMinetra tests this string with the
        ''' caller's timeout.
        ''' </summary>
        Public ReadOnly Property DbMinetraConnectionString As String
            Get
                If Not String.IsNullOrEmpty(Me.DbMinetraUser) Then
                    DbMinetraConnectionString = Me.GetConnectionString(Me.DbMinetraServer.Trim, Me.DbMinetraUser.Trim, Me.DbMinetraPassword.Trim, Me.DbMinetraDataBase.Trim)
                Else
                    DbMinetraConnectionString = Me.GetConnectionString(Me.DbMinetraServer.Trim, Me.DbMinetraDataBase.Trim)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Always uses SQL login with no integrated-security fallback, so an empty LicenseUsername
        ''' still produces a "User ID=" entry.
        ''' </summary>
        Public ReadOnly Property LicenseConnectionString As String
            Get
                LicenseConnectionString = Me.GetConnectionString(Me.LicenseServer.Trim, Me.LicenseUsername.Trim, Me.LicensePassword.Trim, Me.DbLicense.Trim)
            End Get
        End Property

#End Region
    End Class
End Namespace
