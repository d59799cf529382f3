' Creates the SQL Server databases a project uses, applies upgrade scripts to them, and reads rows
' of the Project table into CLS_ProjectInfo objects. The two creation methods run CREATE DATABASE
' over a server-level connection, poll the new database until it opens, and then run an optional
' setup script. They report failure to the user in a message box and return False instead of
' throwing. Each verification method comes in a credential form, which builds a connection string
' with SqlHelper.BuildSQLConnectionString and delegates, and a connection-string form that runs
' fixed scripts. Project lookups use the corporate Minetra connection string, and one mapper
' decrypts the stored connection details with CLS_AES.
Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Components
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace CHK_NET.DataLayer
''' <summary>
''' Has no fields, so calls share no state; each method opens and closes its own connections or
''' hands the connection string to helpers.
''' </summary>
Public Class CLS_Project
	''' <summary>
	''' Creates the database from the server's default connection, waits until it can be opened (three tries, a second apart),
	''' then runs InitialScript in it. An empty or Nothing script skips that last step.
	''' </summary>
	Public Function CreateProjectDatabase(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String, ByVal InitialScript As String) As Boolean
        ' Starts False and is set True only as the last step of the Try, so any exception leaves
        ' the result False.
        Dim bRetVal As Boolean
        Dim ConMaster As SqlConnection
        Dim Con As New SqlConnection
        Dim ConDb As New SqlConnection
        Dim UseSQLAuth As Boolean

		' Stays without a connection string until CREATE DATABASE succeeds, because the database
		' it points at does not exist before then.
		ConMaster = New SqlConnection
		' VB's string comparison treats Nothing as equal to String.Empty, so both an empty and a
		' Nothing user name select integrated security.
		UseSQLAuth = (UserName <> String.Empty)

        If UseSQLAuth Then
			' Con names no database, so it opens in the login's default database, where CREATE
			' DATABASE can run; Connection Timeout=0 makes opening wait indefinitely.
			Con.ConnectionString = String.Format("server={0};user id={1};password={2};Connection Timeout=0", Server, UserName, Password)
			ConDb.ConnectionString = String.Format("server={0};user id={1};password={2};database={3};Connection Timeout=0", Server, UserName, Password, Database)
        Else
            ' The integrated-security strings set no Connection Timeout, so the SqlClient default
            ' applies on this path.
            Con.ConnectionString = String.Format("server={0};Integrated Security=True;asynchronous processing=true", Server)
            ConDb.ConnectionString = String.Format("Initial Catalog={0};Data Source={1};Integrated Security=True;asynchronous processing=True", Database, Server)
        End If
        Try
            Dim Cmd As New SqlCommand
            Cmd.Connection = Con
            Cmd.Connection.Open()
            ' QuoteIdentifier wraps the name in brackets and doubles any closing bracket, so a
            ' name like My]Db becomes [My]]Db] and stays a single identifier.
            Cmd.CommandText = String.Format("CREATE DATABASE {0}", New SqlCommandBuilder().QuoteIdentifier(Database))
            Cmd.ExecuteNonQuery()
            Cmd.Connection.Close()
			If UseSQLAuth Then
				' Despite its name, ConMaster targets the new database itself, using the same
				' string as ConDb.
				ConMaster.ConnectionString = String.Format("server={0};user id={1};password={2};database={3};Connection Timeout=0", Server, UserName, Password, Database)
			Else
				ConMaster.ConnectionString = String.Format("Initial Catalog={0};Data Source={1};Integrated Security=True;asynchronous processing=True", Database, Server)
			End If

			' Polls until the new database accepts a connection, so the initial script never runs
			' against a database that is not yet reachable. A failed attempt is retried a second
			' later; the third failure is raised and the creation reports False.
			Dim Tries As Integer
			Do
                Try
                    ConMaster.Open()
                    ConMaster.Close()
                    Exit Do
                Catch ex As Exception
                    ConMaster.Close()
                    Tries += 1
                    ' Throw rethrows the original exception to the outer Catch, which shows it and
                    ' returns False. At most three opens are tried, with two one-second pauses
                    ' between them.
                    If Tries >= 3 Then Throw
                    System.Threading.Thread.Sleep(1000)
                Finally
					' Finally also runs when Exit Do leaves the loop, so the connection is never
					' left open whichever way the attempt ends.
					If ConMaster.State = ConnectionState.Open Then ConMaster.Close()
                End Try
            Loop

            ConMaster.Close()

            If Not String.IsNullOrEmpty(InitialScript) Then
                ' Reuses the same command object but switches it to ConDb, so the script runs
                ' inside the new database rather than the default one. The whole script is sent as
                ' one batch, so it must not contain GO separators.
                Cmd.Connection = ConDb
                Cmd.Connection.Open()
                Cmd.CommandText = InitialScript
                Cmd.ExecuteNonQuery()
                Cmd.Connection.Close()
            End If

			bRetVal = True
		Catch ex As Exception
			' Any failure, including CREATE DATABASE on a name that already exists, is shown as a
			' warning and swallowed; the caller sees only False.
			MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
		Finally
            ' ConMaster is not handled here because the polling loop already closes it on every
            ' path.
            If Con.State = ConnectionState.Open Then Con.Close()
            If ConDb.State = ConnectionState.Open Then ConDb.Close()
        End Try

        Return bRetVal

    End Function

    ''' <summary>
    ''' Follows the same steps as CreateProjectDatabase, with the integrated-security connection
    ''' strings fixed and no user credentials.
    ''' </summary>
    Public Function CreateProjectDatabaseWithWindowsAuth(ByVal Server As String, ByVal Database As String, ByVal InitialScript As String) As Boolean
        Dim bRetVal As Boolean
        Dim ConMaster As SqlConnection
        Dim Con As New SqlConnection
        Dim ConDb As New SqlConnection

		ConMaster = New SqlConnection
        Con.ConnectionString = String.Format("server={0};Integrated Security=True;asynchronous processing=true", Server)
        ConDb.ConnectionString = String.Format("Initial Catalog={0};Data Source={1};Integrated Security=True;asynchronous processing=True", Database, Server)

        Try

            Dim Cmd As New SqlCommand
            Cmd.Connection = Con
            Cmd.Connection.Open()
            Cmd.CommandText = String.Format("CREATE DATABASE {0}", New SqlCommandBuilder().QuoteIdentifier(Database))
            Cmd.ExecuteNonQuery()
            Cmd.Connection.Close()

            ConMaster.ConnectionString = String.Format("Initial Catalog={0};Data Source={1};Integrated Security=True;asynchronous processing=True", Database, Server)

            ' Same poll as above: three failed opens, with one second between them, send the last
            ' error to the outer Catch.
            Dim Tries As Integer
            Do
                Try
                    ConMaster.Open()
                    ConMaster.Close()
                    Exit Do
                Catch ex As Exception
                    ConMaster.Close()
                    Tries += 1
                    If Tries >= 3 Then Throw
                    System.Threading.Thread.Sleep(1000)
                Finally
                    If ConMaster.State = ConnectionState.Open Then ConMaster.Close()
                End Try
            Loop

            ConMaster.Close()

            ' An empty or Nothing script skips this step, so the method then only creates the
            ' database and checks that it opens.
            If Not String.IsNullOrEmpty(InitialScript) Then
                Cmd.Connection = ConDb
                Cmd.Connection.Open()
                Cmd.CommandText = InitialScript
                Cmd.ExecuteNonQuery()
                Cmd.Connection.Close()
            End If

			bRetVal = True
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
		Finally
			If Con.State = ConnectionState.Open Then Con.Close()
			If ConDb.State = ConnectionState.Open Then ConDb.Close()
		End Try

		Return bRetVal

	End Function

