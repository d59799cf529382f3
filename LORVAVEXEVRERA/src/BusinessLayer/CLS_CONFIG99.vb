' Loads SQL Server settings for a main system database, a Pass database, a Welravia database and a
' separate license database, and builds connection strings from them. A constructor only picks the
' file path. Read then either loads the XML into xd and runs private_Load, or builds a skeleton
' with LoadXMLSchema and writes it out. private_Load decrypts each AccessUser attribute into the
' private fields and calls private_Save, which derives the three main strings and fills blank Pass
' and Welravia server groups from the main credentials. The credential setters rerun private_Save,
' while the DB and license setters rebuild only their own string. Save encrypts the fields back
' into the nodes already in xd and writes the file, so Read must run before Save.
Imports System.Xml
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
''' <summary>
''' Holds the settings kept in the XML file and derives the system, Pass and Welravia connection
''' strings from them. The file keeps each value only in encrypted form; in memory every value is
''' plain text.
''' </summary>
Public Class CLS_Config99
    Public CONN_STRING_SIST As String = "Persist Security Info=False;User ID=sa;Password=;Initial Catalog=Lorvavex2;Data Source=DGH;"
    Public CONN_STRING_PASS As String = String.Empty
    Public CONN_STRING_BOOK As String = "Persist Security Info=False;User ID=sa;Password=;Initial Catalog=Lorvavex2;Data Source=DGH;"
    Public CONN_STRING_LICENSE As String = "Persist Security Info=False;User ID=sa;Password=;Initial Catalog=Comun;Data Source=DGH;"
    Public CONN_STRING_CFD As String = "data source=;initial catalog=facturacion;User ID=sa; Password=;"
    ''' <summary>
    ''' Field initializers run during construction, so this is the working directory when the object
    ''' is created, not when it is later read.
    ''' </summary>
    Public PATH_STRING As String = System.Environment.CurrentDirectory()
    Public CLAVE_SISTEMA As String = String.Empty

    ''' <summary>
    ''' Shared by Read, Save, LoadXMLSchema, GetXMLValue and SetXMLValue. It holds the encrypted
    ''' text, while the private fields hold the decrypted values.
    ''' </summary>
    Private xd As New XmlDocument
    Private sServer As String = String.Empty
    ''' <summary>
    ''' The file sits in the current working directory, which can differ from the executable's
    ''' folder. No constructor reads the file; Read must be called afterwards.
    ''' </summary>
    Public Sub New()
        Me.ConfigFileName = System.Environment.CurrentDirectory & "/config99.xml"
    End Sub

    ''' <summary>
    ''' The file name comes from SystemName under a ConfigFiles folder next to the executable. For
    ''' example, SystemName "Ventas" gives StartupPath &amp; "/ConfigFiles/Ventas.xml".
    ''' </summary>
    Public Sub New(ByVal SystemName As String)
        Me.ConfigFileName = Application.StartupPath + "/ConfigFiles/" + SystemName + ".xml"
    End Sub

    ''' <summary>
    ''' No separator is added between the adjusted Path and SystemName, so whatever
    ''' Funciones.mod_path_ returns is joined to the name exactly as it stands.
    ''' </summary>
    Public Sub New(ByVal SystemName As String, ByVal Path As String)
        Path = Funciones.mod_path_(Path)
        Me.ConfigFileName = Path + SystemName + ".xml"
    End Sub

    Public Property Server() As String
        Get
            Return sServer
        End Get
        Set(ByVal Value As String)
            sServer = Value
            ' private_Save only rebuilds the in-memory connection strings and fallbacks. Nothing
            ' reaches the file until Save is called.
            Me.private_Save()
        End Set
    End Property

    Private sUsername As String = String.Empty
    Public Property Username() As String
        Get
            Return sUsername
        End Get
        Set(ByVal Value As String)
            sUsername = Value
            ' Setting order matters because of the fallback in private_Save. On a fresh object,
            ' Server "SRV1" followed by Username "u1" copies "SRV1" and an empty username into the
            ' Pass group first. That group is then no longer blank, so the Pass string keeps User
            ' ID=sa. If Username is set before Server, the Pass group gets "u1".
            Me.private_Save()
        End Set
    End Property

    Private sPassword As String = String.Empty
    Public Property Password() As String
        Get
            Return sPassword
        End Get
        Set(ByVal Value As String)
            sPassword = Value
            Me.private_Save()
        End Set
    End Property

    Private sServerPassword As String = String.Empty
    Public Property ServerPassword() As String
        Get
            Return sServerPassword
        End Get
        Set(ByVal Value As String)
            sServerPassword = Value
            ' A non-blank Pass server stops private_Save from copying the main credentials, so the
            ' Pass username and password set here are the ones used.
            Me.private_Save()
        End Set
    End Property


    Private sUsernamePassword As String = String.Empty
    Public Property UsernamePassword() As String
        Get
            Return sUsernamePassword
        End Get
        Set(ByVal Value As String)
            sUsernamePassword = Value
            Me.private_Save()
        End Set
    End Property

    Private sPasswordPassword As String = String.Empty
    Public Property PasswordPassword() As String
        Get
            Return sPasswordPassword
        End Get
        Set(ByVal Value As String)
            sPasswordPassword = Value
            Me.private_Save()
        End Set
    End Property

    Private sServerWelravia As String = String.Empty
    Public Property ServerWelravia() As String
        Get
            Return sServerWelravia
        End Get
        Set(ByVal Value As String)
            sServerWelravia = Value
            ' A non-blank Welravia server likewise keeps the Welravia username and password from
            ' being replaced by the main ones.
            Me.private_Save()
        End Set
    End Property

    Private sUsernameWelravia As String = String.Empty
    Public Property UsernameWelravia() As String
        Get
            Return sUsernameWelravia
        End Get
        Set(ByVal Value As String)
            sUsernameWelravia = Value
            Me.private_Save()
        End Set
    End Property

    Private sPasswordWelravia As String = String.Empty
    Public Property PasswordWelravia() As String
        Get
            Return sPasswordWelravia
        End Get
        Set(ByVal Value As String)
            sPasswordWelravia = Value
            Me.private_Save()
        End Set
    End Property

    Private sDbSystem As String = String.Empty
    Public Property DbSystem() As String
        Get
            Return sDbSystem
        End Get
        Set(ByVal Value As String)
            sDbSystem = Value
            ' This rebuilds one connection string without calling private_Save, so the Pass and
            ' Welravia fallbacks are not applied here.
            If Not String.IsNullOrEmpty(sUsername) Then
                ' With a username, the server goes in as {0} and the database as {3}. For example,
                ' Server "SRV1", Username "u1", Password "p" and DbSystem "Lorvavex2" give
                ' "Persist Security Info=False;User ID=u1;Password=p;Initial
                ' Catalog=Lorvavex2;Data Source=SRV1;".
                sSystemConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServer.Trim, sUsername.Trim,
                                                        sPassword.Trim, Me.sDbSystem.Trim)
            Else
                ' The sa branch uses a different argument order: the database is {0} and the
                ' server is {1}. Both branches therefore put the server in Data Source.
                sSystemConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbSystem.Trim, sServer.Trim)
            End If
        End Set
    End Property

    Private sDbPass As String = String.Empty
    Public Property DbPass() As String
        Get
            Return sDbPass
        End Get
        Set(ByVal Value As String)
            sDbPass = Value
            ' Uses the Pass fields as they stand, with no fallback. If the Pass server is still
            ' blank, the string gets an empty Data Source until private_Save runs.
            If Not String.IsNullOrEmpty(sUsernamePassword) Then
                sPassConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServerPassword.Trim, sUsernamePassword.Trim,
                                                        sPasswordPassword.Trim, Me.sDbPass.Trim)
            Else
                sPassConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbPass.Trim, sServerPassword.Trim)
            End If
        End Set
    End Property

    Private sDbWelravia As String = String.Empty
    Public Property DbWelravia() As String
        Get
            Return sDbWelravia
        End Get
        Set(ByVal Value As String)
            sDbWelravia = Value
            ' Same as DbPass but for the Welravia fields. A blank Welravia server stays blank
            ' here.
            If Not String.IsNullOrEmpty(sUsernameWelravia) Then
                sWelraviaConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServerWelravia.Trim, sUsernameWelravia.Trim,
                                                        sPasswordWelravia.Trim, Me.sDbWelravia.Trim)
            Else
                sWelraviaConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbWelravia.Trim, sServerWelravia.Trim)
            End If
        End Set
    End Property

    ''' <summary>
    ''' This value and the project and license identifiers below are only stored in and read from
    ''' the file. No connection string uses them.
    ''' </summary>
    Private sLicenseCode As String = String.Empty
    Public Property LicenseCode() As String
        Get
            Return sLicenseCode
        End Get
        Set(ByVal Value As String)
            sLicenseCode = Value
        End Set
    End Property

    Private sProjectCode As String = String.Empty
    Public Property ProjectCode() As String
        Get
            Return sProjectCode
        End Get
        Set(ByVal Value As String)
            sProjectCode = Value
        End Set
    End Property

    Private sProjectName As String = String.Empty
    Public Property ProjectName() As String
        Get
            Return sProjectName
        End Get
        Set(ByVal Value As String)
            sProjectName = Value
        End Set
    End Property

    Private sLicenseObjectId As String = String.Empty
    Public Property LicenseObjectId() As String
        Get
            Return sLicenseObjectId
        End Get
        Set(ByVal Value As String)
            sLicenseObjectId = Value
        End Set
    End Property

    Private sLicenseSerial As String = String.Empty
    Public Property LicenseSerial() As String
        Get
            Return sLicenseSerial
        End Get
        Set(ByVal Value As String)
            sLicenseSerial = Value
        End Set
    End Property

    Private sSystemConnectionString As String = String.Empty
    Public Property SystemConnectionString() As String
        Get
            Return sSystemConnectionString
        End Get
        Set(ByVal Value As String)
            ' A value assigned directly here is replaced the next time private_Save or the
            ' DbSystem setter rebuilds the string. The Pass and Welravia string setters behave the
            ' same way.
            sSystemConnectionString = Value
        End Set
    End Property

    Private sPassConnectionString As String = String.Empty
    Public Property PassConnectionString() As String
        Get
            Return sPassConnectionString
        End Get
        Set(ByVal Value As String)
            sPassConnectionString = Value
        End Set
    End Property

    Private sWelraviaConnectionString As String = String.Empty
    Public Property WelraviaConnectionString() As String
        Get
            Return sWelraviaConnectionString
        End Get
        Set(ByVal Value As String)
            sWelraviaConnectionString = Value
        End Set
    End Property

    Private sLicenseServer As String = String.Empty
    Public Property LicenseServer() As String
        Get
            Return sLicenseServer
        End Get
        Set(ByVal Value As String)
            sLicenseServer = Value
            ' All four license setters rebuild the whole string from the current fields, so the
            ' fields can be set in any order. Unlike the other strings, it has no sa fallback.
            sLicenseConnectionString = "Persist Security Info=False;Data Source=" & sLicenseServer.Trim & ";User ID=" & sLicenseUsername.Trim & ";Password=" & sLicensePassword.Trim & ";Initial Catalog=" & sDbLicense.Trim
        End Set
    End Property

    Private sLicenseUsername As String = String.Empty
    Public Property LicenseUsername() As String
        Get
            Return sLicenseUsername
        End Get
        Set(ByVal Value As String)
            sLicenseUsername = Value
            sLicenseConnectionString = "Persist Security Info=False;Data Source=" & sLicenseServer.Trim & ";User ID=" & sLicenseUsername.Trim & ";Password=" & sLicensePassword.Trim & ";Initial Catalog=" & sDbLicense.Trim
        End Set
    End Property

    Private sLicensePassword As String = String.Empty
    Public Property LicensePassword() As String
        Get
            Return sLicensePassword
        End Get
        Set(ByVal Value As String)
            sLicensePassword = Value
            sLicenseConnectionString = "Persist Security Info=False;Data Source=" & sLicenseServer.Trim & ";User ID=" & sLicenseUsername.Trim & ";Password=" & sLicensePassword.Trim & ";Initial Catalog=" & sDbLicense.Trim
        End Set
    End Property

    Private sDbLicense As String = String.Empty
    Public Property DbLicense() As String
        Get
            Return sDbLicense
        End Get
        Set(ByVal Value As String)
            sDbLicense = Value
            sLicenseConnectionString = "Persist Security Info=False;Data Source=" & sLicenseServer.Trim & ";User ID=" & sLicenseUsername.Trim & ";Password=" & sLicensePassword.Trim & ";Initial Catalog=" & sDbLicense.Trim
        End Set
    End Property

    Private sLicenseConnectionString As String = String.Empty
    ''' <summary>
    ''' The value can also be rebuilt at the end of private_Load. For example, "LSRV", "lu", "lp"
    ''' and "Comun" give "Persist Security Info=False;Data Source=LSRV;User
    ''' ID=lu;Password=lp;Initial Catalog=Comun", with no trailing semicolon.
    ''' </summary>
    Public ReadOnly Property LicenseConnectionString() As String
        Get
            Return sLicenseConnectionString
        End Get
    End Property



    ''' <summary>
    ''' The environment the program works on, as shown at login: the server and the system database.
    ''' </summary>
    Public ReadOnly Property Ambiente() As String
        Get
            ' Uses the raw fields without trimming. For example, "SRV1" and "Lorvavex2" give "SRV1
            ' / Lorvavex2".
            Return String.Format("{0} / {1}", sServer, sDbSystem)
        End Get
    End Property

    Private sConfigFileName As String
    Public Property ConfigFileName() As String
        Get
            Return sConfigFileName
        End Get
        Set(ByVal Value As String)
            ' Changing the path does not reload anything. The next Read or Save uses the new file.
            sConfigFileName = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the three connection strings from the current fields. An empty username gives User
    ''' ID=sa with an empty password. For example, Server "SRV1", Username "" and DbSystem
    ''' "Lorvavex2" give "...User ID=sa;Password=;Initial Catalog=Lorvavex2;Data Source=SRV1;Auto
    ''' Translate=false;".
    ''' </summary>
    Private Sub private_Save()
        'VERSION STRING DE SQL
        If Not String.IsNullOrEmpty(sUsername) Then
            ' The server, password and database fields are trimmed here, so none of them may be
            ' Nothing when this runs.
            sSystemConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServer.Trim, sUsername.Trim,
                                                    sPassword.Trim, Me.sDbSystem.Trim)
        Else
            sSystemConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbSystem.Trim, sServer.Trim)
        End If

        ' The fallback triggers only when the Pass server is blank, and it then replaces all three
        ' Pass values together. For example, with Pass server "" and Pass user "x", a main user
        ' "u1" overwrites "x". If the main server is blank too, the Pass server stays empty and
        ' the copy repeats on the next call.
        If String.IsNullOrWhiteSpace(sServerPassword) Then
            sServerPassword = If(String.IsNullOrWhiteSpace(sServer), String.Empty, sServer.Trim)
            sUsernamePassword = If(String.IsNullOrWhiteSpace(sUsername), String.Empty, sUsername.Trim)
            sPasswordPassword = If(String.IsNullOrWhiteSpace(sPassword), String.Empty, sPassword.Trim)
        End If
        ' The branch is chosen after the fallback, so a copied main username gives a named login
        ' and an empty one gives sa.
        If Not String.IsNullOrEmpty(sUsernamePassword) Then
            sPassConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServerPassword.Trim, sUsernamePassword.Trim,
                                                    sPasswordPassword.Trim, Me.sDbPass.Trim)
        Else
            sPassConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbPass.Trim, sServerPassword.Trim)
        End If

        ' Works the same way for Welravia: a blank Welravia server copies the main server, username
        ' and password together.
        If String.IsNullOrWhiteSpace(sServerWelravia) Then
            sServerWelravia = If(String.IsNullOrWhiteSpace(sServer), String.Empty, sServer.Trim)
            sUsernameWelravia = If(String.IsNullOrWhiteSpace(sUsername), String.Empty, sUsername.Trim)
            sPasswordWelravia = If(String.IsNullOrWhiteSpace(sPassword), String.Empty, sPassword.Trim)
        End If

        If Not String.IsNullOrEmpty(sUsernameWelravia) Then
            sWelraviaConnectionString = String.Format("Persist Security Info=False;User ID={1};Password={2};Initial Catalog={3};Data Source={0};", sServerWelravia.Trim, sUsernameWelravia.Trim,
                                                    sPasswordWelravia.Trim, Me.sDbWelravia.Trim)
        Else
            sWelraviaConnectionString = String.Format("Persist Security Info=False;User ID=sa;Password=;Initial Catalog={0};Data Source={1};", Me.sDbWelravia.Trim, sServerWelravia.Trim)
        End If
    End Sub

    Public Sub Read()
        ' If the file exists, its values replace the fields and the connection strings are
        ' rebuilt.
        If IO.File.Exists(sConfigFileName) Then
            xd.Load(sConfigFileName)
            Me.private_Load()
        Else
            ' If the file does not exist, the skeleton is built from the current field values,
            ' encrypted, and written out at once. private_Load is not called, so the connection
            ' strings keep whatever they held.
            LoadXMLSchema()
            xd.Save(sConfigFileName)
        End If
    End Sub

    Public Sub Save()
        ' Only nodes already present in xd are updated, so a document loaded by Read or built by
        ' LoadXMLSchema must already be in place.
        Me.private_Save_XML()
        xd.Save(sConfigFileName)
    End Sub

    Public Sub LoadXMLSchema()
        ' The xsi prefix is declared on the root so that the xsi:type attributes below are well
        ' formed.
        Dim sBuilder As New System.Text.StringBuilder("<CONFIGSISTEMA xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'>")
        sBuilder.Append("<CONNECTIONSTRINGS>")
        ' The attribute-less SERVERS, USERNAME and PASSWORD elements share names with the data
        ' elements that follow. GetXMLValue and SetXMLValue skip them through the [@AccessUser]
        ' predicate.
        sBuilder.Append("<SERVERS>")
        sBuilder.Append("</SERVERS>")
        sBuilder.Append("<USERNAME></USERNAME>")
        sBuilder.Append("<PASSWORD></PASSWORD>")

        ' Only AccessUser carries data, as the encrypted field value. AppendFormat fills every {0}
        ' with the literal "string".
        sBuilder.AppendFormat("<SERVER xsi:type='{0}' AccessUser='" & Encript_New(sServer) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<USERNAME xsi:type='{0}' AccessUser='" & Encript_New(sUsername) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PASSWORD xsi:type='{0}' AccessUser='" & Encript_New(sPassword) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")

        sBuilder.AppendFormat("<SERVERPASS xsi:type='{0}' AccessUser='" & Encript_New(sServerPassword) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<USERNAMEPASS xsi:type='{0}' AccessUser='" & Encript_New(sUsernamePassword) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PASSWORDPASS xsi:type='{0}' AccessUser='" & Encript_New(sPasswordPassword) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")

        sBuilder.AppendFormat("<SERVERWELRAVIA xsi:type='{0}' AccessUser='" & Encript_New(sServerWelravia) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<USERNAMEWELRAVIA xsi:type='{0}' AccessUser='" & Encript_New(sUsernameWelravia) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PASSWORDWELRAVIA xsi:type='{0}' AccessUser='" & Encript_New(sPasswordWelravia) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")


        sBuilder.AppendFormat("<DBSYSTEM xsi:type='{0}' AccessUser='" & Encript_New(sDbSystem) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<DBPASS xsi:type='{0}' AccessUser='" & Encript_New(sDbPass) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<DBWELRAVIA xsi:type='{0}' AccessUser='" & Encript_New(sDbWelravia) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")

        sBuilder.AppendFormat("<LICENSECODE xsi:type='{0}' AccessUser='" & Encript_New(sLicenseCode) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PROJECTCODE xsi:type='{0}' AccessUser='" & Encript_New(sProjectCode) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PROJECTNAME xsi:type='{0}' AccessUser='" & Encript_New(sProjectName) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<LICENSEOBJECTID xsi:type='{0}' AccessUser='" & Encript_New(sLicenseObjectId) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<LICENSESERIAL xsi:type='{0}' AccessUser='" & Encript_New(sLicenseSerial) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")

        sBuilder.Append("</CONNECTIONSTRINGS>")
        ' The license group reuses the SERVER, USERNAME and PASSWORD names under another parent,
        ' so its paths must start with CONFIGSISTEMA/LICENSEDATABASE.
        sBuilder.Append("<LICENSEDATABASE>")

        sBuilder.AppendFormat("<SERVER xsi:type='{0}' AccessUser='" & Encript_New(sLicenseServer) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<USERNAME xsi:type='{0}' AccessUser='" & Encript_New(sLicenseUsername) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<PASSWORD xsi:type='{0}' AccessUser='" & Encript_New(sLicensePassword) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")
        sBuilder.AppendFormat("<DBLICENSE xsi:type='{0}' AccessUser='" & Encript_New(sDbLicense) & "' AccessPassword='{0}' AccessDatabase='{0}' SqlUser='{0}' SqlPassword='{0}' SqlDatabase='{0}'/>", "string")

        sBuilder.Append("</LICENSEDATABASE>")
        sBuilder.Append("</CONFIGSISTEMA>")
        ' LoadXml replaces the whole in-memory document, discarding anything loaded earlier.
        xd.LoadXml(sBuilder.ToString)
    End Sub

    Private Function GetXMLValue(ByVal NodePath As String, ByVal NodeName As String, ByVal DefaultValue As String) As String
        ' The path is taken from the document node and returns only the first element that has an
        ' AccessUser attribute.
        Dim sNode = xd.SelectSingleNode(NodePath & "/" & NodeName & "[@AccessUser]")
        If Not sNode Is Nothing Then
            Return sNode.Attributes("AccessUser").InnerText
        Else
            ' If the element is missing, the caller's default is returned. private_Load always
            ' passes an empty string, which then goes through Desencript_New.
            Return DefaultValue
        End If
    End Function

    ''' <summary>
    ''' A missing element is silently skipped. Save never adds elements, so a file that lacks a node
    ''' keeps lacking it.
    ''' </summary>
    Private Sub SetXMLValue(ByVal NodePath As String, ByVal NodeName As String, ByVal Value As String)
        Dim sNode = xd.SelectSingleNode(NodePath & "/" & NodeName & "[@AccessUser]")
        If Not sNode Is Nothing Then
            sNode.Attributes("AccessUser").InnerText = Value
        End If
    End Sub

    Public Function Copy() As CLS_Config99
        ' DirectCast requires the returned object to be a CLS_Config99; any other type raises
        ' InvalidCastException.
        Return DirectCast(CLS_Reflection.CopyPropertyValues(Me), CLS_Config99)
    End Function

    ''' <summary>
    ''' Writes the fields as they are now and does not call private_Save. Fallback values only reach
    ''' the file if a setter or private_Load has already applied them.
    ''' </summary>
    Private Sub private_Save_XML()
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVER", Encript_New(sServer))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAME", Encript_New(sUsername))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORD", Encript_New(sPassword))

        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVERPASS", Encript_New(sServerPassword))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAMEPASS", Encript_New(sUsernamePassword))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORDPASS", Encript_New(sPasswordPassword))

        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVERWELRAVIA", Encript_New(sServerWelravia))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAMEWELRAVIA", Encript_New(sUsernameWelravia))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORDWELRAVIA", Encript_New(sPasswordWelravia))

        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBSYSTEM", Encript_New(sDbSystem))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBPASS", Encript_New(sDbPass))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBWELRAVIA", Encript_New(sDbWelravia))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSECODE", Encript_New(sLicenseCode))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PROJECTCODE", Encript_New(sProjectCode))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PROJECTNAME", Encript_New(sProjectName))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSEOBJECTID", Encript_New(sLicenseObjectId))
        SetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSESERIAL", Encript_New(sLicenseSerial))

        SetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "SERVER", Encript_New(sLicenseServer))
        SetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "USERNAME", Encript_New(sLicenseUsername))
        SetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "PASSWORD", Encript_New(sLicensePassword))
        SetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "DBLICENSE", Encript_New(sDbLicense))
    End Sub

    ''' <summary>
    ''' Reads every value and decrypts it. Any value that fails to decrypt becomes empty, which for
    ''' SERVERPASS or SERVERWELRAVIA turns on the fallback to the main credentials.
    ''' </summary>
    Private Sub private_Load()
        ' Each value is read as encrypted text from its AccessUser attribute and then decrypted.
        ' Fields are assigned directly, not through the setters, so no rebuild runs until
        ' private_Save.
        Dim sClass As String

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVER", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sServer = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAME", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sUsername = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORD", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sPassword = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVERPASS", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sServerPassword = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAMEPASS", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sUsernamePassword = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORDPASS", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sPasswordPassword = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "SERVERWELRAVIA", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sServerWelravia = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "USERNAMEWELRAVIA", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sUsernameWelravia = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PASSWORDWELRAVIA", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sPasswordWelravia = sClass


        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBSYSTEM", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sDbSystem = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBPASS", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sDbPass = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "DBWELRAVIA", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sDbWelravia = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSECODE", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicenseCode = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PROJECTCODE", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sProjectCode = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "PROJECTNAME", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sProjectName = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSEOBJECTID", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicenseObjectId = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/CONNECTIONSTRINGS", "LICENSESERIAL", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicenseSerial = sClass

        ' Must come after the DB names and the Pass and Welravia fields are loaded: private_Save
        ' builds the strings from them and fills the blank server groups. It does not touch the
        ' license fields read below.
        Me.private_Save()

        sClass = Me.GetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "SERVER", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicenseServer = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "USERNAME", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicenseUsername = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "PASSWORD", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sLicensePassword = sClass

        sClass = Me.GetXMLValue("CONFIGSISTEMA/LICENSEDATABASE", "DBLICENSE", String.Empty)
        sClass = Me.Desencript_New(sClass)
        sDbLicense = sClass

        ' This uses the same formula as the license setters. It is built here because the fields
        ' were assigned without those setters.
        sLicenseConnectionString = "Persist Security Info=False;Data Source=" & sLicenseServer.Trim & ";User ID=" & sLicenseUsername.Trim & ";Password=" & sLicensePassword.Trim & ";Initial Catalog=" & sDbLicense.Trim

    End Sub

    Private Function Encript_New(ByVal Value As String) As String
        Dim rVal As String
        ' Every argument must match the ones in Desencript_New. Otherwise values written by Save
        ' cannot be read back and load as empty.
        rVal = Components.CLS_AES.Encrypt(Value, "<PASS_PHRASE>", "<SALT_VALUE>", "<HASH_ALGORITHM>", 2, "<INIT_VECTOR>", 256)
        Encript_New = rVal
    End Function

    Private Function Desencript_New(ByVal File As String) As String
        Dim sClass As String
        Dim rVal As String
        Try
            ' Any exception from Decrypt, such as text that is not valid ciphertext, is caught
            ' below and turns the value into an empty string instead of stopping the load.
            sClass = Components.CLS_AES.Decrypt(File, "<PASS_PHRASE>", "<SALT_VALUE>", "<HASH_ALGORITHM>", 2, "<INIT_VECTOR>", 256)
            rVal = sClass
            Desencript_New = rVal
        Catch Error1 As Exception
            Desencript_New = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Each character code below 128 is raised by 128 and each code above 128 is lowered by 128.
    ''' For example, code 65 becomes code 193. The ByVal copy is changed in place, so the caller's
    ''' variable keeps its value.
    ''' </summary>
    Private Function Encript(ByVal String_Encript As String) As String
        Dim I As Integer, Char_Ascii As String
        Char_Ascii = String.Empty
        For I = 1 To Len(String_Encript)
            If Asc(Mid(String_Encript, I, 1)) < 128 Then
                Char_Ascii = CStr(Asc(Mid(String_Encript, I, 1)) + 128)
            ElseIf Asc(Mid(String_Encript, I, 1)) > 128 Then
                Char_Ascii = CStr(Asc(Mid(String_Encript, I, 1)) - 128)
            End If
            Mid(String_Encript, I, 1) = Chr(CInt(Char_Ascii))
        Next I
        Return String_Encript
    End Function

    ''' <summary>
    ''' Never returns False; a failure always ends in an exception. The checks run in order (system,
    ''' then Pass, then Welravia) and stop at the first one that cannot connect.
    ''' </summary>
    Public Function VerifyConnectionToDatabases() As Boolean
        ' An exception thrown by SqlHelper.VerifyDatabaseConnection itself also lands in the Catch
        ' block and gets the same wrapping.
        Try
            Dim valError1 = Not SqlHelper.VerifyDatabaseConnection(Me.SystemConnectionString)
            If valError1 Then Throw New Exception("No es posible conectarse a la instancia del sistema (sql server).")
            Dim valError2 = Not SqlHelper.VerifyDatabaseConnection(Me.PassConnectionString)
            If valError2 Then Throw New Exception("No es posible conectarse a la instancia de Facturación Electrónica (sql server).")
            Dim valError3 = Not SqlHelper.VerifyDatabaseConnection(Me.WelraviaConnectionString)
            If valError3 Then Throw New Exception("No es posible conectarse a la instancia General(sql server).")
            Return True
        Catch ex As Exception
            ' The caller receives a plain Exception whose message embeds the specific failure. For
            ' example, an unreachable Pass database gives the general text followed by the
            ' Facturación Electrónica message.
            Dim valMessage = String.Format("Error, no es posible conectarse a la instancia necesaria de la base de datos. Descripción:{0}", ex.Message)
            Console.WriteLine(valMessage)
            Throw New Exception(valMessage)
        End Try
    End Function


End Class
End Namespace
