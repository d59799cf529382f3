' Reads and writes the application's configuration record in a SQL Server table, using SqlHelper
' for most reads and plain SqlCommand objects for inserts and updates. The constructor copies
' ConnectionString from PROCNASA.GLOBAL.CONFIG, and every method reads that property at call time,
' so it must be set before any data call. The three GetConfig overloads form a chain: the
' user-name overload filters by UserName and falls back to the parameterless overload, which takes
' the first row of the table, and both hand that row to the DataRow overload that maps columns
' onto a CLS_WelraviaConfigurationInfo. Insert and Update add the optional Image and LogoFileData
' blobs to the statement only when they are not Nothing. Further methods fetch each blob on its
' own and read or set the option type and the last production project.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess

Namespace Welravia.DataLayer

    ''' <summary>
    ''' The only state is ConnectionString; Insert and Update each create, close and dispose their
    ''' own SqlConnection, so one instance can serve repeated calls.
    ''' </summary>
    Public Class CLS_CONFIG99

        ''' <summary>
        ''' When PROCNASA.GLOBAL.CONFIG is Nothing, ConnectionString stays Nothing and the caller
        ''' must assign it before calling any other member.
        ''' </summary>
        Public Sub New()
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing Then
                ConnectionString = PROCNASA.GLOBAL.CONFIG.WelraviaConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Read afresh by each method, so changing it after construction points later calls at
        ''' another database.
        ''' </summary>
        Public Property ConnectionString As String

        ''' <summary>
        ''' Returns a mapped object for the first row the unfiltered SELECT yields, or Nothing when
        ''' SqlHelper returns no table or the table has no rows; with no ORDER BY, the row picked
        ''' when several exist is whatever the server returns first.
        ''' </summary>
        Public Function GetConfig() As CLS_WelraviaConfigurationInfo
            Dim dtConfig As DataTable
            Dim sql As String
            Dim itf As CLS_WelraviaConfigurationInfo = Nothing
            Try
                ' Image and LogoFileData are selected here, but GetConfig(Row) does not read them;
                ' callers get the blobs from GetImageData and GetLogoFileData.
                sql = $"SELECT [ConfigurationId],[UserName],[ClientName],[ClientAddress],[RazonSocial],[Image],[ImageName],[LogoFileData],[LogoFileName],[SmtpServer],[SmtpPort],[SmtpLogin],[SmtpPass],[SmtpSSL],[AdministratorEmail],[BackupNotification],[BackupNotificationDays],[BackupDirectory],[BackupFrecuency],[IsProxy],[ProxyServer],[ProxyPort],[ProxyDomain],[ProxyLogin],[ProxyPass],[IsTraining],[LastProductionProjectId],[ConfigurationOptionId] FROM [{TABLE_NAME_CONFIG}]"
                dtConfig = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                ' Both tests are needed: a Nothing table or zero rows leaves itf as Nothing, which
                ' is what the method returns.
                If dtConfig IsNot Nothing AndAlso dtConfig.Rows.Count > 0 Then
                    itf = GetConfig(dtConfig.Rows(0))
                End If
            Catch ex As Exception
                System.Console.WriteLine("Se genero un error en GetTipoEstructura: " & ex.Message)
                ' The caller receives the same exception object that was caught, not a wrapper,
                ' unlike GetConfig(Row), which wraps failures in a new Exception.
                Throw ex
            End Try
            Return itf
        End Function

        ''' <summary>
        ''' Looks up the row whose UserName equals the argument and falls back to GetConfig() when
        ''' the name is Nothing, empty or unmatched; for example, a name with no row returns the
        ''' first row of the table, so a caller can only tell a fallback from a match by checking
        ''' the returned UserName.
        ''' </summary>
        Public Function GetConfig(UserName As String) As CLS_WelraviaConfigurationInfo
            Dim HasUserName As Boolean
            Dim sql As String
            Dim itf As CLS_WelraviaConfigurationInfo = Nothing
            Dim dtConfig As DataTable
            Try
                ' String.IsNullOrEmpty treats Nothing and "" alike; a name of only spaces still
                ' counts as present and is searched for literally.
                HasUserName = Not String.IsNullOrEmpty(UserName)
                If HasUserName = True Then
                    ' NameOf(UserName) yields the text UserName, which is also the column name, so
                    ' renaming the parameter would change the SQL; doubling single quotes keeps
                    ' the value inside the literal, e.g. a'b is sent as 'a''b'.
                    sql = $"SELECT [ConfigurationId],[UserName],[ClientName],[ClientAddress],[RazonSocial],[ImageName],[LogoFileName],[SmtpServer],[SmtpPort],[SmtpLogin],[SmtpPass],[SmtpSSL],[AdministratorEmail],[BackupNotification],[BackupNotificationDays],[BackupDirectory],[BackupFrecuency],[IsProxy],[ProxyServer],[ProxyPort],[ProxyDomain],[ProxyLogin],[ProxyPass],[IsTraining],[LastProductionProjectId],[ConfigurationOptionId] FROM [{TABLE_NAME_CONFIG}] WHERE [{NameOf(UserName)}] = '{UserName.Replace("'", "''")}'"
                    dtConfig = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If dtConfig IsNot Nothing AndAlso dtConfig.Rows.Count > 0 Then
                        itf = GetConfig(dtConfig.Rows(0))
                    Else
                        ' A name with no matching row goes to the unfiltered query rather than
                        ' returning Nothing.
                        itf = GetConfig()
                    End If
                Else
                    itf = GetConfig()
                End If
            Catch ex As Exception
                System.Console.WriteLine("Se genero un error en GetTipoEstructura: " & ex.Message)
                Throw ex
            End Try
            Return itf
        End Function

        ''' <summary>
        ''' Maps one row onto a new CLS_WelraviaConfigurationInfo by column name, so the row must
        ''' carry every column read below; a Nothing row or any failure (missing column, bad
        ''' conversion) is logged and rethrown as a new Exception that keeps only the message text.
        ''' </summary>
        Public Function GetConfig(Row As DataRow) As CLS_WelraviaConfigurationInfo
            Dim itf As CLS_WelraviaConfigurationInfo = Nothing
            Dim HasRow As Boolean

            Try
                HasRow = Row IsNot Nothing
                If HasRow = True Then
                    Dim oItfNew As New CLS_WelraviaConfigurationInfo()
                    With oItfNew
                        ' When ConfigurationId is NULL, Id keeps whatever default the new object
                        ' gives it.
                        If Not IsDBNull(Row("ConfigurationId")) Then .Id = Row("ConfigurationId")
                        ' ToString on DBNull gives an empty string, so NULL text columns map to ""
                        ' rather than Nothing.
                        .ClientName = Row("ClientName").ToString().Trim
                        .ClientAddress = Row("ClientAddress").ToString().Trim
                        .RazonSocial = Row("RazonSocial").ToString().Trim
                        ' ImageName is assigned only when non-blank, so a NULL or blank column
                        ' leaves the object's default, which may be Nothing.
                        If Row("ImageName").ToString().Trim <> String.Empty Then .ImageName = Row("ImageName").ToString().Trim
                        .SmtpServer = Row("SmtpServer").ToString().Trim
                        ' IIf evaluates both arguments, but on the NULL path the DBNull value is
                        ' discarded and the port becomes 0.
                        .SmtpPort = IIf(Not IsDBNull(Row("SmtpPort")), Row("SmtpPort"), 0)
                        .SmtpLogin = Row("SmtpLogin").ToString().Trim
                        .SmtpPass = Row("SmtpPass").ToString().Trim
                        ' AndAlso stops at the IsDBNull test, so a NULL never reaches the
                        ' late-bound comparison; only a value equal to "1" gives True.
                        .SmtpSSL = If(Not IsDBNull(Row("SmtpSSL")) AndAlso Row("SmtpSSL") = "1", True, False)
                        .AdministratorEmail = Row("AdministratorEmail").ToString().Trim
                        ' Compared with the integer 1, matching Insert and Update, which store
                        ' this flag as 1 or 0, so True round-trips as 1 and back to True.
                        .BackupNotification = If(Not IsDBNull(Row("BackupNotification")) AndAlso Row("BackupNotification") = 1, True, False)
                        .BackupNotificationDays = IIf(Not IsDBNull(Row("BackupNotificationDays")), Row("BackupNotificationDays"), 0)
                        .BackupDirectory = Row("BackupDirectory").ToString().Trim
                        ' BackupFrecuency must hold a number: a NULL turns into "" through
                        ' ToString, CInt rejects it, and the whole mapping fails through the Catch
                        ' below.
                        .BackupFrecuency = CInt(Row("BackupFrecuency").ToString().Trim)
                        If Row("LogoFileName").ToString().Trim <> String.Empty Then .LogoFileName = Row("LogoFileName").ToString().Trim
                        .IsProxy = If(Not IsDBNull(Row("IsProxy")) AndAlso Row("IsProxy") = "1", True, False)
                        .ProxyServer = Row("ProxyServer").ToString().Trim
                        ' A NULL proxy port becomes 80, whereas a NULL SMTP port becomes 0.
                        .ProxyPort = IIf(Not IsDBNull(Row("ProxyPort")), Row("ProxyPort"), 80)
                        .ProxyDomain = Row("ProxyDomain").ToString().Trim
                        .ProxyLogin = Row("ProxyLogin").ToString().Trim
                        .ProxyPass = Row("ProxyPass").ToString().Trim
                        ' ConfigurationOptionId lands in OptionTypeId and, like BackupFrecuency,
                        ' must be numeric or the mapping fails.
                        .OptionTypeId = CInt(Row("ConfigurationOptionId").ToString().Trim)
                        .IsTraining = If(Not IsDBNull(Row("IsTraining")) AndAlso Row("IsTraining") = "1", True, False)
                        ' A NULL LastProductionProjectId leaves the property at its default.
                        Dim _result_LastProductionProjectId = Not IsDBNull(Row("LastProductionProjectId"))
                        If _result_LastProductionProjectId = True Then
                            .LastProductionProjectId = Row("LastProductionProjectId")
                        End If
                        .UserName = Row("UserName").ToString().Trim
                    End With
                    itf = oItfNew

                Else
                    ' Thrown inside the Try, so the Catch rewraps it; the caller sees "Se genero
                    ' un error en Insert: " followed by this text.
                    Throw New Exception("No se puede insertar un objeto NULL en la tabla de configuración")
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("Se genero un error en Insert: {0}", ex.Message)
                System.Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try
            Return itf
        End Function

        ''' <summary>
        ''' Writes a new row and returns ExecuteNonQuery's count of affected rows; ConfigurationId
        ''' is neither written nor returned, so a caller needing the new id must read it back.
        ''' </summary>
        Public Function Insert(ConfigurationInfo As CLS_WelraviaConfigurationInfo) As Integer
            Dim cnn As SqlConnection = Nothing
            Dim cmd As SqlCommand = Nothing
            Try
                cnn = New SqlConnection(ConnectionString)
                cnn.Open()
                cmd = New SqlCommand
                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text
                    ' TABLE_NAME_CONFIG is concatenated first and the four slots filled
                    ' afterwards; e.g. with Image set and LogoFileData Nothing, {0} becomes
                    ' ",[Image]" and {2} ",@Image" while {1} and {3} stay empty, and column and
                    ' value lists stay aligned because each pair tests the same property.
                    .CommandText = String.Format("INSERT INTO [" & TABLE_NAME_CONFIG & "] ([ClientName],[ClientAddress],[RazonSocial],[ImageName]{0},[SmtpServer],[SmtpPort],[SmtpLogin],[SmtpPass],[SmtpSSL],[AdministratorEmail],[BackupNotification],[BackupNotificationDays],[BackupDirectory],[BackupFrecuency],[IsProxy],[ProxyServer],[ProxyPort],[ProxyDomain],[ProxyLogin],[ProxyPass],[IsTraining],[LastProductionProjectId],[UserName],[ConfigurationOptionId],[LogoFileName]{1}) VALUES (@ClientName,@ClientAddress,@RazonSocial,@ImageName{2},@SmtpServer,@SmtpPort,@SmtpLogin,@SmtpPass,@SmtpSSL,@AdministratorEmail,@BackupNotification,@BackupNotificationDays,@BackupDirectory,@BackupFrecuency,@IsProxy,@ProxyServer,@ProxyPort,@ProxyDomain,@ProxyLogin,@ProxyPass,@IsTraining,@LastProductionProjectId,@ConfigUserName,@ConfigurationOptionId,@LogoFileName{3})",
                        IIf(ConfigurationInfo.Image IsNot Nothing, ",[Image]", String.Empty),
                        IIf(ConfigurationInfo.LogoFileData IsNot Nothing, ",[LogoFileData]", String.Empty),
                        IIf(ConfigurationInfo.Image IsNot Nothing, ",@Image", String.Empty),
                        IIf(ConfigurationInfo.LogoFileData IsNot Nothing, ",@LogoFileData", String.Empty))

                    ' Parameters are looked up by name, so the order they are added need not match
                    ' the column order in the statement.
                    .Parameters.Add(New SqlClient.SqlParameter("@ClientName", SqlDbType.NVarChar, 150, "ClientName"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ClientAddress", SqlDbType.NVarChar, 150, "ClientAddress"))
                    .Parameters.Add(New SqlClient.SqlParameter("@RazonSocial", SqlDbType.NVarChar, 150, "RazonSocial"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ImageName", SqlDbType.NVarChar, 150, "ImageName"))
                    ' Added under the same test that placed @Image in the statement, so
                    ' placeholder and parameter always appear together.
                    If ConfigurationInfo.Image IsNot Nothing Then .Parameters.Add(New SqlClient.SqlParameter("@Image", SqlDbType.VarBinary, Integer.MaxValue, "Image"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpServer", SqlDbType.NVarChar, 100, "SmtpServer"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpPort", SqlDbType.Int, 100, "SmtpPort"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpLogin", SqlDbType.NVarChar, 50, "SmtpLogin"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpPass", SqlDbType.NVarChar, 50, "SmtpPass"))
                    .Parameters.Add(New SqlClient.SqlParameter("@AdministratorEmail", SqlDbType.NVarChar, 300, "AdministratorEmail"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupNotification", SqlDbType.Int, 100, "BackupNotification"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupNotificationDays", SqlDbType.Int, 100, "BackupNotificationDays"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupDirectory", SqlDbType.NVarChar, 100, "BackupDirectory"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupFrecuency", SqlDbType.Int, 100, "BackupFrecuency"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpSSL", SqlDbType.Bit, 100, "SmtpSSL"))
                    .Parameters.Add(New SqlClient.SqlParameter(String.Format("@{0}", "LogoFileName"), SqlDbType.NVarChar, 500, "LogoFileName"))
                    If ConfigurationInfo.LogoFileData IsNot Nothing Then .Parameters.Add(New SqlClient.SqlParameter(String.Format("@{0}", "LogoFileData"), SqlDbType.VarBinary, Integer.MaxValue, "LogoFileData"))
                    .Parameters.Add(New SqlClient.SqlParameter("@IsProxy", SqlDbType.Bit, 100, "IsProxy"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyServer", SqlDbType.NVarChar, 100, "ProxyServer"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyPort", SqlDbType.Int, 100, "ProxyPort"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyDomain", SqlDbType.NVarChar, 100, "ProxyDomain"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyLogin", SqlDbType.NVarChar, 50, "ProxyLogin"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyPass", SqlDbType.NVarChar, 50, "ProxyPass"))
                    .Parameters.Add(New SqlClient.SqlParameter("@IsTraining", SqlDbType.Bit, 100, "IsTraining"))
                    .Parameters.Add(New SqlClient.SqlParameter("@LastProductionProjectId", SqlDbType.Int, 100, "LastProductionProjectId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ConfigurationOptionId", SqlDbType.Int, 100, "ConfigurationOptionId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ConfigUserName", SqlDbType.NVarChar, 50, "UserName"))

                    ' Every value set here must be non-Nothing, because SqlClient treats a
                    ' parameter whose Value is Nothing as not supplied and the command then fails.
                    .Parameters("@ClientName").Value = ConfigurationInfo.ClientName
                    .Parameters("@ClientAddress").Value = ConfigurationInfo.ClientAddress
                    .Parameters("@RazonSocial").Value = ConfigurationInfo.RazonSocial
                    .Parameters("@ImageName").Value = ConfigurationInfo.ImageName
                    If ConfigurationInfo.Image IsNot Nothing Then .Parameters("@Image").Value = ConfigurationInfo.Image
                    .Parameters("@SmtpServer").Value = ConfigurationInfo.SmtpServer
                    .Parameters("@SmtpPort").Value = ConfigurationInfo.SmtpPort
                    .Parameters("@SmtpLogin").Value = ConfigurationInfo.SmtpLogin
                    .Parameters("@SmtpPass").Value = ConfigurationInfo.SmtpPass
                    .Parameters("@AdministratorEmail").Value = ConfigurationInfo.AdministratorEmail
                    ' Sent as 1 or 0 into an Int parameter, matching the = 1 test in
                    ' GetConfig(Row); SmtpSSL, IsProxy and IsTraining go as Booleans into Bit
                    ' parameters.
                    .Parameters("@BackupNotification").Value = IIf(ConfigurationInfo.BackupNotification, 1, 0)
                    .Parameters("@BackupNotificationDays").Value = ConfigurationInfo.BackupNotificationDays
                    .Parameters("@BackupDirectory").Value = ConfigurationInfo.BackupDirectory
                    .Parameters("@BackupFrecuency").Value = ConfigurationInfo.BackupFrecuency
                    .Parameters("@SmtpSSL").Value = ConfigurationInfo.SmtpSSL
                    .Parameters("@IsProxy").Value = ConfigurationInfo.IsProxy
                    .Parameters("@ProxyServer").Value = ConfigurationInfo.ProxyServer
                    .Parameters("@ProxyPort").Value = ConfigurationInfo.ProxyPort
                    .Parameters("@ProxyDomain").Value = ConfigurationInfo.ProxyDomain
                    .Parameters("@ProxyLogin").Value = ConfigurationInfo.ProxyLogin
                    .Parameters("@ProxyPass").Value = ConfigurationInfo.ProxyPass
                    .Parameters("@IsTraining").Value = ConfigurationInfo.IsTraining
                    .Parameters("@LastProductionProjectId").Value = ConfigurationInfo.LastProductionProjectId
                    .Parameters("@ConfigurationOptionId").Value = ConfigurationInfo.OptionTypeId
                    .Parameters("@ConfigUserName").Value = ConfigurationInfo.UserName
                    .Parameters(String.Format("@{0}", "LogoFileName")).Value = ConfigurationInfo.LogoFileName
                    If ConfigurationInfo.LogoFileData IsNot Nothing Then .Parameters(String.Format("@{0}", "LogoFileData")).Value = ConfigurationInfo.LogoFileData
                    ' The Return leaves through the Finally, so the connection is closed and
                    ' disposed before the count reaches the caller.
                    Return .ExecuteNonQuery()
                End With
            Catch ex As Exception
                Dim errMsg As String = String.Format("Se genero un error en Insert: {0}", ex.Message)
                ' The new exception keeps the message text but drops the original type and inner
                ' exception, and nothing is written to the console here.
                Throw New Exception(errMsg)
            Finally
                ' Each step is guarded because a failure can happen before either object exists,
                ' e.g. an invalid connection string makes the SqlConnection constructor throw and
                ' leaves both Nothing.
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Overwrites every listed column of the row whose ConfigurationId equals
        ''' ConfigurationInfo.Id and returns the affected-row count; 0 means no row had that id, and
        ''' no row is created.
        ''' </summary>
        Public Function Update(ConfigurationInfo As CLS_WelraviaConfigurationInfo) As Integer
            Dim cnn As SqlConnection = Nothing
            Dim cmd As SqlCommand = Nothing
            Try
                cnn = New SqlConnection(ConnectionString)
                cnn.Open()
                cmd = New SqlCommand
                With cmd
                    .Connection = cnn
                    .CommandType = CommandType.Text

                    ' Id is placed straight into the text, e.g. Id 3 gives WHERE [ConfigurationId]
                    ' = 3; a Nothing Image or LogoFileData leaves its SET clause out, so the
                    ' stored blob stays unchanged rather than being cleared.
                    .CommandText = String.Format("UPDATE [" & TABLE_NAME_CONFIG & "] SET [ClientName] = @ClientName,[ClientAddress] = @ClientAddress,[RazonSocial] = @RazonSocial,[ImageName] = @ImageName{0},[SmtpServer] = @SmtpServer,[SmtpPort] = @SmtpPort,[SmtpLogin] = @SmtpLogin,[SmtpPass] = @SmtpPass,[SmtpSSL] = @SmtpSSL,[AdministratorEmail] = @AdministratorEmail,[BackupNotification] = @BackupNotification,[BackupNotificationDays] = @BackupNotificationDays,[BackupDirectory] = @BackupDirectory,[BackupFrecuency] = @BackupFrecuency,[IsProxy] = @IsProxy,[ProxyServer] = @ProxyServer,[ProxyPort] = @ProxyPort,[ProxyDomain] = @ProxyDomain,[ProxyLogin] = @ProxyLogin,[ProxyPass] = @ProxyPass,[IsTraining] = @IsTraining,[LastProductionProjectId] = @LastProductionProjectId,[ConfigurationOptionId] = @ConfigurationOptionId,[UserName] = @ConfigUserName,[LogoFileName] = @LogoFileName{1} WHERE [ConfigurationId] = {2}",
                        IIf(ConfigurationInfo.Image IsNot Nothing, ",[Image] = @Image", String.Empty),
                        IIf(ConfigurationInfo.LogoFileData IsNot Nothing, ",[LogoFileData] = @LogoFileData", String.Empty),
                        ConfigurationInfo.Id)

                    .Parameters.Add(New SqlClient.SqlParameter("@ClientName", SqlDbType.NVarChar, 150, "ClientName"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ClientAddress", SqlDbType.NVarChar, 150, "ClientAddress"))
                    .Parameters.Add(New SqlClient.SqlParameter("@RazonSocial", SqlDbType.NVarChar, 150, "RazonSocial"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ImageName", SqlDbType.NVarChar, 150, "ImageName"))
                    If ConfigurationInfo.Image IsNot Nothing Then .Parameters.Add(New SqlClient.SqlParameter("@Image", SqlDbType.VarBinary, Integer.MaxValue, "Image"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpServer", SqlDbType.NVarChar, 100, "SmtpServer"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpPort", SqlDbType.Int, 100, "SmtpPort"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpLogin", SqlDbType.NVarChar, 50, "SmtpLogin"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpPass", SqlDbType.NVarChar, 50, "SmtpPass"))
                    .Parameters.Add(New SqlClient.SqlParameter("@AdministratorEmail", SqlDbType.NVarChar, 300, "AdministratorEmail"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupNotification", SqlDbType.Int, 100, "BackupNotification"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupNotificationDays", SqlDbType.Int, 100, "BackupNotificationDays"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupDirectory", SqlDbType.NVarChar, 100, "BackupDirectory"))
                    .Parameters.Add(New SqlClient.SqlParameter("@BackupFrecuency", SqlDbType.Int, 100, "BackupFrecuency"))
                    .Parameters.Add(New SqlClient.SqlParameter("@SmtpSSL", SqlDbType.Bit, 100, "SmtpSSL"))
                    .Parameters.Add(New SqlClient.SqlParameter(String.Format("@{0}", "LogoFileName"), SqlDbType.NVarChar, 500, "LogoFileName"))
                    If ConfigurationInfo.LogoFileData IsNot Nothing Then .Parameters.Add(New SqlClient.SqlParameter(String.Format("@{0}", "LogoFileData"), SqlDbType.VarBinary, Integer.MaxValue, "LogoFileData"))
                    .Parameters.Add(New SqlClient.SqlParameter("@IsProxy", SqlDbType.Bit, 100, "IsProxy"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyServer", SqlDbType.NVarChar, 100, "ProxyServer"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyPort", SqlDbType.Int, 100, "ProxyPort"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyDomain", SqlDbType.NVarChar, 100, "ProxyDomain"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyLogin", SqlDbType.NVarChar, 50, "ProxyLogin"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ProxyPass", SqlDbType.NVarChar, 50, "ProxyPass"))
                    .Parameters.Add(New SqlClient.SqlParameter("@IsTraining", SqlDbType.Bit, 100, "IsTraining"))
                    .Parameters.Add(New SqlClient.SqlParameter("@LastProductionProjectId", SqlDbType.Int, 100, "LastProductionProjectId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ConfigurationOptionId", SqlDbType.Int, 100, "ConfigurationOptionId"))
                    .Parameters.Add(New SqlClient.SqlParameter("@ConfigUserName", SqlDbType.NVarChar, 50, "UserName"))

                    ' The name-to-value wiring repeats Insert's, so a column added or renamed must
                    ' change here, in Insert and in GetConfig(Row) together.
                    .Parameters("@ClientName").Value = ConfigurationInfo.ClientName
                    .Parameters("@ClientAddress").Value = ConfigurationInfo.ClientAddress
                    .Parameters("@RazonSocial").Value = ConfigurationInfo.RazonSocial
                    .Parameters("@ImageName").Value = ConfigurationInfo.ImageName
                    If ConfigurationInfo.Image IsNot Nothing Then .Parameters("@Image").Value = ConfigurationInfo.Image
                    .Parameters("@SmtpServer").Value = ConfigurationInfo.SmtpServer
                    .Parameters("@SmtpPort").Value = ConfigurationInfo.SmtpPort
                    .Parameters("@SmtpLogin").Value = ConfigurationInfo.SmtpLogin
                    .Parameters("@SmtpPass").Value = ConfigurationInfo.SmtpPass
                    .Parameters("@AdministratorEmail").Value = ConfigurationInfo.AdministratorEmail
                    .Parameters("@BackupNotification").Value = IIf(ConfigurationInfo.BackupNotification, 1, 0)
                    .Parameters("@BackupNotificationDays").Value = ConfigurationInfo.BackupNotificationDays
                    .Parameters("@BackupDirectory").Value = ConfigurationInfo.BackupDirectory
                    .Parameters("@BackupFrecuency").Value = ConfigurationInfo.BackupFrecuency
                    .Parameters("@SmtpSSL").Value = ConfigurationInfo.SmtpSSL
                    .Parameters("@IsProxy").Value = ConfigurationInfo.IsProxy
                    .Parameters("@ProxyServer").Value = ConfigurationInfo.ProxyServer
                    .Parameters("@ProxyPort").Value = ConfigurationInfo.ProxyPort
                    .Parameters("@ProxyDomain").Value = ConfigurationInfo.ProxyDomain
                    .Parameters("@ProxyLogin").Value = ConfigurationInfo.ProxyLogin
                    .Parameters("@ProxyPass").Value = ConfigurationInfo.ProxyPass
                    .Parameters("@IsTraining").Value = ConfigurationInfo.IsTraining
                    .Parameters("@LastProductionProjectId").Value = ConfigurationInfo.LastProductionProjectId
                    .Parameters("@ConfigurationOptionId").Value = ConfigurationInfo.OptionTypeId
                    .Parameters("@ConfigUserName").Value = ConfigurationInfo.UserName
                    .Parameters(String.Format("@{0}", "LogoFileName")).Value = ConfigurationInfo.LogoFileName
                    If ConfigurationInfo.LogoFileData IsNot Nothing Then .Parameters(String.Format("@{0}", "LogoFileData")).Value = ConfigurationInfo.LogoFileData
                    ' As in Insert, the Finally runs before this count is returned.
                    Return .ExecuteNonQuery()

                End With
            Catch ex As Exception
                Dim errMsg As String = String.Format("Se genero un error en Update: {0}", ex.Message)
                Throw New Exception(errMsg)
            Finally
                If cnn IsNot Nothing Then cnn.Close()
                If cmd IsNot Nothing Then cmd.Dispose()
                If cnn IsNot Nothing Then cnn.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns the Image blob of the first row, or Nothing when there is no table, no row or a
        ''' NULL column.
        ''' </summary>
        Public Function GetImageData() As Byte()
            Dim dtConfig As DataTable
            Dim ImageData As Byte() = Nothing

            Try
                Dim sql As String = "SELECT Image FROM " & TABLE_NAME_CONFIG
                dtConfig = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                If Not dtConfig Is Nothing AndAlso dtConfig.Rows.Count > 0 Then
                    ' The DBNull test is needed because assigning DBNull to a Byte() variable
                    ' would throw an invalid-cast error.
                    Dim HasImage As Boolean = If(dtConfig.Rows.Count > 0, Not IsDBNull(dtConfig.Rows(0)("Image")), False)
                    If HasImage = True Then
                        ' A varbinary value arrives as a Byte() inside Object and is converted
                        ' implicitly on assignment.
                        ImageData = dtConfig.Rows(0)("Image")
                    End If
                End If
            Catch ex As Exception
                System.Console.WriteLine(String.Format("Se genero un error en GetImage: {0}", ex.Message))
                Throw ex
            End Try

            Return ImageData
        End Function

        ''' <summary>
        ''' Same pattern as GetImageData for LogoFileData, except that errors are rethrown wrapped
        ''' in a new Exception carrying only the message.
        ''' </summary>
        Public Function GetLogoFileData() As Byte()
            Dim dtConfig As DataTable
            Dim LogoFileData As Byte() = Nothing

            Try
                ' String.Format only drops in the column name, producing SELECT LogoFileData FROM
                ' followed by the table name.
                Dim sql As String = String.Format("SELECT {0} FROM " & TABLE_NAME_CONFIG, "LogoFileData")
                dtConfig = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                If Not dtConfig Is Nothing AndAlso dtConfig.Rows.Count > 0 Then
                    Dim HasLogoFileData As Boolean = If(dtConfig.Rows.Count > 0, Not IsDBNull(dtConfig.Rows(0)("LogoFileData")), False)
                    If HasLogoFileData = True Then
                        LogoFileData = dtConfig.Rows(0)("LogoFileData")
                    End If
                End If
            Catch ex As Exception
                Dim errMsg As String = String.Format("Se genero un error en GetUintoById: {0}", ex.Message)
                System.Console.WriteLine(errMsg)
                Throw New Exception(errMsg)
            End Try

            Return LogoFileData
        End Function

        ''' <summary>
        ''' Sets LastProductionProjectId on the row with ConfigurationId 1 only, e.g. 42 gives SET
        ''' [LastProductionProjectId] = 42 WHERE [ConfigurationId] = 1; it returns True whenever
        ''' SqlHelper does not throw, even when no row has id 1.
        ''' </summary>
        Public Function UpdateTrainingProject(LastProductionProjectId As Integer) As Boolean

            Dim sql = String.Format("UPDATE [" & TABLE_NAME_CONFIG & "] SET [LastProductionProjectId] = {0} WHERE [ConfigurationId] = 1", LastProductionProjectId)
            SqlHelper.ExecuteNonQuery(sql, Me.ConnectionString)
            Return True

        End Function


        ''' <summary>
        ''' Runs SQL_GET_CFGLASTOPTION as a scalar and converts the result with CType: a Nothing
        ''' result, as when no row comes back, becomes 0, while a DBNull result makes the conversion
        ''' throw.
        ''' </summary>
        Public Function GetOptionType() As Integer
            Try
                Return CType(SqlHelper.ExecuteScalar(SQL_GET_CFGLASTOPTION, Me.ConnectionString), Integer)
            Catch exc As Exception
                Dim mensaje = exc.Message
                Console.WriteLine($"Se genero un error en GetOptionType: {mensaje}")
                ' Rethrown with the bare message and no method prefix, unlike the other wrappers
                ' in this class.
                Throw New Exception(mensaje)
            End Try
        End Function


        ''' <summary>
        ''' Runs SQL_SET_CFGLASTOPTION through ExecuteScalar, so the returned number is the first
        ''' column of the first row the statement yields; a statement that yields no rows gives
        ''' Nothing, which CType turns into 0.
        ''' </summary>
        Public Function UpdateOptionTypeId() As Integer
            Try
                Return CType(SqlHelper.ExecuteScalar(SQL_SET_CFGLASTOPTION, Me.ConnectionString), Integer)
            Catch exc As Exception
                Dim mensaje = exc.Message
                Console.WriteLine($"Se genero un error en GetOptionType: {mensaje}")
                Throw New Exception(mensaje)
            End Try
        End Function

    End Class

End Namespace