#Region "Ebook"
	''' <summary>
	''' Any error, whether from building the string or from the inner overload, is rewrapped. An
	''' inner failure therefore carries the prefix twice, and only its message text survives, since
	''' no InnerException is attached.
	''' </summary>
	Public Function EbookVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
		Dim ConnectionString As String
		Try
			ConnectionString = SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database)
			EbookVerificationScript(ConnectionString)
			Return True
		Catch ex As Exception
			Dim msg As String = String.Format("Error al actualizar Ebook {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

	''' <summary>
	''' Runs six scripts from Constant, one after another in this fixed order. The first failure
	''' stops the sequence, and no transaction is opened here, so the scripts that already ran stay
	''' applied.
	''' </summary>
	Public Function EbookVerificationScript(ByVal ConnectionString As String) As Boolean
		Try
			Dim _strScriptSql As String
			_strScriptSql = Constant.BDCurrentVersion
            SQLDisconectedSchema.ExecuteNonQuery(_strScriptSql, ConnectionString, 999)
            SQLDisconectedSchema.ExecuteNonQuery(Constant.InitialScriptSecuritySeg, ConnectionString, 999)
            SQLDisconectedSchema.ExecuteNonQuery(Constant.InitialScriptUserManagement, ConnectionString, 999)
            SQLDisconectedSchema.ExecuteNonQuery(Constant.InitialScriptSecuritysegCharge, ConnectionString, 999)
            SQLDisconectedSchema.ExecuteNonQuery(Constant.SqlUpdateTableFileAttachment, ConnectionString, 999)
            SQLDisconectedSchema.ExecuteNonQuery(Constant.SqlUpdateTableAppSettings, ConnectionString, 999)
			Return True
		Catch ex As Exception
			Dim msg As String = String.Format("Error al actualizar Ebook {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

	''' <summary>
	''' Unlike its siblings, neither overload catches anything, so errors reach the caller
	''' unchanged.
	''' </summary>
	Public Function FinaleBookVerificationStruct(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
		Dim ConnectionString As String
		ConnectionString = SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database)
		Return FinaleBookVerificationStruct(ConnectionString)
	End Function

	Public Function FinaleBookVerificationStruct(ByVal Connectionstring As String) As Boolean
		' Gets the schema script from CLS_ProceduresDbDAL and runs it through the two-argument
		' ExecuteNonQuery overload.
		Dim Sql As String = CLS_ProceduresDbDAL.UpdateTableShema()
		SQLDisconectedSchema.ExecuteNonQuery(Sql, Connectionstring)
		Return True
	End Function
#End Region

#Region "Welravia"
	Public Function WelraviaVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
		Dim ConnectionString As String
		Try
			ConnectionString = SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database)
			WelraviaVerificationScript(ConnectionString)
			Return True
		Catch ex As Exception
			' The message says Ebook even on this Welravia path.
			Dim msg As String = String.Format("Error al actualizar Ebook {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

	''' <summary>
	''' Runs the config table script first. Only when img/SpectrumLogo.gif exists does it seed the
	''' logo in two places; a relative path like this is resolved against the process's current
	''' directory.
	''' </summary>
	Public Function WelraviaVerificationScript(ByVal ConnectionString As String) As Boolean
		Try
            SQLDisconectedSchema.ExecuteNonQuery(Constant.SqlUpdateTableWelraviaConfig, ConnectionString, 99)
            If File.Exists("img/SpectrumLogo.gif") Then

                Dim cfg As New LORVAVEX.MINETRA.CoreFoundation.Welravia.DataLayer.CLS_CONFIG99
				cfg.ConnectionString = ConnectionString
				Dim ConfigLogo As Byte() = cfg.GetLogoFileData()

				' Writes the logo only when none is stored yet, so a logo that is already set is
				' never overwritten on reruns.
				If ConfigLogo Is Nothing OrElse ConfigLogo.Length <= 0 Then
                    Dim cfgLogo As LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo = cfg.GetConfig(String.Empty)
                    ' Requires a config row with a positive Id. When there is none, nothing is
                    ' written; no new config row is created here.
                    If cfgLogo IsNot Nothing AndAlso cfgLogo.Id > 0 Then
                        cfgLogo.LogoFileData = CLS_FileAccess.GetFileAsByteArray("img/SpectrumLogo.gif")
						cfg.Update(cfgLogo)
					End If
				End If

				' The attachment step is skipped when the global CONFIG or its
				' SystemConnectionString is missing or empty.
				If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
	                Dim fileBr As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_FileAttach
					Dim filea As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo = fileBr.GetFileAttach(CONSTANT.ProgramSecImage, 1, False)
	                ' Inserts only when the lookup returns Nothing or a record with Id 0 or less.
	                ' A non-Nothing result is reused and filled in rather than replaced.
	                If filea Is Nothing OrElse filea.Id <= 0 Then
	                    If filea Is Nothing Then filea = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo
	                    filea.AttachDate = Now
	                    filea.ContentType = "image/gif"
	                    filea.FileData = CLS_FileAccess.GetFileAsByteArray("img/SpectrumLogo.gif")
	                    filea.FileName = "SpectrumLogo.gif"
	                    ' Takes the size from the bytes actually read, so FileSize always matches
	                    ' FileData.
	                    filea.FileSize = filea.FileData.Length
	                    ' Uses the same program section and IdSec of 1 that the GetFileAttach call
	                    ' above looks up.
	                    filea.IdSec = 1
	                    filea.ProgramSec = CONSTANT.ProgramSecImage
	                    fileBr.Insert(filea)
	                End If
	            End If
			End If
			Return True
		Catch ex As Exception
			Dim msg As String = String.Format("Error al actualizar Ebook {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

#End Region


	Public Function PassVerificationScript(ByVal Server As String, ByVal Database As String, ByVal UserName As String, ByVal Password As String) As Boolean
		Dim ConnectionString As String
		Try
			ConnectionString = SqlHelper.BuildSQLConnectionString(Server, UserName, Password, Database)
			PassVerificationScript(ConnectionString)
			Return True
		Catch ex As Exception
			Dim msg As String = String.Format("Error al actualizar Password {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

	''' <summary>
	''' Runs the single script that creates the password comment table; errors are wrapped like the
	''' other verification methods, here with a Password prefix.
	''' </summary>
	Public Function PassVerificationScript(ByVal ConnectionString As String) As Boolean
		Try
            SQLDisconectedSchema.ExecuteNonQuery(Constant.SqlCreateTablePassComment, ConnectionString)
            Return True
		Catch ex As Exception
			Dim msg As String = String.Format("Error al actualizar Password {0}", ex.Message)
			Console.WriteLine(msg)
			Throw New Exception(msg)
		End Try
	End Function

	''' <summary>
	''' Copies columns as stored, without decryption. A missing column or a DBNull value makes a
	''' cast throw, and that error is replaced by one generic resource message that does not name
	''' the column.
	''' </summary>
	Public Function GetEntityObject(ByVal row As DataRow) As CLS_ProjectInfo
		Dim projectInfo As New CLS_ProjectInfo
		Try
			With projectInfo
				.Id = CInt(row.Item("Id"))
				.ConfigurationName = CStr(row.Item("ConfigurationName"))
				.ProjectKey = CStr(row.Item("ProjectKey"))
				.CreationDate = CDate(row.Item("CreationDate"))
				.EbookDatabase = CStr(row.Item("EbookDatabase"))
				.EbookPassword = CStr(row.Item("EbookPassword"))
				.EbookServer = CStr(row.Item("EbookServer"))
				.EbookUser = CStr(row.Item("EbookUser"))
				' The Pass* columns map to the Password* properties, so the column and property
				' names differ on these four fields.
				.PasswordDatabase = CStr(row.Item("PassDatabase"))
				.PasswordPassword = CStr(row.Item("PassPassword"))
				.PasswordServer = CStr(row.Item("PassServer"))
				.PasswordUser = CStr(row.Item("PassUser"))
				.WelraviaDatabase = CStr(row.Item("WelraviaDatabase"))
				.WelraviaPassword = CStr(row.Item("WelraviaPassword"))
				.WelraviaServer = CStr(row.Item("WelraviaServer"))
				.WelraviaUser = CStr(row.Item("WelraviaUser"))
				.MinetraDatabase = CStr(row.Item("MinetraDatabase"))
				.MinetraPassword = CStr(row.Item("MinetraPassword"))
				.MinetraServer = CStr(row.Item("MinetraServer"))
				.MinetraUser = CStr(row.Item("MinetraUser"))
				.LicenseSerial = CStr(row.Item("LicenseSerial"))
				.LicenseObjectId = CStr(row.Item("LicenseObjectId"))
				.Exe_Version = CStr(row.Item("Exe_Version"))
				.Consecutivo = CInt(row.Item("Consecutivo"))
			End With
		Catch ex As Exception
			Throw New Exception(SharedResource.FillingProjectInfoObjectError)
		End Try

		Return projectInfo
	End Function

	Public Function UpdateVersion(ByVal ProjectId As Integer, ByVal Version As String) As Integer
		Try
			Dim strSql As New StringBuilder("UPDATE [Project] SET ")
			' Doubles single quotes, so 1.0'b is written as '1.0''b', and a Nothing version is
			' stored as an empty string. ProjectId is an Integer and is inserted unquoted.
			strSql.AppendFormat("Exe_Version='{0}' ", If(Version, String.Empty).Replace("'", "''"))
			strSql.AppendFormat("WHERE Id = {0}", ProjectId)
			Return SqlHelper.ExecuteNonQuery(strSql.ToString, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
		Catch ex As Exception
			Throw New Exception(String.Format("El sistema presento el siguiente error al actualizar la versión del proyecto {0}", ex.Message))
		End Try
	End Function

	''' <summary>
	''' Returns an empty list, not Nothing, when no project has the given serial. A Nothing serial
	''' searches for an empty LicenseSerial.
	''' </summary>
	Public Function GetProjects(ByVal SerialKey As String) As List(Of CLS_ProjectInfo)
		Try

			Dim dt As DataTable
			Dim projects As New List(Of CLS_ProjectInfo)
			Dim strSql As New StringBuilder
			strSql.AppendFormat("SELECT * FROM [Project] WHERE {0}='{1}' ORDER BY {0} ASC", "LicenseSerial", If(SerialKey, String.Empty).Replace("'", "''"))

			dt = SqlHelper.ExecuteDatatable(strSql.ToString, [GLOBAL].CONFIG_CORP.DbMinetraConnectionString)
			If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
				For Each row As DataRow In dt.Rows
					' Uses the decrypting mapper, so callers receive the server, database, user
					' and password fields in plain text.
					projects.Add(GetEntityObjectDecrypt(row))
				Next
			End If

			Return projects
		Catch ex As Exception
			Throw New Exception(String.Format(SharedResource.GettingProjects, ex.Message))
		End Try
	End Function

	''' <summary>
	''' Reads the same columns as GetEntityObject but decrypts the sixteen connection fields, four
	''' for each of the Ebook, Pass, Welravia and Minetra groups. A decryption failure ends in the
	''' same generic error as a bad cast.
	''' </summary>
	Public Function GetEntityObjectDecrypt(ByVal row As DataRow) As CLS_ProjectInfo
		Dim projectInfo As New CLS_ProjectInfo
		Try
			With projectInfo
				.Id = CInt(row.Item("Id"))
				.ConfigurationName = CStr(row.Item("ConfigurationName"))
				.ProjectKey = CStr(row.Item("ProjectKey"))
				.CreationDate = CDate(row.Item("CreationDate"))
				.EbookDatabase = CLS_AES.Decrypt(CStr(row.Item("EbookDatabase")))
				.EbookPassword = CLS_AES.Decrypt(CStr(row.Item("EbookPassword")))
				.EbookServer = CLS_AES.Decrypt(CStr(row.Item("EbookServer")))
				.EbookUser = CLS_AES.Decrypt(CStr(row.Item("EbookUser")))
				.PasswordDatabase = CLS_AES.Decrypt(CStr(row.Item("PassDatabase")))
				.PasswordPassword = CLS_AES.Decrypt(CStr(row.Item("PassPassword")))
				.PasswordServer = CLS_AES.Decrypt(CStr(row.Item("PassServer")))
				.PasswordUser = CLS_AES.Decrypt(CStr(row.Item("PassUser")))
				.WelraviaDatabase = CLS_AES.Decrypt(CStr(row.Item("WelraviaDatabase")))
				.WelraviaPassword = CLS_AES.Decrypt(CStr(row.Item("WelraviaPassword")))
				.WelraviaServer = CLS_AES.Decrypt(CStr(row.Item("WelraviaServer")))
				.WelraviaUser = CLS_AES.Decrypt(CStr(row.Item("WelraviaUser")))
				.MinetraDatabase = CLS_AES.Decrypt(CStr(row.Item("MinetraDatabase")))
				.MinetraPassword = CLS_AES.Decrypt(CStr(row.Item("MinetraPassword")))
				.MinetraServer = CLS_AES.Decrypt(CStr(row.Item("MinetraServer")))
				.MinetraUser = CLS_AES.Decrypt(CStr(row.Item("MinetraUser")))
				.LicenseSerial = CStr(row.Item("LicenseSerial"))
				.LicenseObjectId = CStr(row.Item("LicenseObjectId"))
				.Exe_Version = CStr(row.Item("Exe_Version"))
				.Consecutivo = CInt(row.Item("Consecutivo"))
			End With
		Catch ex As Exception
			Throw New Exception(SharedResource.FillingProjectInfoObjectError)
		End Try

		Return projectInfo
	End Function

End Class
End Namespace
