Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Namespace Classes
''' <summary>
''' Holds one license record and moves it between three stores: the central license server (tables
''' Licenses, Clients, Projects and Payments), an encrypted single-table copy in each project
''' database, and the caller's configuration object. Instance members load and save one license.
''' Shared members validate serials, suspend licenses, push license rows into project databases and
''' maintain library and payment data.
''' </summary>
Public Class CLS_LIC_LOCAL


    ''' <summary>
    ''' License id as text. Loading paths store -1 here, which becomes the string "-1", when a
    ''' lookup finds no row or throws, so callers can test IdLicencia for "-1" after construction or
    ''' ReadLicInfo.
    ''' </summary>
    Private R_IdLic As String

    Private R_IdCliente As String

    Private R_TipoCliente As String

    Private R_IdProyecto As String

    Private R_NombreProyecto As String

    ''' <summary>
    ''' Expiry date. ValidateLicInfo compares it with the current time, and SaveLIC and UpdateLIC
    ''' write it as text in yyyy/MM/dd form.
    ''' </summary>
    Private R_FechaCaducidad As Date

    Private R_MaxProyectos As String

    Private R_MaxUsuarios As String = "<MaxUsuarios>"

    Private R_EstatusLic As String
    Private R_FechaUltVerif As Date
    Private R_TipoLic As String
    ''' <summary>
    ''' Target of the local encrypted copy. CreateLicTable, SaveLicInfo, SaveLIC, UpdateLIC and
    ''' ReadLicInfo all use this connection string, so it must be set before any of them is called.
    ''' </summary>
    Private R_ConnectionString As String
    ''' <summary>
    ''' Central license server connection string. Only InsertLic and SerieDisponible read it,
    ''' through the ConnectionStringLicServer property.
    ''' </summary>
    Private R_ConnectionStringLicServer As String
    Private R_ObjectId As String
    Private R_LicenseNueva As String
    Private R_CodSeguridad As String
    Private R_Email As String
    Private R_PregSecreta As String
    Private R_RespuestaSec As String

#Region "Client"

    Private R_ClientId As String

    Private R_ClientCode As String

    Private R_ClientName As String

    Private R_ClientAddress As String

    Private R_ClientPhone As String

    Private R_ClientEmail As String

    Private R_ClientComment As String

#End Region

    Private R_SerieLicencia As String

    ''' <summary>
    ''' Filled by CargarLicencia with the number of Licenses rows whose R_MasterLicense equals this
    ''' license's id.
    ''' </summary>
    Private R_NumProyectos As Integer = 0

    Private R_isLibrary As String

    Private R_LibraryName As String

    Private R_Comment As String

    ''' <summary>
    ''' Kept as an Integer even though the SponsorCode property is typed String, so the property
    ''' converts in both directions and a non-numeric string assigned to it throws.
    ''' </summary>
    Private R_SponsorCode As Integer = 0
    Private R_SponsorName As String
    Private R_CreationDate As Date
    Private R_PaymentAmount As Double = 0
    Private R_PaymentDate As Date
    Private R_PaymentComment As String
    ''' <summary>
    ''' One connection shared by every instance and every shared method. ConectarBD replaces its
    ''' connection string, so each query that uses it must follow a ConectarBD call for the intended
    ''' server. A call made in between retargets it.
    ''' </summary>
    Shared m_SecondConnection As New SqlConnection()
    Private R_MasterLicense As String

    ''' <summary>
    ''' Builds an empty record with fixed default values. CreateProjectLicenses and
    ''' ReplicateLicenseChanges use this constructor and then fill properties one by one before
    ''' writing a local copy.
    ''' </summary>
    Public Sub New()

        R_IdLic = String.Empty
        R_IdCliente = String.Empty
        R_TipoCliente = String.Empty
        R_IdProyecto = String.Empty
        R_NombreProyecto = String.Empty
        R_FechaCaducidad = Now
        R_MaxProyectos = "x"
        R_MaxUsuarios = "x"
        R_EstatusLic = "x"
        R_FechaUltVerif = Now
        R_TipoLic = "x"
        R_ConnectionString = String.Empty
        R_ConnectionStringLicServer = String.Empty
        R_ObjectId = String.Empty
        R_LicenseNueva = String.Empty
        R_CodSeguridad = String.Empty
        R_Email = String.Empty
        R_PregSecreta = String.Empty
        R_RespuestaSec = String.Empty
        R_NumProyectos = 0
        R_isLibrary = String.Empty
        R_LibraryName = String.Empty
        R_Comment = "No Comments"
        R_SponsorCode = 0
        R_CreationDate = Now
        R_MasterLicense = "x"
    End Sub

    ''' <summary>
    ''' Loads the license whose R_Serial matches from the central server. If IdProject is greater
    ''' than zero, the project name is loaded too.
    ''' </summary>
    Public Sub New(ConnectionStringLicServer As String, SerialLicense As String, IdProject As String)
        CargarLicencia(ConnectionStringLicServer, SerialLicense, IdProject)
    End Sub
    ''' <summary>
    ''' Loads a license from a numeric serial. The serial is first used to fetch the row, and that
    ''' row's R_Serial is then passed to CargarLicencia with project 0, so the project lookup is
    ''' skipped.
    ''' </summary>
    Sub New(ConnectionStringLicServer As String, LicenseId As Integer)
        Try


            ' The integer is joined into the text as a quoted literal, so SQL Server compares it
            ' as a string against R_Serial.
            Dim strSQL = "SELECT *  FROM Licenses Where R_Serial='" & LicenseId & "'"

            ConectarBD(ConnectionStringLicServer)
            Dim cmd As New SqlCommand
            cmd.Connection = m_SecondConnection
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            Dim da As New SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)
            If dt.Rows.Count > 0 Then
                ' The Integer 0 becomes the String "0" for the IdProject parameter, so CDbl gives
                ' 0 and CargarLicencia skips the project query.
                CargarLicencia(ConnectionStringLicServer, CStr(dt.Rows(0)("R_Serial")), 0)
            Else
                ' No matching serial. Stores "-1" as the not-found marker that callers check
                ' through IdLicencia.
                R_IdLic = -1
            End If
        Catch ex As Exception
            R_IdLic = -1
            MessageBox.Show("Error al obtener información de la base de datos " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Fills the instance from the central server in three steps on the shared connection: the
    ''' Licenses row by serial, then its Clients row, then an optional Projects row. It finishes
    ''' with a count of licenses that name this one as their master. A missing license row sets
    ''' R_IdLic to "-1" and stops. Any exception also sets "-1" and shows a message box.
    ''' </summary>
    Private Sub CargarLicencia(ConnectionStringLicServer As String, SerialLicense As String, IdProject As String)
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dtMainLic As New DataTable()
        Dim dtClient As New DataTable()
        Dim dtProject As New DataTable()
        Dim strSQL As String
        Dim resp As Boolean
        Dim dtLicenseCount As New DataTable
        Try
            'Buscamos la información de la Licencia deseada
            strSQL = "SELECT *  FROM Licenses Where R_Serial=@Serial"
            ' Points the shared connection at the license server. Every adapter below uses that
            ' connection, and Fill opens and closes it around each query.
            ConectarBD(ConnectionStringLicServer)
            cmd = New SqlCommand()
            cmd.Connection = m_SecondConnection
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            ' A Nothing serial is sent as an empty string. No row then matches, and the not-found
            ' branch runs.
            cmd.Parameters.AddWithValue("@Serial", If(SerialLicense, String.Empty))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtMainLic)
            resp = dtMainLic.Rows.Count > 0
            If resp Then
                ' These columns are assigned directly without ToString. A DBNull in any of them
                ' throws a cast error, which sends control to the Catch and sets R_IdLic to "-1".
                ' The columns read through ToString.Trim below turn DBNull into an empty string
                ' instead.
                R_IdLic = dtMainLic.Rows(0)("R_IdLicense")
                R_IdCliente = dtMainLic.Rows(0)("R_IdClient")
                R_FechaCaducidad = dtMainLic.Rows(0)("R_DueDate")
                R_MaxProyectos = dtMainLic.Rows(0)("R_MaxProjects")
                R_MaxUsuarios = dtMainLic.Rows(0)("R_MaxUsers")
                R_EstatusLic = dtMainLic.Rows(0)("R_Status")
                R_FechaUltVerif = dtMainLic.Rows(0)("R_LastVerification")
                R_TipoLic = dtMainLic.Rows(0)("R_Type")
                R_ObjectId = dtMainLic.Rows(0)("R_ObjectId")
                R_LicenseNueva = dtMainLic.Rows(0)("R_LicenseNueva").ToString.Trim
                R_CodSeguridad = dtMainLic.Rows(0)("R_SecurityCode").ToString.Trim
                R_Email = dtMainLic.Rows(0)("R_EmailRecovery").ToString.Trim
                R_PregSecreta = dtMainLic.Rows(0)("R_SecQuestion").ToString.Trim
                R_RespuestaSec = dtMainLic.Rows(0)("R_SecAnswer").ToString.Trim
                R_isLibrary = dtMainLic.Rows(0)("R_IsLibrary").ToString.Trim
                R_CreationDate = dtMainLic.Rows(0)("R_CreationDate")
                ' The client id read above is the key for the Clients query that follows, so this
                ' block must stay after the license row is read.
                R_MasterLicense = dtMainLic.Rows(0)("R_MasterLicense")
                'Obtenemos la información del cliente
                strSQL = "SELECT * FROM Clients Where R_IdClient=@IdClient"
                cmd = New SqlCommand
                cmd.Connection = m_SecondConnection
                cmd.CommandTimeout = 999
                cmd.CommandText = strSQL
                cmd.Parameters.AddWithValue("@IdClient", R_IdCliente)
                da = New SqlDataAdapter(cmd)
                da.Fill(dtClient)
                resp = dtClient.Rows.Count > 0
                If resp Then
                    R_TipoCliente = dtClient.Rows(0)("R_IdClientType")
                    R_ClientName = dtClient.Rows(0)("R_ClientName")
                    ' An empty or blank sponsor column gives 0. A non-numeric value makes CInt
                    ' throw, and the whole load ends in the Catch.
                    If dtClient.Rows(0)("R_SponsorCode").ToString.Trim.Length > 0 Then
                        R_SponsorCode = CInt(dtClient.Rows(0)("R_SponsorCode").ToString.Trim)
                    Else
                        R_SponsorCode = 0
                    End If
                Else
                    ' No client row is found, so the client type gets the fixed literal and the
                    ' client name stays as it was.
                    R_TipoCliente = "x"
                End If

                ' Project id starts at the fixed literal and is replaced only if the project
                ' lookup below finds the row.
                R_IdProyecto = "x"

                ' Project data is loaded only for a positive id. For example, "12" queries
                ' Projects, while "0" or "-3" skips the query. A non-numeric id makes CDbl throw,
                ' which lands in the Catch.
                If CDbl(IdProject) > 0 Then

                    'Obtenemos la información del proyecto
                    strSQL = "SELECT * FROM Projects Where R_IdProject=@IdProject"
                    cmd = New SqlCommand
                    cmd.Connection = m_SecondConnection
                    cmd.CommandTimeout = 999
                    cmd.CommandText = strSQL
                    cmd.Parameters.AddWithValue("@IdProject", IdProject)
                    da = New SqlDataAdapter(cmd)
                    da.Fill(dtProject)
                    resp = dtProject.Rows.Count > 0
                    If resp Then
                        R_IdProyecto = IdProject
                        R_NombreProyecto = dtProject.Rows(0)("R_ProjectName")
                    Else
                        R_IdProyecto = "x"
                    End If
                End If
            Else
                ' License not found. The dependent-license count is skipped, so NumProyectos keeps
                ' its previous value.
                R_IdLic = -1
                Exit Sub
            End If

            'Obtenemos el número de licencias que dependen de esta licencia
            strSQL = "SELECT COUNT(*) FROM Licenses Where R_MasterLicense=@MasterLicense"
            ' Counts child licenses, meaning rows whose R_MasterLicense equals this license's
            ' R_IdLicense value, loaded above.
            cmd = New SqlCommand
            cmd.Connection = m_SecondConnection
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            cmd.Parameters.AddWithValue("@MasterLicense", R_IdLic)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtLicenseCount)
            resp = dtLicenseCount.Rows.Count > 0
            ' COUNT(*) always returns one row, so the count is read whenever the query succeeds.
            If resp Then R_NumProyectos = dtLicenseCount.Rows(0)("")
        Catch ex As Exception
            ' Any failure, including a cast error on a DBNull column, marks the record as not
            ' loaded with "-1" and reports the error in a message box.
            R_IdLic = -1
            MessageBox.Show("Error al obtener información de la base de datos " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Inserts this record into the local Licenses table at R_ConnectionString. Each value is
    ''' encrypted first, and the two dates are converted with FormatoFecha before encryption so that
    ''' ReadLicInfo can decrypt them and parse them back with the same pattern. Returns False and
    ''' shows the error if the statement fails.
    ''' </summary>
    Private Function SaveLIC() As Boolean
        Try
            Dim StrSQL As String = "INSERT INTO Licenses (" &
               "R_IdLicense, " &
               "R_IdClient, " &
               "R_IdClientType, " &
               "R_IdProject, " &
               "R_ProjectName, " &
               "R_DueDate, " &
               "R_MaxProjects , " &
               "R_MaxUsers, " &
               "R_Status, " &
               "R_LastVerification, " &
               "R_Type, " &
               "R_ObjectId,R_IsLibrary) VALUES (" &
                encrypt(R_IdLic) & ", " &
                encrypt(R_IdCliente) & ", " &
                encrypt(R_TipoCliente) & ", " &
                encrypt(R_IdProyecto) & ", " &
                encrypt(R_NombreProyecto) & ", " &
                encrypt(FormatoFecha(R_FechaCaducidad)) & ", " &
                encrypt(R_MaxProyectos) & ", " &
                encrypt(R_MaxUsuarios) & ", " &
                encrypt(R_EstatusLic) & ", " &
                encrypt(FormatoFecha(R_FechaUltVerif)) & ", " &
                encrypt(R_TipoLic) & ", " &
                encrypt(R_ObjectId) & "," &
                encrypt(R_isLibrary) &
               ")"
            ' Runs against the local copy, not the license server. CreateLicTable must already
            ' have created the table.
            SqlHelper.ExecuteNonQuery(StrSQL, R_ConnectionString)
            Return True
        Catch ex As Exception
            MessageBox.Show("Error al salvar información en la base de datos " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the local copy with the current field values, each encrypted. The statement has no
    ''' WHERE clause, so every row in the local Licenses table receives these values. SaveLicInfo
    ''' calls this only when at least one row exists.
    ''' </summary>
    Private Function UpdateLIC() As Boolean
        Try
            FormatoFecha(R_FechaCaducidad)
            FormatoFecha(R_FechaUltVerif)
            ' The dates go through FormatoFecha before encryption, matching SaveLIC so that
            ' StringToDate can read them back.
            Dim StrSQL As String = "UPDATE Licenses SET " &
                "R_IdLicense=" & encrypt(R_IdLic) & ", " &
                "R_IdClient=" & encrypt(R_IdCliente) & ", " &
                "R_IdClientType=" & encrypt(R_TipoCliente) & ", " &
                "R_IdProject=" & encrypt(R_IdProyecto) & ", " &
                "R_ProjectName=" & encrypt(R_NombreProyecto) & ", " &
                "R_DueDate=" & encrypt(FormatoFecha(R_FechaCaducidad)) & ", " &
                "R_MaxProjects=" & encrypt(R_MaxProyectos) & ", " &
                "R_MaxUsers=" & encrypt(R_MaxUsuarios) & ", " &
                "R_Status=" & encrypt(R_EstatusLic) & ", " &
                "R_LastVerification=" & encrypt(FormatoFecha(R_FechaUltVerif)) & ", " &
                "R_Type=" & encrypt(R_TipoLic) & ", " &
                "R_ObjectId=" & encrypt(R_ObjectId) & ", " &
                "R_IsLibrary=" & encrypt(R_isLibrary)


            ' Returns True once the statement runs, whether or not any row changed.
            SqlHelper.ExecuteNonQuery(StrSQL, R_ConnectionString)
            Return True
        Catch ex As Exception
            MessageBox.Show("Error al salvar información en la base de datos " & ex.Message & ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses between update and insert for the local copy. If the local Licenses table has any
    ''' row, it calls UpdateLIC, and if the table is empty, it calls SaveLIC. The result of the
    ''' chosen call is returned. A missing table or bad connection string shows a message and
    ''' returns False.
    ''' </summary>
    Public Function SaveLicInfo() As Boolean
        Dim dao As New CLS_SQL_DATA()
        Dim ds As New DataSet("Table")
        Try
            dao.SetConnection_(R_ConnectionString)
            dao.SetDataAdapter_("SELECT * FROM Licenses")
            dao.DataAdapter.Fill(ds, "LIC")
            ' Only the presence of a row matters here, not which license it belongs to.
            Dim existe As Boolean = ds.Tables("LIC").Rows.Count > 0
            If existe Then
                Return UpdateLIC()
            Else
                Return SaveLIC()
            End If
        Catch ex As Exception
            MessageBox.Show("Error al guardar la licencia local " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates the local Licenses table only if it does not already exist, so calling it before
    ''' every SaveLicInfo is harmless. Every column is NVARCHAR(MAX) because the stored values are
    ''' encrypted text, including the dates. Any error is swallowed and reported only as False.
    ''' </summary>
    Public Function CreateLicTable() As Boolean
        Dim StrSQL As String
        Try
            ' The existence check and the CREATE run as one batch, so an existing table is left
            ' untouched together with its rows.
            StrSQL = "IF NOT EXISTS (SELECT * FROM sys.tables WHERE name = 'Licenses') "
            StrSQL = StrSQL & "CREATE TABLE Licenses ("
            StrSQL = StrSQL & "R_IdLicense NVARCHAR(MAX) NULL, "
            StrSQL = StrSQL & "R_IdClient NVARCHAR(MAX) NULL, "
            StrSQL &= "R_IdClientType NVARCHAR(MAX) NULL, "
            StrSQL &= "R_IdProject NVARCHAR(MAX) NULL, "
            StrSQL &= "R_ProjectName NVARCHAR(MAX) NULL, "
            StrSQL &= "R_DueDate NVARCHAR(MAX) NULL, "
            StrSQL &= "R_MaxProjects NVARCHAR(MAX) NULL, "
            StrSQL &= "R_MaxUsers NVARCHAR(MAX) NULL, "
            StrSQL &= "R_Status NVARCHAR(MAX) NULL, "
            StrSQL &= "R_LastVerification NVARCHAR(MAX) NULL, "
            StrSQL &= "R_Type NVARCHAR(MAX) NULL, "
            StrSQL &= "R_ObjectId NVARCHAR(MAX) NULL, "
            StrSQL &= "R_LicenseNueva NVARCHAR(MAX) NULL, "
            StrSQL &= "R_SecurityCode NVARCHAR(MAX) NULL, "
            StrSQL &= "R_Email NVARCHAR(MAX) NULL, "
            StrSQL &= "R_SecQuestion NVARCHAR(MAX) NULL, "
            StrSQL &= "R_SecAnswer NVARCHAR(MAX) NULL, "
            StrSQL &= "R_IsLibrary NVARCHAR(MAX) NULL, "
            StrSQL &= "R_MasterLicense NVARCHAR(MAX) NULL, "
            StrSQL &= "R_CreationDate NVARCHAR(MAX) NULL"
            StrSQL &= ")"
            ' Runs against R_ConnectionString, which the caller must set to the project database
            ' beforehand.
            SqlHelper.ExecuteNonQuery(StrSQL, R_ConnectionString)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads the local encrypted copy for an object id. The id is encrypted and compared with the
    ''' stored ciphertext, and every column of the first match is decrypted back into the fields.
    ''' Returns True on a match. On a miss it sets R_IdLic to "-1" and returns False, and on an
    ''' error it does the same after a message box.
    ''' </summary>
    Public Function ReadLicInfo(ObjectId As String) As Boolean
        Dim ds As DataSet
        Dim dao As New CLS_SQL_DATA()
        ds = New DataSet("Table")
        Try
            ' The lookup works only if encrypt returns the same text every time for the same
            ' input, because the WHERE clause compares ciphertexts rather than plain values.
            Dim ObjectIdCifrado As String = encrypt(ObjectId)
            dao.SetConnection_(R_ConnectionString)
            dao.SetDataAdapter_("SELECT * FROM Licenses WHERE R_ObjectId='" & ObjectIdCifrado & "'")
            dao.DataAdapter.Fill(ds, "LIC")
            If ds.Tables("LIC").Rows.Count > 0 Then
                ' Only the first matching row is used. If several rows share the object id, the
                ' others are ignored.
                R_IdLic = decrypt(ds.Tables("LIC").Rows(0)("R_IdLicense"))
                R_IdCliente = decrypt(ds.Tables("LIC").Rows(0)("R_IdClient"))
                R_TipoCliente = decrypt(ds.Tables("LIC").Rows(0)("R_IdClientType"))
                R_IdProyecto = decrypt(ds.Tables("LIC").Rows(0)("R_IdProject"))
                R_NombreProyecto = decrypt(ds.Tables("LIC").Rows(0)("R_ProjectName"))
                ' Dates were stored as encrypted yyyy/MM/dd text. They are decrypted and then
                ' parsed with the same pattern, so a stored value in another layout throws and
                ' ends in the Catch.
                Dim fecha As String = decrypt(ds.Tables("LIC").Rows(0)("R_DueDate"))
                R_FechaCaducidad = StringToDate(fecha)
                R_MaxProyectos = decrypt(ds.Tables("LIC").Rows(0)("R_MaxProjects"))
                R_MaxUsuarios = decrypt(ds.Tables("LIC").Rows(0)("R_MaxUsers"))
                R_EstatusLic = decrypt(ds.Tables("LIC").Rows(0)("R_Status"))
                fecha = decrypt(ds.Tables("LIC").Rows(0)("R_LastVerification"))
                R_FechaUltVerif = StringToDate(fecha)
                R_TipoLic = decrypt(ds.Tables("LIC").Rows(0)("R_Type"))
                R_ObjectId = decrypt(ds.Tables("LIC").Rows(0)("R_ObjectId"))
                ' ToString lets a DBNull R_IsLibrary reach decrypt as an empty string instead of
                ' failing at conversion.
                R_isLibrary = decrypt(ds.Tables("LIC").Rows(0)("R_IsLibrary").ToString)
                Return True
            Else
                ' No local row for this object id. Callers can detect this through IdLicencia =
                ' "-1" as well as through the False result.
                R_IdLic = -1
                Return False
            End If
        Catch ex As Exception
            R_IdLic = -1
            MessageBox.Show("Error al leer la licencia local " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Grades the license state as 0 to 3. It returns 0 while the expiry date is still in the
    ''' future. After expiry, it counts the calendar months between now and the last verification:
    ''' under 3 gives 1, under 6 gives 2, and 6 or more gives 3. For example, expired with the last
    ''' check 4 months ago gives Abs(-4) = 4, so the result is 2.
    ''' </summary>
    Public Function ValidateLicInfo() As Integer
        Dim Hoy As Date = Now
        Dim Meses As Long
        If FechaCaducidad > Hoy Then
            Return 0
        Else
            ' DateDiff with DateInterval.Month counts month boundaries crossed, not elapsed time,
            ' so the last day of one month and the first day of the next already count as 1. Abs
            ' makes the order of the two dates irrelevant.
            Meses = Math.Abs(DateDiff(DateInterval.Month, Hoy, FechaUltimaVerificacion, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))
            If Meses < 3 Then
                Return 1
            ElseIf Meses < 6 Then
                Return 2
            Else
                Return 3
            End If
        End If
    End Function

#Region "Propiedades"

    Public Property MasterLicense As String
        Get
            Return R_MasterLicense
        End Get
        Set(value As String)
            R_MasterLicense = value
        End Set
    End Property


    Public Property PaymentComment As String
        Get
            Return R_PaymentComment
        End Get
        Set(value As String)
            R_PaymentComment = value
        End Set
    End Property


    Public Property PaymentAmount As Double
        Get
            Return R_PaymentAmount
        End Get
        Set(value As Double)
            R_PaymentAmount = value
        End Set
    End Property

    Public Property PaymentDate As Date
        Get
            Return R_PaymentDate
        End Get
        Set(value As Date)
            R_PaymentDate = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is an Integer, so reads return its number as text and writes convert the
    ''' string to an Integer, throwing for non-numeric input.
    ''' </summary>
    Public Property SponsorCode As String
        Get
            Return R_SponsorCode
        End Get
        Set(value As String)
            R_SponsorCode = value
        End Set
    End Property


    ''' <summary>
    ''' Set by CargarLicencia from the count of child licenses. Elsewhere it is a plain value
    ''' holder.
    ''' </summary>
    Public Property NumProyectos As Integer
        Get
            Return R_NumProyectos
        End Get
        Set(value As Integer)
            R_NumProyectos = value
        End Set
    End Property


    Public Property isLibrary As String
        Get
            Return R_isLibrary
        End Get
        Set(value As String)
            R_isLibrary = value
        End Set
    End Property


    Public Property comment As String
        Get
            Return R_Comment
        End Get
        Set(value As String)
            R_Comment = value
        End Set
    End Property


    Public Property LibraryName As String
        Get
            Return R_LibraryName
        End Get
        Set(value As String)
            R_LibraryName = value
        End Set
    End Property

    Public Property ClientId As String
        Get
            Return R_ClientId
        End Get
        Set(value As String)
            R_ClientId = value
        End Set
    End Property

    Public Property ClientCode As String
        Get
            Return R_ClientCode
        End Get
        Set(value As String)
            R_ClientCode = value
        End Set
    End Property

    Public Property ClientName As String
        Get
            Return R_ClientName
        End Get
        Set(value As String)
            R_ClientName = value
        End Set
    End Property

    Public Property ClientAddress As String
        Get
            Return R_ClientAddress
        End Get
        Set(value As String)
            R_ClientAddress = value
        End Set
    End Property

    Public Property ClientPhone As String
        Get
            Return R_ClientPhone
        End Get
        Set(value As String)
            R_ClientPhone = value
        End Set
    End Property

    Public Property ClientEmail As String
        Get
            Return R_ClientEmail
        End Get
        Set(value As String)
            R_ClientEmail = value
        End Set
    End Property

    Public Property ClientComment As String
        Get
            Return R_ClientComment
        End Get
        Set(value As String)
            R_ClientComment = value
        End Set
    End Property

    Public Property SerieLicencia As String
        Get
            Return R_SerieLicencia
        End Get
        Set(value As String)
            R_SerieLicencia = value
        End Set
    End Property

#End Region

    Public Property ObjectId As String
        Get
            Return R_ObjectId
        End Get
        Set(value As String)
            R_ObjectId = value
        End Set
    End Property

    ''' <summary>
    ''' Holds "-1" after a failed load, because the loaders assign the Integer -1 into this String
    ''' field.
    ''' </summary>
    Public Property IdLicencia As String
        Get
            Return R_IdLic
        End Get
        Set(value As String)
            R_IdLic = value
        End Set
    End Property

    Public Property IdCliente As String
        Get
            Return R_IdCliente
        End Get
        Set(value As String)
            R_IdCliente = value
        End Set
    End Property

    Public Property TipoCliente As String
        Get
            Return R_TipoCliente
        End Get
        Set(value As String)
            R_TipoCliente = value
        End Set
    End Property

    Public Property IdProyecto As String
        Get
            Return R_IdProyecto
        End Get
        Set(value As String)
            R_IdProyecto = value
        End Set
    End Property

    Public Property NombreProyecto As String
        Get
            Return R_NombreProyecto
        End Get
        Set(value As String)
            R_NombreProyecto = value
        End Set
    End Property

    Public Property FechaCaducidad As Date
        Get
            Return R_FechaCaducidad
        End Get
        Set(value As Date)
            R_FechaCaducidad = value
        End Set
    End Property

    Public Property CreationDate As Date
        Get
            Return R_CreationDate
        End Get
        Set(value As Date)
            R_CreationDate = value
        End Set
    End Property
    Public Property MaxProyectos As String
        Get
            Return R_MaxProyectos
        End Get
        Set(value As String)
            R_MaxProyectos = value
        End Set
    End Property

    Public Property MaxUsuarios As String
        Get
            Return R_MaxUsuarios
        End Get
        Set(value As String)
            R_MaxUsuarios = value
        End Set
    End Property

    Public Property EstatusLicencia As String
        Get
            Return R_EstatusLic
        End Get
        Set(value As String)
            R_EstatusLic = value
        End Set
    End Property


    Public Property FechaUltimaVerificacion As Date
        Get
            Return R_FechaUltVerif
        End Get
        Set(value As Date)
            R_FechaUltVerif = value
        End Set
    End Property

    Public Property TipoLicencia As String
        Get
            Return R_TipoLic
        End Get
        Set(value As String)
            R_TipoLic = value
        End Set
    End Property

    ''' <summary>
    ''' Connection string of the project database where the encrypted local copy lives. Set it
    ''' before calling CreateLicTable, SaveLicInfo or ReadLicInfo.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return R_ConnectionString
        End Get
        Set(value As String)
            R_ConnectionString = value
        End Set
    End Property

    Public Property LicenciaNueva As String
        Get
            Return R_LicenseNueva
        End Get
        Set(value As String)
            R_LicenseNueva = value
        End Set
    End Property

#Region "Seguridad"

    Public Property CodigoSeguridad As String
        Get
            Return R_CodSeguridad
        End Get
        Set(value As String)
            R_CodSeguridad = value
        End Set
    End Property

    Public Property Email As String
        Get
            Return R_Email
        End Get
        Set(value As String)
            R_Email = value
        End Set
    End Property

    Public Property PreguntaSecreta As String
        Get
            Return R_PregSecreta
        End Get
        Set(value As String)
            R_PregSecreta = value
        End Set
    End Property

    Public Property RespuestaSecreta As String
        Get
            Return R_RespuestaSec
        End Get
        Set(value As String)
            R_RespuestaSec = value
        End Set
    End Property
    ''' <summary>
    ''' Central license server connection string used by InsertLic and SerieDisponible, which read
    ''' it from the object passed to them.
    ''' </summary>
    Public Property ConnectionStringLicServer As String
        Get
            Return R_ConnectionStringLicServer
        End Get
        Set(value As String)
            R_ConnectionStringLicServer = value
        End Set
    End Property
#End Region

#Region "Métodos y funciones"

    ''' <summary>
    ''' Encrypts one value for the local table through CLS_AES with fixed arguments. Any change to
    ''' these arguments must also be made in decrypt, or rows written earlier can no longer be read
    ''' back.
    ''' </summary>
    Private Function encrypt(ByVal value As String) As String


        Dim encryptedvalue As String = Components.CLS_AES.Encrypt(value, "<PASS_PHRASE>", "<SALT_VALUE>", "<HASH_ALGORITHM>", 2, "<INIT_VECTOR>", 256)
        Return encryptedvalue

    End Function


    ''' <summary>
    ''' Reverses encrypt. The arguments must stay identical to those in encrypt for stored rows to
    ''' decrypt.
    ''' </summary>
    Private Function decrypt(ByVal value As String) As String


        Dim decryptedvalue As String = Components.CLS_AES.Decrypt(value, "<PASS_PHRASE>", "<SALT_VALUE>", "<HASH_ALGORITHM>", 2, "<INIT_VECTOR>", 256)
        Return decryptedvalue

    End Function

    ''' <summary>
    ''' Formats dates for the local copy. In a VB Format string, "/" is the current culture's date
    ''' separator, so the output matches what StringToDate expects under the same culture.
    ''' </summary>
    Private Function FormatoFecha(value As Date) As String

        Dim myString As String = Format(value, "yyyy/MM/dd")

        Return myString

    End Function

    ''' <summary>
    ''' Parses dates written by FormatoFecha. ParseExact needs the exact pattern, so a string in any
    ''' other layout throws.
    ''' </summary>
    Private Function StringToDate(value As String) As Date

        Dim dateString As String = value
        Dim format As String = "yyyy/MM/dd"
        ' "/" in the pattern is resolved through this culture. A machine whose culture uses a
        ' different separator than the writing machine fails to parse stored dates.
        Dim info As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        Dim dateValue As DateTime = DateTime.ParseExact(dateString, format, info)
        Return dateValue

    End Function
    ''' <summary>
    ''' Compact yyyyMMdd form used when writing dates to the license server. For example, the 5th
    ''' day of the 3rd month of 2024 becomes 20240305.
    ''' </summary>
    Private Shared Function FormatoFechaSQL(ByVal value As Date) As String
        Dim b As String = Format(value, "yyyyMMdd")
        Return b
    End Function
    ''' <summary>
    ''' Retargets the shared connection and checks that it is reachable. It sets the connection
    ''' string, opens the connection and closes it again. It returns False if any of these steps
    ''' fails. The connection is left closed because the adapters that use it open and close it
    ''' themselves during Fill.
    ''' </summary>
    Private Shared Function ConectarBD(ByVal Conexion As String) As Boolean
        Try
            Try
                ' Changing the connection string is allowed only while the connection is closed.
                ' That holds here because every method that uses the shared connection leaves it
                ' closed.
                m_SecondConnection.ConnectionString = Conexion
                m_SecondConnection.Open()
                m_SecondConnection.Close()
            Catch ex As Exception
                Return False
            End Try
        Catch
            MessageBox.Show("No es posible conectar con el servidor, verifique los siguientes puntos:
- La conexión a Internet
- El servidor se encuentra activo
- Las credenciales son correctas", "Acceso a servidor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Validates a serial and security code against the license server and returns a status code.
    ''' -1 means a connection or query error, 3 means an unknown serial, 5 means the status is not
    ''' the fixed literal checked here, 1 means R_LicenseNueva differs from that literal, 4 means
    ''' the security code does not match, 2 means the license has expired, and 0 means it is valid.
    ''' On the way, it refreshes the connection strings in CONFIG and in the global CONFIG. Three
    ''' values are returned ByRef: the license id, the object id and the master-license flag.
    ''' </summary>
    Shared Function LicenciaValida(ByRef CONFIG As CLS_Config99, gSistema As String, Serial As String, SecurityCode As String, ByRef licenseCode As String, ByRef LicenseObjectId As String, ByRef isMasterLicense As Integer) As Integer

        Dim strSQL As String
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim resp As Boolean
        Dim dt As New DataTable
        ' Cleared first, so it is still empty when the serial is not found or the connection
        ' fails.
        licenseCode = String.Empty

        Try

            ' The configuration is reread on every call, so edits to the stored settings take
            ' effect without restarting.
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            ' Or evaluates all four tests. The license server connection is used only when server,
            ' user, password and database are all non-blank. Otherwise it is set to a fixed
            ' literal, and ConectarBD below then fails and the function returns -1.
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            CONFIG.CLAVE_SISTEMA = gSistema
            ' Mirrors the connection settings into the application-wide configuration, so code
            ' that reads the global object sees the same values.
            [GLOBAL].CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            [GLOBAL].CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            [GLOBAL].CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            [GLOBAL].CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.DbPass = CONFIG.DbPass 'Contraseña del servidor de la base de datos

            ' ConectarBD retargets the shared connection to the license server. The query below
            ' depends on this call coming first.
            If ConectarBD(CONFIG.CONN_STRING_LICENSE) = False Then Return -1

            Dim vF As Date

            'Buscamos la información de la Licencia deseada
            strSQL = "SELECT * FROM Licenses Where R_Serial=@Serial"
            cmd = New SqlCommand
            cmd.Connection = m_SecondConnection
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            cmd.Parameters.AddWithValue("@Serial", If(Serial, String.Empty))
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
            resp = dt.Rows.Count > 0
            If resp Then
                'Validamos si la licencia fue suspendida
                licenseCode = dt.Rows(0)("R_IdLicense")
                ' The ByRef outputs are filled before any status check, so callers receive them
                ' with codes 1, 2, 4 and 5 as well as 0.
                LicenseObjectId = dt.Rows(0)("R_ObjectId")
                isMasterLicense = dt.Rows(0)("R_MasterLicense")
                ' The order of the checks decides which code is returned when several apply:
                ' R_LicenseNueva first, then the security code, then expiry.
                If dt.Rows(0)("R_Status") = "x" Then
                    ' SuspendLicense copies the license id into R_LicenseNueva, so a suspended
                    ' serial stops at this check with code 1, unless the id itself equals the
                    ' literal.
                    If dt.Rows(0)("R_LicenseNueva").ToString.Trim <> "x" Then
                        Return 1
                    End If
                    ' Both sides are trimmed before comparing. A Nothing SecurityCode throws on
                    ' Trim and ends in the Catch with -1.
                    If dt.Rows(0)("R_SecurityCode").ToString.Trim <> SecurityCode.Trim Then 'Si el codigo de seguridad es diferente, no está autorizado el acceso
                        Return 4
                    End If
                    'Realizamos comparaciones adicionales
                    Dim eVerif = dt.Rows(0)("R_Type").ToString.Trim
                    ' For this license type, validity is counted from the creation date rather
                    ' than from R_DueDate.
                    If eVerif = "x" Then
                        ' Validity ends 90 days after creation. A license created 10 days ago
                        ' therefore still has 80 days left, while one created 100 days ago expired
                        ' 10 days ago and returns 2.
                        Dim feCreacion As Date = dt.Rows(0)("R_CreationDate")
                        vF = DateAdd(DateInterval.Day, 90, feCreacion)
                    Else
                        ' Other types use the stored due date directly.
                        vF = dt.Rows(0)("R_DueDate")
                    End If

                    ' The comparison includes the time of day, so a due date stored as midnight
                    ' expires at the start of that day.
                    If vF < Now Then
                        'Su vigencia ha expirado
                        Return 2
                    End If
                    ' Status, R_LicenseNueva, security code and expiry have all passed.
                    Return 0
                End If
                ' The status is anything other than the literal tested above.
                Return 5
            Else
                ' No row has this serial.
                Return 3
            End If

        Catch ex As Exception
            ' Any exception, such as a DBNull in a column that is cast directly, is reported and
            ' mapped to -1.
            MessageBox.Show("Error al obtener información de la base de datos. Verifique que la conexión a Internet sea estable y el servidor activo " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Overload that validates by numeric serial. It looks up the row, takes its stored serial and
    ''' security code, and passes them to the string overload. Because the code comes from the same
    ''' row it is compared with, code 4 cannot result from this path. The string overload rereads
    ''' CONFIG and reconnects before its own query.
    ''' </summary>
    Shared Function LicenciaValida(ByRef CONFIG As CLS_Config99, gSistema As String, SerialId As Integer, ByRef licenseCode As String, ByRef LicenseObjectId As String, ByRef isMasterLicense As Integer) As Integer
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As New DataTable

        Try

            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If
            CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            [GLOBAL].CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            [GLOBAL].CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            [GLOBAL].CONFIG.CLAVE_SISTEMA = gSistema
            [GLOBAL].CONFIG.DbPass = CONFIG.DbPass 'Contraseña del servidor de la base de datos
            ' A failed probe also sets licenseCode to the fixed literal, which the string overload
            ' does not do.
            If ConectarBD(CONFIG.CONN_STRING_LICENSE) = False Then
                licenseCode = "x"
                Return -1
            End If

            Dim CodSeg As String
            Dim Serial As String
            Dim strSQL As String

            Try
                m_SecondConnection.ConnectionString = CONFIG.CONN_STRING_LICENSE
                m_SecondConnection.Open()
                m_SecondConnection.Close()
            Catch
                MessageBox.Show("No se puede conectar al servidor", "Validación de licencia", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                LicenciaValida = 0
                Return -1
            End Try

            ' The numeric serial is embedded directly into the query text, unlike the
            ' parameterized string overload.
            strSQL = "SELECT * FROM Licenses Where R_Serial=" & SerialId
            cmd = New SqlCommand
            cmd.Connection = m_SecondConnection
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)
            Dim Resp As Boolean = dt.Rows.Count > 0
            If Resp Then
                ' Values are read from the row the string overload will query again, so both calls
                ' see the same license.
                Serial = dt.Rows(0)("R_Serial")
                CodSeg = dt.Rows(0)("R_SecurityCode")
                ' This call repeats the configuration reads and the ConectarBD step, then returns
                ' the string overload's code unchanged.
                Return LicenciaValida(CONFIG, gSistema, Serial, CodSeg, licenseCode, LicenseObjectId, isMasterLicense)
            Else
                Return -1
            End If

        Catch ex As Exception
            MessageBox.Show("Error al obtener información de la base de datos. Verifique que la conexión a Internet sea estable y el servidor activo " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Suspends a license. It copies R_IdLicense into R_LicenseNueva on the license server, which
    ''' makes LicenciaValida return 1 for that serial. It then rewrites the local encrypted copy in
    ''' every project database that uses this license as master. Any error shows a message and
    ''' returns False.
    ''' </summary>
    Shared Function SuspendLicense(ByRef CONFIG As CLS_Config99, LicenseCode As String) As Boolean

        Try
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios = True Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            ' The statement runs on its own connection through EjecutarComando, not on the shared
            ' one. A license id that matches no row changes nothing and still continues.
            Dim strSQL = "UPDATE Licenses SET R_LicenseNueva=R_IdLicense WHERE R_IdLicense = @IdLicense"
            EjecutarComando(strSQL, CONFIG.CONN_STRING_LICENSE,
                            New SqlParameter("@IdLicense", If(LicenseCode, String.Empty)))

            ' Runs after the update, but the child rows it copies are selected by R_MasterLicense,
            ' so the license's own R_LicenseNueva column is not among the fields it writes to
            ' project databases.
            CreateProjectLicenses(LicenseCode, CONFIG.CONN_STRING_LICENSE)

            ' True means both steps ran without an exception, regardless of how many rows either
            ' step touched.
            Return True
        Catch ex As Exception
            MessageBox.Show("No se pudo suspender la licencia en cuestión. Verifique que el servidor de licenciamiento se encuentra operativo. " & ex.Message)
            Return False
        End Try



    End Function

    ''' <summary>
    ''' Pushes license data into each project database tied to a master license. For each Licenses
    ''' row whose R_MasterLicense equals LicenseId, it builds a record whose id is the master's id
    ''' and whose other fields come from that row. It then builds a connection string from the row's
    ''' server, database, user and password columns, checks the connection, creates the local table
    ''' if needed, and saves the encrypted copy.
    ''' </summary>
    Private Shared Function CreateProjectLicenses(LicenseId As String, ConnectionStringLicServer As String) As Boolean
        Dim dt As New DataTable
        ' Retargets the shared connection before the SELECT below uses it. A failed probe is not
        ' checked here, so the Fill then fails into the Catch.
        ConectarBD(ConnectionStringLicServer)
        Try
            Dim HoraInicial As Date = Now
            Dim strSQL As String




            ' Selects the child rows. Their R_Server, R_DatabaseName, R_User and R_Password
            ' columns say where each copy goes.
            strSQL = "SELECT * FROM Licenses Where R_MasterLicense=@MasterLicense"
            Dim cmd2 As New SqlCommand
            cmd2.Connection = m_SecondConnection
            cmd2.CommandTimeout = 999
            cmd2.CommandText = strSQL
            cmd2.Parameters.AddWithValue("@MasterLicense", If(LicenseId, String.Empty))
            Dim da2 As New SqlDataAdapter(cmd2)
            da2.Fill(dt)
            Dim NumReg = dt.Rows.Count
            Dim Actual As Integer = 1


            ' Rows are addressed as Actual - 1 because the loop counts from 1. With 3 child rows
            ' it visits row indexes 0, 1 and 2. With 0 rows the loop body never runs.
            For Actual = 1 To NumReg


                'Creamos objetos según número de proyectos a utilizar, utilizando la información de la licencia principal

                Dim LicenciaP As New CLS_LIC_LOCAL
                ' Every local copy receives the master license id, not the child row's own
                ' R_IdLicense. ReplicateLicenseChanges does the opposite.
                LicenciaP.IdLicencia = LicenseId
                ' These direct assignments are outside the inner Try. A DBNull here ends the whole
                ' loop through the outer Catch, and later rows are skipped.
                LicenciaP.IdCliente = dt.Rows(Actual - 1)("R_IdClient")
                LicenciaP.TipoCliente = dt.Rows(Actual - 1)("R_IdClientType")
                LicenciaP.IdProyecto = dt.Rows(Actual - 1)("R_IdProject")
                LicenciaP.NombreProyecto = dt.Rows(Actual - 1)("R_ProjectName")
                LicenciaP.FechaCaducidad = dt.Rows(Actual - 1)("R_DueDate")
                LicenciaP.MaxProyectos = dt.Rows(Actual - 1)("R_MaxProjects")
                LicenciaP.MaxUsuarios = dt.Rows(Actual - 1)("R_MaxUsers")
                LicenciaP.EstatusLicencia = dt.Rows(Actual - 1)("R_Status")
                LicenciaP.FechaUltimaVerificacion = dt.Rows(Actual - 1)("R_LastVerification")
                LicenciaP.TipoLicencia = dt.Rows(Actual - 1)("R_Type")
                LicenciaP.ObjectId = dt.Rows(Actual - 1)("R_ObjectId")
                LicenciaP.isLibrary = dt.Rows(Actual - 1)("R_IsLibrary").ToString.Trim

                ' Connection string for this row's project database, built from its stored server,
                ' database and credentials.
                Dim connectionString As String = "Data Source=" & dt.Rows(Actual - 1)("R_Server") & ";Initial Catalog=" & dt.Rows(Actual - 1)("R_DatabaseName") & ";User Id=" & dt.Rows(Actual - 1)("R_User") & ";Password=" & dt.Rows(Actual - 1)("R_Password")
                Try
                    Dim connection = New SqlClient.SqlConnection(connectionString)

                    ' Checks that the connection works before handing it to the record. An
                    ' unreachable server skips only this row, through the inner Catch.
                    connection.Open()
                    connection.Close()

                    LicenciaP.ConnectionString = connectionString

                    ' CreateLicTable returns False instead of throwing, so a failure here is
                    ' noticed only if SaveLicInfo also fails.
                    LicenciaP.CreateLicTable()
                    ' SaveLicInfo replaces whatever the project's local table holds, or inserts if
                    ' the table is empty, and shows its own message box on failure.
                    LicenciaP.SaveLicInfo()
                    LicenciaP = Nothing
                Catch
                    MessageBox.Show("No se dio de alta la licencia del proyecto " & dt.Rows(Actual - 1)("R_Server").ToString, "CreateLic", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try


            Next
            Dim HoraFin As Date = Now
        Catch ex As Exception
            MessageBox.Show("No se pudieron crear las bases de datos locales " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Same process as CreateProjectLicenses, but for the Licenses rows whose R_Serial equals
    ''' ProjectId. Each local copy keeps the row's own R_IdLicense. Use this to repeat changes to a
    ''' single license in its project database.
    ''' </summary>
    Shared Function ReplicateLicenseChanges(ProjectId As Integer, ConnectionStringLicServer As String) As Boolean
        Dim dt As New DataTable
        ConectarBD(ConnectionStringLicServer)
        Try
            Dim HoraInicial As Date = Now
            Dim strSQL As String




            ' The integer is compared as a quoted literal against R_Serial.
            strSQL = "SELECT * FROM Licenses Where R_Serial='" & ProjectId & "'"
            Dim cmd2 As New SqlCommand
            cmd2.Connection = m_SecondConnection
            cmd2.CommandTimeout = 999
            cmd2.CommandText = strSQL
            Dim da2 As New SqlDataAdapter(cmd2)
            da2.Fill(dt)
            Dim NumReg = dt.Rows.Count
            Dim Actual As Integer = 1


            For Actual = 1 To NumReg


                'Creamos objetos según número de proyectos a utilizar, utilizando la información de la licencia principal

                Dim LicenciaP As New CLS_LIC_LOCAL
                ' Unlike CreateProjectLicenses, the local copy carries this row's own license id.
                LicenciaP.IdLicencia = dt.Rows(Actual - 1)("R_IdLicense")
                LicenciaP.IdCliente = dt.Rows(Actual - 1)("R_IdClient")
                LicenciaP.TipoCliente = dt.Rows(Actual - 1)("R_IdClientType")
                LicenciaP.IdProyecto = dt.Rows(Actual - 1)("R_IdProject")
                LicenciaP.NombreProyecto = dt.Rows(Actual - 1)("R_ProjectName")
                LicenciaP.FechaCaducidad = dt.Rows(Actual - 1)("R_DueDate")
                LicenciaP.MaxProyectos = dt.Rows(Actual - 1)("R_MaxProjects")
                LicenciaP.MaxUsuarios = dt.Rows(Actual - 1)("R_MaxUsers")
                LicenciaP.EstatusLicencia = dt.Rows(Actual - 1)("R_Status")
                LicenciaP.FechaUltimaVerificacion = dt.Rows(Actual - 1)("R_LastVerification")
                LicenciaP.TipoLicencia = dt.Rows(Actual - 1)("R_Type")
                LicenciaP.ObjectId = dt.Rows(Actual - 1)("R_ObjectId")
                LicenciaP.isLibrary = dt.Rows(Actual - 1)("R_IsLibrary").ToString.Trim

                ' Each row supplies its own target database and credentials. A row that cannot be
                ' reached is skipped with a message, and the loop continues.
                Dim connectionString As String = "Data Source=" & dt.Rows(Actual - 1)("R_Server") & ";Initial Catalog=" & dt.Rows(Actual - 1)("R_DatabaseName") & ";User Id=" & dt.Rows(Actual - 1)("R_User") & ";Password=" & dt.Rows(Actual - 1)("R_Password")
                Try
                    Dim connection = New SqlClient.SqlConnection(connectionString)
                    connection.Open()
                    connection.Close()
                    LicenciaP.ConnectionString = connectionString

                    LicenciaP.CreateLicTable()
                    LicenciaP.SaveLicInfo()
                    LicenciaP = Nothing
                Catch
                    MessageBox.Show("No se dio de alta la licencia del proyecto " & dt.Rows(Actual - 1)("R_Server").ToString, "CreateLic", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try


            Next
            Dim HoraFin As Date = Now
        Catch ex As Exception
            MessageBox.Show("No se pudieron crear las bases de datos locales " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Writes the security code, recovery email, secret question and answer from LicenseObject to
    ''' the license server row with the same R_IdLicense. It rereads CONFIG to get the license
    ''' connection. Nothing other than security code Nothing is guarded: that value throws on Trim
    ''' and ends in the Catch, and the others are sent as empty strings.
    ''' </summary>
    Shared Function UpdateSecurityData(ByRef CONFIG As CLS_Config99, LicenseObject As CLS_LIC_LOCAL) As Boolean
        Try
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios = True Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            Dim strSQL As String
            ' Parameterized update. A license id that matches no row changes nothing and still
            ' returns True.
            strSQL = "UPDATE Licenses SET " &
                                "R_SecurityCode=@SecurityCode, " &
                                "R_Email=@Email, " &
                                "R_SecQuestion=@SecQuestion, " &
                                "R_SecAnswer=@SecAnswer WHERE R_IdLicense=@IdLicense"
            ' SqlParameter objects are created for each call because a parameter can belong to
            ' only one command's collection.
            EjecutarComando(strSQL, CONFIG.CONN_STRING_LICENSE,
                            New SqlParameter("@SecurityCode", LicenseObject.CodigoSeguridad.Trim),
                            New SqlParameter("@Email", If(LicenseObject.Email, String.Empty)),
                            New SqlParameter("@SecQuestion", If(LicenseObject.PreguntaSecreta, String.Empty)),
                            New SqlParameter("@SecAnswer", If(LicenseObject.RespuestaSecreta, String.Empty)),
                            New SqlParameter("@IdLicense", If(LicenseObject.IdLicencia, String.Empty)))

            Return True
        Catch ex As Exception
            MessageBox.Show("No se pudo salvar la información en la base de datos de licencias " & ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Checks a new license before InsertLic. It first requires the serial to be free on the
    ''' license server. It then requires a due date between now and 540 days ahead, a non-blank
    ''' client code and name, and a well-formed email when one is given. It returns at the first
    ''' failure and puts that reason in ans. There is no Catch, so a Nothing ClientCode or
    ''' ClientName throws to the caller.
    ''' </summary>
    Shared Function isValidForInsert(licInfo As CLS_LIC_LOCAL, ByRef ans As String) As Boolean

        Dim dHoy As Date = Now
        ans = String.Empty
        ' SerieDisponible returns False both when the serial is already taken and when the lookup
        ' fails, and both lead to this return.
        Dim OkServer As Boolean = SerieDisponible(licInfo)
        If OkServer = False Then
            ans &= "No es posible conectar al servidor. Verifique la conexión a Internet"
            Return False
        End If

        'Validación de información suficiente

        Dim difDias = DateDiff(DateInterval.Day, dHoy, licInfo.FechaCaducidad, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

        ' Counted in days from now. A due date 541 days ahead is rejected, while 540 days ahead is
        ' accepted as the 18-month limit.
        If difDias < 0 Then
            ans &= "La fecha de caducidad no puede ser menor a la fecha actual"
            Return False
        ElseIf difDias > 540 Then
            ans &= "La fecha de caducidad no puede ser mayor a 18 meses"
            Return False
        End If


        ' A blank code such as "   " is rejected after trimming.
        If licInfo.ClientCode.Trim.Length = 0 Then
            ans &= "La clave del cliente no puede estar vacía"
            Return False
        End If

        If licInfo.ClientName.Trim.Length = 0 Then
            ans &= "La razón social no puede estar vacía"
            Return False
        End If

        ' The email is optional. Only a non-blank value is checked against CheckEmail.
        If licInfo.ClientEmail.Trim.Length > 0 Then
            If CheckEmail(licInfo.ClientEmail.Trim) = False Then
                ans &= "La dirección de correo no es válida"
                Return False
            End If
        End If


        Return True
    End Function
    ''' <summary>
    ''' Records a new license on the license server. It finds the Clients row that matches every
    ''' client field on licInfo, then updates the Licenses row with licInfo's ObjectId with that
    ''' client id, the serial, the due date in yyyyMMdd form, the project limit and the user limit.
    ''' A missing client row throws on Rows(0) and returns False through the Catch.
    ''' </summary>
    Shared Function InsertLic(licInfo As CLS_LIC_LOCAL) As Boolean


        'Inserta la información del cliente
        Dim StrSQL As String
        ' The connection comes from licInfo.ConnectionStringLicServer, which must be set before
        ' calling.
        Dim dao As New CLS_SQL_DATA(licInfo.ConnectionStringLicServer)
        Dim ds As New DataSet("Table")
        Try
            ' R_SponsorCode is matched against ClientComment and R_IdClientType against ClientId.
            ' The caller must fill those properties with the values the Clients row holds.
            StrSQL = "SELECT * FROM Clients WHERE R_ClientCode ='" & licInfo.ClientCode & "' AND " & "R_ClientName='" & licInfo.ClientName & "' AND " & "R_Address='" & licInfo.ClientAddress & "' AND " & "R_EmailAddress='" & licInfo.ClientEmail & "' AND " & "R_SponsorCode='" & licInfo.ClientComment & "' AND " & "R_IdClientType='" & licInfo.ClientId & "' AND " & "R_Phone='" & licInfo.ClientPhone & "'"

            Dim IdClient As String

            ' The adapter is created and then given the client query as its select text, so the
            ' results land in a table named ORDERS.
            dao.SetDataAdapter_("ORDERS")
            dao.DataAdapter.SelectCommand.CommandText = StrSQL
            dao.DataAdapter.Fill(ds, "ORDERS")
            ' Only the first matching client is used. When none matches, this line throws and the
            ' license row is not touched.
            IdClient = ds.Tables("ORDERS").Rows(0)("R_IdClient")

            Dim intExisteRegistro As Integer

            'Inserta la información de la licencia
            StrSQL = "UPDATE Licenses Set R_ConnectionString='" & licInfo.SerieLicencia & "', R_IdClient=" & IdClient & ", R_DueDate='" & FormatoFechaSQL(licInfo.FechaCaducidad) & "', R_MaxProjects=" & licInfo.MaxProyectos & ", R_MaxUsers=" & licInfo.MaxUsuarios & " WHERE R_ObjectId='" & licInfo.ObjectId & "'"

            ' Uses the license server connection from licInfo, the same one that supplied the
            ' client id.
            intExisteRegistro = SqlHelper.ExecuteNonQuery(StrSQL, licInfo.ConnectionStringLicServer)

            ' Only a result of -1 counts as failure here. A result of 0 still returns True.
            If intExisteRegistro = -1 Then
                Return False
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show("No se pudo crear la nueva licencia " & ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when no Licenses row has licInfo's serial. It returns False when the
    ''' serial is already used, and also, after a message box, when the query fails.
    ''' </summary>
    Private Shared Function SerieDisponible(licInfo As CLS_LIC_LOCAL) As Boolean
        Dim dt As New DataTable
        Try
            Dim strSQL As String = "SELECT * FROM Licenses WHERE R_Serial=@Serial"
            Dim connection2 = New SqlClient.SqlConnection(licInfo.ConnectionStringLicServer)
            connection2.Open()
            Dim cmd As New SqlCommand
            cmd.Connection = connection2
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            ' A Nothing serial is sent as an empty string and so matches only rows whose serial is
            ' empty.
            cmd.Parameters.AddWithValue("@Serial", If(licInfo.SerieLicencia, String.Empty))
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            ' Any existing row means the serial is taken.
            If dt.Rows.Count > 0 Then
                Return False
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show("Error al verificar la serie de la licencia " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Accepts a local part and domain of letters, digits, underscore, hyphen and dot, followed by
    ''' a final dot and a 2 to 5 letter suffix. A suffix of 6 letters, or a space anywhere, makes
    ''' the match fail.
    ''' </summary>
    Private Shared Function CheckEmail(ByVal email As String) As Boolean

        ' The anchors ^ and $ require the whole string to match, so trailing text after the suffix
        ' is rejected.
        Dim rex As Match = Regex.Match(email, "^([a-zA-Z0-9_\-\.]+)@([a-zA-Z0-9_\-\.]+)\.([a-zA-Z]{2,5})$")

        If rex.Success Then

            Return True

        Else
            Return False
        End If

    End Function

    Shared Function GetLibraryLics(connString As String, ByRef ObjectCol As CLS_LIC_LOCAL()) As Boolean
        Dim dt As New DataTable

        Try
            ' Only the five columns read in the loop are copied into the records. Everything else
            ' stays at the parameterless constructor's defaults.
            Dim strSQL = "Select * From Licenses WHERE R_IsLibrary = 1 and R_License Not Like '%www.%'"
            Dim connection2 = New SqlClient.SqlConnection(connString)
            connection2.Open()
            Dim cmd As New SqlCommand
            cmd.Connection = connection2
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            Dim da As New SqlDataAdapter(cmd)

            da.Fill(dt)
            ' The array starts with one slot. Slot 0 is never filled, and entries begin at 1.
            ReDim ObjectCol(0)
            If dt.Rows.Count = 0 Then
                ' Callers must handle a Nothing array as the empty result, because True alone does
                ' not mean any entries exist.
                ObjectCol = Nothing
                Return True
            End If



            Dim NumLigns = dt.Rows.Count

            Dim Actual As Integer

            ' Each pass grows the array by one. With 3 rows, the final length is 4, and entries
            ' sit at indexes 1 to 3 with row Actual - 1 in slot Actual.
            For Actual = 1 To NumLigns


                'Creamos un objeto por cada licencia de librería encontrada
                ReDim Preserve ObjectCol(Actual)
                ObjectCol(Actual) = New CLS_LIC_LOCAL
                ObjectCol(Actual).IdLicencia = dt.Rows(Actual - 1)("R_IdLicense").ToString.Trim
                ObjectCol(Actual).comment = dt.Rows(Actual - 1)("R_Comment").ToString.Trim
                ObjectCol(Actual).LibraryName = dt.Rows(Actual - 1)("R_LibraryName").ToString.Trim
                ObjectCol(Actual).ObjectId = dt.Rows(Actual - 1)("R_ObjectId").ToString.Trim
                ObjectCol(Actual).SerieLicencia = dt.Rows(Actual - 1)("R_Serial").ToString.Trim
            Next
            Return True

        Catch ex As Exception
            MessageBox.Show("No es posible obtener la información del servidor de licenciamiento " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the other GetLibraryLics overload, but filters on R_IsLibrary = libCategory instead
    ''' of 1, with the same index-1 layout and the same Nothing for an empty result.
    ''' </summary>
    Shared Function GetLibraryLics(connString As String, ByRef ObjectCol As CLS_LIC_LOCAL(), libCategory As Integer) As Boolean
        Dim dt As New DataTable

        Try
            ' libCategory is an Integer, so only a number can be joined into the filter.
            Dim strSQL = "Select * From Licenses WHERE R_IsLibrary = " & libCategory & " and R_License Not Like '%www.%'"
            Dim connection2 = New SqlClient.SqlConnection(connString)
            connection2.Open()
            Dim cmd As New SqlCommand
            cmd.Connection = connection2
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            Dim da As New SqlDataAdapter(cmd)

            da.Fill(dt)
            ReDim ObjectCol(0)
            If dt.Rows.Count = 0 Then
                ObjectCol = Nothing
                Return True
            End If



            Dim NumLigns = dt.Rows.Count

            Dim Actual As Integer

            For Actual = 1 To NumLigns


                'Creamos un objeto por cada licencia de librería encontrada
                ReDim Preserve ObjectCol(Actual)
                ObjectCol(Actual) = New CLS_LIC_LOCAL
                ObjectCol(Actual).IdLicencia = dt.Rows(Actual - 1)("R_IdLicense").ToString.Trim
                ObjectCol(Actual).comment = dt.Rows(Actual - 1)("R_Comment").ToString.Trim
                ObjectCol(Actual).LibraryName = dt.Rows(Actual - 1)("R_LibraryName").ToString.Trim
                ObjectCol(Actual).ObjectId = dt.Rows(Actual - 1)("R_ObjectId").ToString.Trim
                ObjectCol(Actual).SerieLicencia = dt.Rows(Actual - 1)("R_Serial").ToString.Trim
            Next
            Return True

        Catch ex As Exception
            MessageBox.Show("No es posible obtener la información del servidor de licenciamiento " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns every Licenses row from the given server as a DataTable.
    ''' </summary>
    Public Shared Function getAllLicense(ConnectionStringLicServer As String) As DataTable
        Dim dt As New DataTable
        Try
            Dim strSQL = "Select * From Licenses"
            Dim connection2 = New SqlClient.SqlConnection(ConnectionStringLicServer)
            connection2.Open()
            Dim cmd As New SqlCommand
            cmd.Connection = connection2
            cmd.CommandTimeout = 999
            cmd.CommandText = strSQL
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            MessageBox.Show("Error al obtener la información del servidor de licenciamiento " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Nothing here signals failure, which is different from an empty table returned when
            ' the query succeeds with no rows.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Records a payment. It first updates the license's due date in yyyyMMdd form and its project
    ''' and user limits, matched on IdLicencia. It inserts into Payments only when that update
    ''' returns 0, and returns True only when the insert also returns 0. Any other result returns
    ''' False without a message. Exceptions show a message and return False.
    ''' </summary>
    Shared Function InsertPaymentInfo(ByRef CONFIG As CLS_Config99, LicenseObject As CLS_LIC_LOCAL) As Boolean
        Try


            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            ' Same connection setup as the other shared methods. Blank license settings give the
            ' fixed literal as the connection string, and the statement below then fails into the
            ' Catch.
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios = True Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            Dim StrSQL As String

            StrSQL = "UPDATE Licenses Set " &
                        "R_DueDate='" & Format(LicenseObject.FechaCaducidad, "yyyyMMdd") & "', " &
                        "R_MaxProjects='" & LicenseObject.MaxProyectos & "', " &
                        "R_MaxUsers='" & LicenseObject.MaxUsuarios & "' WHERE R_IdLicense='" &
                        LicenseObject.IdLicencia & "'"

            'Actualizar la información de la licencia, con la nueva información de fecha de ingreso
            Dim Resp = SqlHelper.ExecuteNonQuery(StrSQL, CONFIG.CONN_STRING_LICENSE)
            ' The insert runs only when the update result is 0, so the two results determine
            ' together whether the payment is stored.
            If Resp = 0 Then



                ' The payment row is keyed by the license id in R_Serial, together with the
                ' amount, the payment date as text and the comment.
                StrSQL = "INSERT INTO Payments (
                R_Serial, 
                R_Amount, 
                R_Date, 
                R_Comment) VALUES (" &
                    LicenseObject.IdLicencia & "," &
                    LicenseObject.PaymentAmount & ",'" &
                    LicenseObject.PaymentDate & "',""" &
                    LicenseObject.PaymentComment &
                    """)"

                Resp = SqlHelper.ExecuteNonQuery(StrSQL, CONFIG.CONN_STRING_LICENSE)
                ' The same 0 test is applied to the insert result.
                If Resp = 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If


        Catch ex As Exception
            MessageBox.Show("No se pudo registrar el pago de la licencia. " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Updates library pricing, category and project name on the license row whose R_IdLicense
    ''' equals ProjectId. It then calls UpdateLibraryData to set the name and description on the row
    ''' for LicenseId. The result of the second call is ignored. True means no exception reached
    ''' this method.
    ''' </summary>
    Shared Function UpdateLibraryInfo(ByRef CONFIG As CLS_Config99, ProjectId As String, LibCategory As String, ProjectDescription As String, LibPrice As String, LicenseId As String, LibName As String, LibDescription As String) As Boolean
        Try
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios = True Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            Dim StrSQL As String
            ' The row is selected by ProjectId, not by the LicenseId that UpdateLibraryData uses.
            StrSQL = "UPDATE Licenses Set R_LibraryPrice= @LibraryPrice, R_IsLibrary = @IsLibrary, R_ProjectName=@ProjectName WHERE R_IdLicense = @IdLicense"
            EjecutarComando(StrSQL, CONFIG.CONN_STRING_LICENSE,
                            New SqlParameter("@LibraryPrice", If(LibPrice, String.Empty)),
                            New SqlParameter("@IsLibrary", If(LibCategory, String.Empty)),
                            New SqlParameter("@ProjectName", If(ProjectDescription, String.Empty)),
                            New SqlParameter("@IdLicense", If(ProjectId, String.Empty)))
            ' UpdateLibraryData rereads CONFIG and handles its own errors. If it fails, the user
            ' sees its message box, but this method still returns True.
            UpdateLibraryData(CONFIG, LicenseId, LibName, LibDescription)
            Return True
        Catch ex As Exception
            MessageBox.Show("No se pudo modificar la información del cliente " & ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sets R_LibraryName and R_Comment on the license row with this id, which are the two columns
    ''' GetLibraryLics reads into LibraryName and comment. It rereads CONFIG for the license
    ''' connection each time.
    ''' </summary>
    Shared Function UpdateLibraryData(ByRef CONFIG As CLS_Config99, LicenseId As String, LibName As String, LibDescription As String) As Boolean
        Try


            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
            Dim Vacios As Boolean = Trim(CONFIG.LicenseServer) = String.Empty Or
            Trim(CONFIG.LicenseUsername) = String.Empty Or
            Trim(CONFIG.LicensePassword) = String.Empty Or
            Trim(CONFIG.DbLicense) = String.Empty
            If Vacios = True Then
                CONFIG.CONN_STRING_LICENSE = "x"
            Else
                CONFIG.CONN_STRING_LICENSE = CONFIG.LicenseConnectionString
            End If

            Dim StrSQL As String
            ' A license id that matches no row changes nothing and still returns True.
            StrSQL = "UPDATE Licenses Set R_LibraryName=@LibraryName, R_Comment = @Comment WHERE R_IdLicense = @IdLicense"
            EjecutarComando(StrSQL, CONFIG.CONN_STRING_LICENSE,
                            New SqlParameter("@LibraryName", If(LibName, String.Empty)),
                            New SqlParameter("@Comment", If(LibDescription, String.Empty)),
                            New SqlParameter("@IdLicense", If(LicenseId, String.Empty)))
            Return True
        Catch ex As Exception
            MessageBox.Show("No se pudo modificar la información del cliente " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one parameterized statement on a connection of its own, which the Using blocks dispose
    ''' even on error, and returns the rows affected. It does not touch the shared connection, so it
    ''' cannot disturb a connection string set by ConectarBD.
    ''' </summary>
    Private Shared Function EjecutarComando(ByVal strSQL As String, ByVal conexion As String, ByVal ParamArray parametros As SqlParameter()) As Integer
        Using connection As New SqlConnection(conexion)
            Using cmd As New SqlCommand(strSQL, connection)
                cmd.CommandTimeout = 999
                ' Each SqlParameter may belong to only one collection, so callers build new
                ' parameters for every call instead of reusing them.
                cmd.Parameters.AddRange(parametros)
                connection.Open()
                ' Returning inside the Using blocks still disposes the command and closes the
                ' connection.
                Return cmd.ExecuteNonQuery()
            End Using
        End Using
    End Function

#End Region


End Class
End Namespace
