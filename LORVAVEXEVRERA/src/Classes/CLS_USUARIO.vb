Imports System.IO
Imports System.Text
Imports Microsoft.SqlServer.Management.Smo.Agent
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
''' <summary>
''' A user record that can be read from the USUARIO table of the pass database or from the USERS
''' table of DbMinetra, and written back with SQL built from its fields. Fields such as m_EMAIL,
''' m_NIVEL, m_DIAINI, m_DIAS, m_UseEmail and the weekday flags are used here but declared in
''' CLS_ELEMENTO. The loaders merge one user row with that user's group rows into an instance. The
''' write methods then keep GRUPO_USER and the permission set in step with the USUARIO row.
''' </summary>
<Serializable()> Public Class CLS_USUARIO
    Inherits CLS_ELEMENTO

#Region "DECLARACIONES"

    ''' <summary>
    ''' Primary key taken from USUARIO.ID or USERS.Id. DeleteUser, the GRUPO_USER rebuild in
    ''' UpdateUser and the permission saves all use it as their key, while the USUARIO update itself
    ''' matches on m_INICIALES.
    ''' </summary>
    Protected m_ID As Integer
    Protected m_INICIALES As String
    Protected m_NOMBRE As String
    Protected m_LOGIN As String
    ''' <summary>
    ''' Holds the form returned by Decodifica_ when a user is loaded. Every write path runs it
    ''' through Codifica_ again, so it must be set to the plain value and not to the stored text.
    ''' </summary>
    Protected m_PASS As String
    Protected m_PUESTO As Integer
    Protected m_CODIGO As String
    Protected m_IniSesion As String
    ''' <summary>
    ''' Written to USUARIO.IdJefe. GetInicialesSubordinados and GetLoginSubordinados follow that
    ''' column downward to collect everyone who reports to a user.
    ''' </summary>
    Protected m_IdJefe As Integer
    ''' <summary>
    ''' Single group used by InsertUser when GroupsIds is empty and by UpdateUser when GroupsIds is
    ''' Nothing. It is also the only group written by Insert2User, Update2User and Update2FenreVik.
    ''' Loaders store 1 here when the group id is DBNull.
    ''' </summary>
    Protected m_GroupId As Integer
    Protected m_PositionCode As String
    Protected m_GroupCode As String
    ''' <summary>
    ''' One entry per group of the user. InsertUser and UpdateUser delete the user's old GRUPO_USER
    ''' rows and then turn each entry into a new one.
    ''' </summary>
    Protected m_GroupsIds As New List(Of Integer)
    Protected m_GroupsNames As New List(Of String)
    ''' <summary>
    ''' Filled only by GetEntityObject(sql), with one CLS_GROUP for each row that FillGroupData
    ''' returns.
    ''' </summary>
    Protected m_GroupsInfo As New List(Of CLS_GROUP)
    Protected m_ADUserGUID As String 'identificador del usuario en Active Directory

    Public Sub New()
        MyBase.New()
        ' m_PERMISOS is inherited. A fresh CLS_PERMISOS here lets Save and DeleteByUser run on a
        ' user built in code. GetEntityObject(sql) later replaces it with the permission set
        ' loaded for the current system.
        m_PERMISOS = New CLS_PERMISOS
    End Sub

    Public Property ID() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal value As Integer)
            m_ID = value
        End Set
    End Property

    Public Property Iniciales() As String
        Get
            Return m_INICIALES
        End Get
        Set(ByVal value As String)
            m_INICIALES = value
        End Set
    End Property

    Public Property Nombre() As String
        Get
            Return m_NOMBRE
        End Get
        Set(ByVal value As String)
            m_NOMBRE = value
        End Set
    End Property

    Public Property Login() As String
        Get
            Return m_LOGIN
        End Get
        Set(ByVal value As String)
            m_LOGIN = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_PASS
        End Get
        Set(ByVal value As String)
            m_PASS = value
        End Set
    End Property

    Public Property Puesto() As Integer
        Get
            Return m_PUESTO
        End Get
        Set(ByVal value As Integer)
            m_PUESTO = value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return m_CODIGO
        End Get
        Set(ByVal value As String)
            m_CODIGO = value
        End Set
    End Property

    Public Property IniSesion() As String
        Get
            Return m_IniSesion
        End Get
        Set(ByVal value As String)
            m_IniSesion = value
        End Set
    End Property

    Public Property IdJefe() As Integer
        Get
            Return m_IdJefe
        End Get
        Set(ByVal value As Integer)
            m_IdJefe = value
        End Set
    End Property

    Public Property GroupId() As Integer
        Get
            Return m_GroupId
        End Get
        Set(ByVal value As Integer)
            m_GroupId = value
        End Set
    End Property

    Public Property PositionCode() As String
        Get
            Return m_PositionCode
        End Get
        Set(ByVal value As String)
            m_PositionCode = value
        End Set
    End Property

    Public Property GroupCode() As String
        Get
            Return m_GroupCode
        End Get
        Set(ByVal value As String)
            m_GroupCode = value
        End Set
    End Property

    ''' <summary>
    ''' UpdateUser treats the two empty states differently. Setting this to Nothing makes it write
    ''' GroupId as the only group. An empty list leaves the user with no GRUPO_USER rows after the
    ''' update.
    ''' </summary>
    Public Property GroupsIds() As List(Of Integer)
        Get
            Return m_GroupsIds
        End Get
        Set(ByVal value As List(Of Integer))
            m_GroupsIds = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by the DbMinetra loaders, from the IsAdmin column. The USUARIO loaders express
    ''' superuser status through m_NIVEL = 1 instead.
    ''' </summary>
    Public Property IsSuperUser As Boolean
    ''' <summary>
    ''' Position key read from USERS.Position, and written back to that column by ImportToDbMinetra.
    ''' The numeric USUARIO.PUESTO is kept separately in Puesto.
    ''' </summary>
    Public Property ClavePuesto As String
    ''' <summary>
    ''' Read only by ImportToDbMinetra, which stores it in USERS.BossUserInitials. None of the
    ''' loaders here assign it.
    ''' </summary>
    Public Property InicialesJefe As String

#End Region


#Region "DB MANAGER"

    ''' <summary>
    ''' UI entry point for inserting. Errors from InsertUser arrive with their prefix already added
    ''' and are shown in a message box, after which 0 is returned. Callers should therefore treat
    ''' only a positive result as a new user id.
    ''' </summary>
    Public Overridable Function Insert() As Integer

        Try
            Return InsertUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Shows any error and then reaches the end of the function without a Return, which in VB
    ''' yields the Integer default 0. Otherwise it returns the row count from DeleteUser.
    ''' </summary>
    Public Overridable Function Delete() As Integer

        Try
            Return DeleteUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns UpdateUser's result, which is the value of the permission save rather than a USUARIO
    ''' row count, or 0 after an error has been shown.
    ''' </summary>
    Public Overridable Function Update() As Integer
        Try
            Return UpdateUser()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return 0
        End Try
    End Function

#End Region

    Public Property GroupsNames() As List(Of String)
        Get
            Return m_GroupsNames
        End Get
        Set(ByVal value As List(Of String))
            m_GroupsNames = value
        End Set
    End Property

    Public Property GroupsInfo() As List(Of CLS_GROUP)
        Get
            Return m_GroupsInfo
        End Get
        Set(ByVal value As List(Of CLS_GROUP))
            m_GroupsInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Identificador del usuario del Active Directory
    ''' </summary>
    Public Property ADUserGUID() As String
        Get
            ' Both accessors normalise the value: blank or Nothing becomes String.Empty, and
            ' anything else is trimmed and upper-cased. For example, " ab12-cd " is read back as
            ' "AB12-CD", even if it was placed in the field directly without the setter.
            Return If(String.IsNullOrWhiteSpace(m_ADUserGUID), String.Empty, m_ADUserGUID.Trim.ToUpper)
        End Get
        Set(ByVal value As String)
            ' Because the setter already upper-cases, the extra ToUpper that InsertUser and
            ' UpdateUser apply before Codifica_ leaves values set through the property unchanged.
            m_ADUserGUID = If(String.IsNullOrWhiteSpace(value), String.Empty, value.Trim.ToUpper)
        End Set
    End Property


#Region "FUNCIONES"

    ''' <summary>
    ''' Prepara un texto para usarse dentro de una cadena SQL entre comillas
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubles every single quote so the value can sit inside a '...' literal; for example it's
        ' becomes it''s. Nothing becomes an empty string, so a missing value is written as '' and
        ' never as NULL.
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts the USUARIO row and reads the new ID through OUTPUT INSERTED.ID, then rebuilds
    ''' GRUPO_USER for that ID, then saves the permissions. The insert and the group batch are two
    ''' separate SqlHelper calls, so the user row already exists before the group step runs. Every
    ''' exception is rewrapped with the "ERROR AL INSERTAR USUARIO" prefix, which Insert then shows.
    ''' </summary>
    Public Overridable Function InsertUser() As Integer

        Dim sql As String
        Dim IdUsuario As Integer
        Dim index As New CLS_SQL_DATA(CONFIG.CONN_STRING_PASS)

        Try

            ' {0} and {1} are left in the text as slots for the optional ADUserGUID column name
            ' and its value, and String.Format fills them once the schema has been checked.
            ' Numbers are concatenated bare, text goes through SqlText inside quotes, and the two
            ' times are rendered with LOCAL_TIME_FORMAT.
            sql = "INSERT INTO USUARIO " &
                   "(INICIALES,NOMBRE,LOGIN,PASSWORD,EMAIL,PUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN,CODIGO,IdJefe,UseEmail{0} " &
                   ") " &
                  "OUTPUT INSERTED.ID Values(" &
                   "'" & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "'," &
                   "" & m_PUESTO.ToString & "," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "'," &
                   "'" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "','" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "','" & SqlText(m_CODIGO) & "'," & m_IdJefe & "," & m_UseEmail & "{1});"

            'Nuevo Bloque:Carga el USUARIO en la BD (FUERA DE TRANSACCION) para obtener el ID del usuario insertado
            Dim UserFieldExist As Boolean = UserFieldExists("ADUserGUID")
            ' USUARIO may or may not have an ADUserGUID column. If it does, a blank GUID is
            ' written as '' and any other value as Codifica_ of its upper-case form, the same form
            ' GetUsuarioByActiveDirectoryGUID_ searches for. If it does not, both slots collapse
            ' to nothing and the column list stays as before.
            If UserFieldExist Then
                If String.IsNullOrWhiteSpace(Me.m_ADUserGUID) Then
                    sql = String.Format(sql, ",ADUserGUID", String.Format(",'{0}'", String.Empty)) 'Actualiza la consulta SQL para insertar el Identificador único del usuario
                Else
                    sql = String.Format(sql, ",ADUserGUID", String.Format(",'{0}'", SqlText(Codifica_(Me.m_ADUserGUID.ToUpper)))) 'Actualiza la consulta SQL para insertar el Identificador único del usuario
                End If
            Else
                sql = String.Format(sql, String.Empty, String.Empty)
            End If

            ' CInt of the OUTPUT value. An id of 0 or less skips both the group step and the
            ' permission step and is returned unchanged.
            IdUsuario = CInt(SqlHelper.ExecuteScalar(sql, CONFIG.CONN_STRING_PASS))
            If IdUsuario > 0 Then
                'Asignación de los grupos del usuario
                Dim sqlGrupos As String
                ' Deleting before inserting makes this step repeatable: whatever GRUPO_USER rows
                ' exist for the id are replaced by exactly the current group list.
                sql = "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & IdUsuario & "; "
                sqlGrupos = String.Empty
                If GroupsIds.Count > 0 Then
                    ' Each group becomes its own INSERT, with ID_USER taken from
                    ' [GLOBAL].gUsuario.ID. For example, GroupsIds {3,8} for new id 42 with
                    ' gUsuario.ID 1 appends VALUES(3,42, 1) and VALUES(8,42, 1) after the DELETE.
                    GroupsIds.ForEach(Sub(IdGrupo As Integer) sqlGrupos = sqlGrupos & "INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & IdGrupo & "," & IdUsuario & ", " & [GLOBAL].gUsuario.ID & ");")
                    sql += sqlGrupos.TrimEnd(","c)
                Else
                    ' When GroupsIds is empty, the single GroupId is written instead, so a user
                    ' created here always ends up with at least one GRUPO_USER row.
                    sql = sql & "INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & GroupId & "," & IdUsuario & ", " & [GLOBAL].gUsuario.ID & "); "
                End If
                sql += vbCrLf
                'fin del bloque
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            End If

            ' Permissions are saved under the new id only after the group rows have been written.
            If IdUsuario > 0 Then m_PERMISOS.Save(IdUsuario)

            Return IdUsuario

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL INSERTAR USUARIO; {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Removes, in one batch, the boss links in both directions (this user as subordinate and as
    ''' boss), then the group rows, then the USUARIO row, so dependent rows go before the parent.
    ''' Permissions are deleted afterwards through m_PERMISOS, and only if the batch did not throw.
    ''' Everything is keyed on m_ID, so ID must hold the user's real id.
    ''' </summary>
    Public Overridable Function DeleteUser() As Integer

        Dim sql As String
        Dim Eliminado As Integer

        Try
            sql = "DELETE FROM USUARIO_JEFE WHERE ID_USUARIO= " & m_ID.ToString & " OR ID_JEFE= " & m_ID.ToString & "; " &
                  "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & m_ID.ToString & "; " &
                  "DELETE FROM USUARIO WHERE ID=" & m_ID.ToString
            Eliminado = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            m_PERMISOS.DeleteByUser(m_ID)
            Return Eliminado

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL ELIMINAR EL USUARIO; {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Rewrites every editable column of the USUARIO row whose INICIALES equal m_INICIALES, so the
    ''' initials themselves cannot be changed here. When at least one row is affected, GRUPO_USER is
    ''' rebuilt for m_ID. The method returns what m_PERMISOS.Save returns, and the permissions are
    ''' saved even when no row matched.
    ''' </summary>
    Public Overridable Function UpdateUser() As Integer
        Dim sql As String
        Dim UserFieldExist As Boolean
        Dim Exito As Integer
        Dim data As New DataTable
        Dim index As New CLS_SQL_DATA(CONFIG.CONN_STRING_PASS)

        Try

            ' Only one slot, {0}, is reserved here. It receives the optional ", [ADUserGUID]=..."
            ' assignment, placed after UseEmail and before the WHERE clause.
            sql = "UPDATE USUARIO " &
                     "SET NOMBRE    = '" & SqlText(m_NOMBRE) & "', " &
                         "LOGIN      = '" & SqlText(m_LOGIN) & "', " &
                         "PASSWORD   = '" & SqlText(Codifica_(m_PASS)) & "', " &
                         "EMAIL      = '" & SqlText(m_EMAIL) & "', " &
                         "PUESTO     = " & m_PUESTO.ToString & ", " &
                         "NIVEL      = " & m_NIVEL.ToString & ", " &
                         "DiaINI     = " & m_DIAINI.ToString & ", " &
                         "DiaFIN     = " & m_DIAFIN.ToString & ", " &
                         "DIAS       = '" & SqlText(m_DIAS) & "', " &
                         "HORAINI    = '" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "', " &
                         "HORAFIN    = '" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "'," &
                         "CODIGO     = '" & SqlText(m_CODIGO) & "', " &
                         "IdJefe     = " & m_IdJefe & "," &
                         "UseEmail    = " & m_UseEmail & "{0} " &
                     "WHERE INICIALES = '" & SqlText(m_INICIALES) & "'"

            'Nuevo Bloque: Comprueba si existe el campo personalizado y agrega el parámetro correspondiente
            UserFieldExist = UserFieldExists("ADUserGUID")
            ' Same optional-column handling as InsertUser. A blank GUID clears the column to '',
            ' and any other value is stored as Codifica_ of the upper-case GUID.
            If UserFieldExist Then
                If String.IsNullOrWhiteSpace(m_ADUserGUID) Then
                    sql = String.Format(sql, String.Format(", [ADUserGUID]='{0}'", String.Empty))  'Actualiza la consulta SQL para actualizar el Identificador único del usuario
                Else
                    sql = String.Format(sql, String.Format(", [ADUserGUID]='{0}'", SqlText(Codifica_(Me.m_ADUserGUID.ToUpper)))) 'Actualiza la consulta SQL para actualizar el Identificador único del usuario
                End If
            Else
                sql = String.Format(sql, String.Empty)
            End If
            'Fin del bloque

            Exito = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            If Exito > 0 Then
                'Asignación de los grupos del usuario
                Dim sqlGrupos As String
                ' Exito is reused here to hold the user id for the group rebuild, so from this
                ' point it no longer means a row count.
                Exito = ID
                sql = "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & Exito & "; "
                sqlGrupos = String.Empty
                ' Unlike InsertUser, this tests for Nothing rather than for an empty list. An
                ' empty GroupsIds deletes every group row and inserts none, and only a Nothing
                ' list falls back to GroupId.
                If GroupsIds IsNot Nothing Then
                    GroupsIds.ForEach(Sub(IdGrupo As Integer) sqlGrupos = sqlGrupos & "INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & IdGrupo & "," & Exito & ", " & [GLOBAL].gUsuario.ID & ");")
                    sql += sqlGrupos.TrimEnd(","c)
                Else
                    sql = sql & "INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & GroupId & "," & Exito & ", " & [GLOBAL].gUsuario.ID & "); "
                End If
                sql += vbCrLf
                'fin del bloque
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            End If

            ' The USUARIO row was matched by initials but the permissions are saved under m_ID, so
            ' both must belong to the same user.
            Exito = m_PERMISOS.Save(m_ID)

            Return Exito

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL ACTUALIZAR EL USUARIO; {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Writes the password already held in m_PASS to the database again.
    ''' </summary>
    Public Function SetPassword() As Integer

        Return SetPassword(m_PASS)

    End Function

    ''' <summary>
    ''' Writes Codifica_(cPASS) to the row whose INICIALES equal m_INICIALES. Once the update has
    ''' run without error, it keeps the plain cPASS in m_PASS so that later full updates write the
    ''' same password. It returns the affected row count, where 0 means no user has those initials.
    ''' On error it shows a message, returns 0 and leaves m_PASS unchanged.
    ''' </summary>
    Public Function SetPassword(ByVal cPASS As String) As Integer

        Dim sql As String
        Dim Exito As Integer

        Try

            sql = "UPDATE USUARIO " & _
                  "SET PASSWORD = '" & SqlText(Codifica_(cPASS)) & "' " & _
                  "WHERE INICIALES = '" & SqlText(m_INICIALES) & "'"

            Exito = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            m_PASS = cPASS

            Return Exito

        Catch ex As Exception
            MessageBox.Show("ERROR AL ACTUALIZAR PASSWORD; " & ex.Message)
            Return 0
        End Try

    End Function

#End Region


#Region "USUARIOS"

    ''' <summary>
    ''' Esta función busca el usuario indicado: sì LOGIN y PASS son iguales 
    ''' </summary>
    Public Shared Function ExistUsuario_(ByVal cLOGIN As String, ByVal cPASS As String) As Boolean

        ' CONFIG_CORP.DbMinetraServer chooses the source: blank means USUARIO in the pass
        ' database, otherwise USERS in DbMinetra. On the pass path the per-login configuration is
        ' loaded first, because it may replace [GLOBAL].CONFIG, and the next call then reads the
        ' connection string from the configuration that is current at that point. Any exception
        ' shows a message and yields False.
        Try

            If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbMinetraServer) Then
                LoadPassConnectionString(cLOGIN)
                Return ExistUsuario_(cLOGIN, cPASS, CONFIG.PassConnectionString)
            Else 'DbMinetra
                Return ExistUsuarioDbMinetra(cLOGIN, cPASS, CONFIG_CORP.DbMinetraConnectionString)
            End If

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO; " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Esta función busca el usuario indicado: sì LOGIN y PASS son iguales 
    ''' </summary>
    Public Shared Function ExistUsuario_(ByVal cLOGIN As String, ByVal cPASS As String, ByVal PassConnectionString As String) As Boolean

        Dim Sql As String
        Dim Data As DataTable

        Try

            ' Matches only when the stored PASSWORD equals Codifica_ of the supplied password, so
            ' the check depends on Codifica_ producing the same text for the same input. A Nothing
            ' or empty result table gives False.
            Sql = String.Format("SELECT 1 FROM USUARIO WHERE LOGIN= '{0}' AND PASSWORD= '{1}' ", SqlText(cLOGIN), SqlText(Funciones.Codifica_(cPASS)))
            Data = SqlHelper.ExecuteDatatable(Sql, PassConnectionString)
            If Not Data Is Nothing Then
                If Data.Rows.Count > 0 Then Return True
            End If

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO; " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Esta función busca el usuario indicado: sì LOGIN y PASS son iguales 
    ''' </summary>
    Public Shared Function ExistUsuarioDbMinetra(ByVal cLOGIN As String, ByVal cPASS As String, ByVal PassConnectionString As String) As Boolean

        Dim Sql As String
        Dim Data As DataTable

        Try

            ' Same check against DbMinetra, whose USERS table names the columns Login and
            ' Password.
            Sql = String.Format("SELECT 1 FROM USERS WHERE Login= '{0}' AND Password= '{1}' ", SqlText(cLOGIN), SqlText(Funciones.Codifica_(cPASS)))
            Data = SqlHelper.ExecuteDatatable(Sql, PassConnectionString)
            If Not Data Is Nothing Then
                If Data.Rows.Count > 0 Then Return True
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR AL BUSCAR USUARIO EN DbMinetra; {0}", ex.Message))
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns the user's initials followed by those of every direct and indirect subordinate,
    ''' separated by commas and collected depth-first. For example, with GetAllUsuario_ ordered by
    ''' initials: B (ID 7) and D both have IdJefe 5, the ID of A, and C has IdJefe 7; the result for
    ''' A is A,B,C,D. A Nothing user throws before any query runs.
    ''' </summary>
    Public Function GetInicialesYSusSubordinados(Usuario As CLS_USUARIO) As String

        If Usuario Is Nothing Then Throw New Exception("El Usuario no puede ser una referecia nula.")
        Dim Result As New StringBuilder

        Result.Append(Usuario.Iniciales)

        Dim dtAllUsers As DataTable = GetAllUsuario_()
        Result.Append(GetInicialesSubordinados(Usuario.ID, dtAllUsers))

        Return Result.ToString

    End Function

    ''' <summary>
    ''' Recursive step. It selects the current rows whose IdJefe equals UserId, appends "," plus
    ''' each one's initials, and descends into that person's own subordinates before moving to the
    ''' next sibling. A Nothing or empty table, or a user nobody reports to, contributes an empty
    ''' string.
    ''' </summary>
    Public Function GetInicialesSubordinados(ByVal UserId As Integer, ByVal dtUsuarios As DataTable) As String

        Dim Result As New StringBuilder
        If dtUsuarios IsNot Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
            Dim res As DataRow() = dtUsuarios.Select(String.Format("IdJefe={0}", UserId), String.Empty, DataViewRowState.CurrentRows)
            If res IsNot Nothing AndAlso res.Length > 0 Then
                For Each row As DataRow In res
                    Result.Append("," & row("INICIALES").ToString)
                    ' row("ID") arrives as Object and is converted to Integer when passed as
                    ' UserId.
                    Result.Append(GetInicialesSubordinados(row("ID"), dtUsuarios))
                Next
            End If
        End If

        Return Result.ToString

    End Function

    ''' <summary>
    ''' Same depth-first walk as GetInicialesYSusSubordinados, but it collects LOGIN values,
    ''' starting with the user's own login.
    ''' </summary>
    Public Function GetLoginYSusSubordinados(Usuario As CLS_USUARIO) As String

        If Usuario Is Nothing Then Throw New Exception("El Usuario no puede ser una referecia nula.")
        Dim Result As New StringBuilder

        Result.Append(Usuario.Login)

        Dim dtAllUsers As DataTable = GetAllUsuario_()
        Result.Append(GetLoginSubordinados(Usuario.ID, dtAllUsers))

        Return Result.ToString

    End Function

    ''' <summary>
    ''' Mirror of GetInicialesSubordinados on the LOGIN column, so its output order matches the
    ''' initials list position for position.
    ''' </summary>
    Public Function GetLoginSubordinados(ByVal UserId As Integer, ByVal dtUsuarios As DataTable) As String

        Dim Result As New StringBuilder
        If dtUsuarios IsNot Nothing AndAlso dtUsuarios.Rows.Count > 0 Then
            Dim res As DataRow() = dtUsuarios.Select(String.Format("IdJefe={0}", UserId), String.Empty, DataViewRowState.CurrentRows)
            If res IsNot Nothing AndAlso res.Length > 0 Then
                For Each row As DataRow In res
                    Result.Append("," & row("LOGIN").ToString)
                    Result.Append(GetLoginSubordinados(row("ID"), dtUsuarios))
                Next
            End If
        End If

        Return Result.ToString

    End Function

    ''' <summary>
    ''' Variant of InsertUser for an explicit connection string. It has no ADUserGUID slot, writes
    ''' only the single GroupId to GRUPO_USER and does not save permissions. Afterwards m_PERMISOS
    ''' is replaced by an empty CLS_PERMISOS. It returns the new id, or 0 after showing the error.
    ''' </summary>
    Public Overridable Function Insert2User(ByVal ConexionPass As String) As Integer

        Dim sql As String
        Dim Exito As Integer
        Dim index As New CLS_SQL_DATA(ConexionPass)

        Try
            sql = "INSERT USUARIO " &
                      "( INICIALES,NOMBRE,LOGIN,PASSWORD,EMAIL,PUESTO,NIVEL,DIAINI,DIAFIN,DIAS,HORAINI,HORAFIN,CODIGO,IdJefe,UseEmail" &
                      ") " &
                    "OUTPUT INSERTED.ID Values(" &
                      "'" & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "'," &
                      "" & m_PUESTO.ToString & "," & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "'," &
                      "'" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "','" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "','" & SqlText(m_CODIGO) & "'," & m_IdJefe & "," & m_UseEmail &
                    ")"
            Exito = CInt(SqlHelper.ExecuteScalar(sql, ConexionPass))
            ' The group step runs only for a positive id. Its delete-then-insert leaves exactly
            ' one GRUPO_USER row, for GroupId, with ID_USER from [GLOBAL].gUsuario.ID.
            If Exito > 0 Then
                'Asignación del grupo del usuario
                sql = "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & Exito & "; INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & GroupId & "," & Exito & ", " & [GLOBAL].gUsuario.ID & ")"
                'fin del bloque
                SqlHelper.ExecuteNonQuery(sql, ConexionPass)
            End If

            ' The permission set is reset even when the insert returned no id.
            m_PERMISOS = New CLS_PERMISOS
            Return Exito

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR AL INSERTAR USUARIO; {0}", ex.Message))
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Same update as UpdateUser, but on the given connection and without the ADUserGUID column or
    ''' any permission step. It returns m_ID when a row with these initials was updated, the row
    ''' count 0 when none matched, and 0 after an error message.
    ''' </summary>
    Public Overridable Function Update2User(ByVal ConexionPass As String) As Integer
        Dim sql As String
        Dim Exito As Integer
        Dim data As New DataTable
        Dim index As New CLS_SQL_DATA(ConexionPass)
        Try

            sql = "UPDATE USUARIO " &
                     "SET NOMBRE    = '" & SqlText(m_NOMBRE) & "', " &
                         "LOGIN      = '" & SqlText(m_LOGIN) & "', " &
                         "PASSWORD   = '" & SqlText(Codifica_(m_PASS)) & "', " &
                         "EMAIL      = '" & SqlText(m_EMAIL) & "', " &
                         "PUESTO     = " & m_PUESTO.ToString & ", " &
                         "NIVEL      = " & m_NIVEL.ToString & ", " &
                         "DiaINI     = " & m_DIAINI.ToString & ", " &
                         "DiaFIN     = " & m_DIAFIN.ToString & ", " &
                         "DIAS       = '" & SqlText(m_DIAS) & "', " &
                         "HORAINI    = '" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "', " &
                         "HORAFIN    = '" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "'," &
                         "CODIGO     = '" & SqlText(m_CODIGO) & "', " &
                         "IdJefe     = " & m_IdJefe & "," &
                         "UseEmail    = " & m_UseEmail & " " &
                     "WHERE INICIALES = '" & SqlText(m_INICIALES) & "'"
            Exito = (SqlHelper.ExecuteNonQuery(sql, ConexionPass))
            If Exito > 0 Then
                'Asignación del grupo del usuario
                Exito = ID
                ' Rebuilds membership as a single group, GroupId, regardless of what GroupsIds
                ' holds.
                sql = "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & Exito & "; INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & GroupId & "," & Exito & ", " & [GLOBAL].gUsuario.ID & ")"
                'fin del bloque
                SqlHelper.ExecuteNonQuery(sql, ConexionPass)
            End If

            Return Exito

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR AL ACTUALIZAR EL USUARIO; {0}", ex.Message))
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Same update as Update2User, but on CONFIG.CONN_STRING_PASS, with GRUPO_USER.ID_USER taken
    ''' from the ID_Usuario argument instead of [GLOBAL].gUsuario.ID. It ends with a permission save
    ''' under m_ID and returns that result.
    ''' </summary>
    Public Overridable Function Update2FenreVik(ByVal ID_Usuario As Integer) As Integer
        Dim sql As String
        Dim Exito As Integer
        Dim data As New DataTable
        Dim index As New CLS_SQL_DATA(CONFIG.CONN_STRING_PASS)
        Try

            sql = "UPDATE USUARIO " &
                      "SET NOMBRE    = '" & SqlText(m_NOMBRE) & "', " &
                          "LOGIN      = '" & SqlText(m_LOGIN) & "', " &
                          "PASSWORD   = '" & SqlText(Codifica_(m_PASS)) & "', " &
                          "EMAIL      = '" & SqlText(m_EMAIL) & "', " &
                          "PUESTO     = " & m_PUESTO.ToString & ", " &
                          "NIVEL      = " & m_NIVEL.ToString & ", " &
                          "DiaINI     = " & m_DIAINI.ToString & ", " &
                          "DiaFIN     = " & m_DIAFIN.ToString & ", " &
                          "DIAS       = '" & SqlText(m_DIAS) & "', " &
                          "HORAINI    = '" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "', " &
                          "HORAFIN    = '" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "'," &
                          "CODIGO     = '" & SqlText(m_CODIGO) & "', " &
                          "IdJefe     = " & m_IdJefe & "," &
                          "UseEmail    = " & m_UseEmail & " " &
                      "WHERE INICIALES = '" & SqlText(m_INICIALES) & "'"
            Exito = (SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS))
            If Exito > 0 Then
                'Asignación del grupo del usuario
                Exito = ID
                sql = "DELETE FROM GRUPO_USER WHERE ID_USUARIO=" & Exito & "; INSERT INTO GRUPO_USER (ID_GRUPO,ID_USUARIO,ID_USER) VALUES(" & GroupId & "," & Exito & ", " & ID_Usuario & ")"
                'fin del bloque
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            End If

            Exito = m_PERMISOS.Save(m_ID)
            Return Exito

        Catch ex As Exception
            MessageBox.Show(String.Format("ERROR AL ACTUALIZAR EL USUARIO; {0}", ex.Message))
            Return 0
        End Try

    End Function

#End Region


    ''' <summary>
    ''' Copies this user into DbMinetra through one CLS_SqlCommandWithTransaction. It inserts a
    ''' USERS row (position from ClavePuesto, boss from InicialesJefe, plus License) and, if an id
    ''' comes back, a USERS_DETAIL row linking the user's initials to GroupCode. CommitTransaction
    ''' runs whether or not an id came back. Any exception calls RollBackTransaction and is rethrown
    ''' with a DbMinetra prefix.
    ''' </summary>
    Public Overridable Function ImportToDbMinetra(ByVal relation As DataRow, ByVal License As String) As Integer

        Dim Sql As String
        Dim Exito As Integer
        Dim index As New CLS_SqlCommandWithTransaction([GLOBAL].CONFIG_CORP.DbMinetraConnectionString)

        Try

            Sql = "INSERT USERS " &
                         "( Iniciales,Name,Login,Password,Email,Position,Level,DayOne,DayFree,Days,TimeIni,TimeEnd,EmployeeNum,BossUserInitials,UseEmail,License" &
                         ") " &
                       "OUTPUT INSERTED.Id Values(" &
                         "'" & SqlText(m_INICIALES) & "','" & SqlText(m_NOMBRE) & "','" & SqlText(m_LOGIN) & "','" & SqlText(Codifica_(m_PASS)) & "','" & SqlText(m_EMAIL) & "','" & SqlText(ClavePuesto) & "'," &
                         "" & m_NIVEL.ToString & "," & m_DIAINI.ToString & "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "'," &
                         "'" & Format(m_HORAINI, LOCAL_TIME_FORMAT) & "','" & Format(m_HORAFIN, LOCAL_TIME_FORMAT) & "','" & SqlText(m_CODIGO) & "','" & SqlText(InicialesJefe) & "'," & m_UseEmail & ",'" & SqlText(License) & "')"
            Exito = CInt(index.ExecuteScalar(Sql))
            If Exito > 0 Then
                ' relation must carry a Fecha_Admision value that converts to Date, plus
                ' Numero_Empleado; a DBNull date throws and leads to the rollback. In the date
                ' format, '/' is the current culture's date separator. The user's own initials
                ' fill both UserInitials and GroupDetailInitials.
                Sql = "INSERT INTO USERS_DETAIL (UserInitials,GroupDetailCode,GroupDetailInitials,DateStart,EmployeeNum,License) VALUES('" & SqlText(Me.m_INICIALES) & "', '" & SqlText(Me.GroupCode) & "','" & SqlText(Me.m_INICIALES) & "', '" & CType(relation("Fecha_Admision"), Date).ToString("yyyy/MM/dd") & "','" & SqlText(relation("Numero_Empleado").ToString) & "','" & SqlText(License) & "');"
                index.ExecuteNonQuery(Sql)
            End If

            index.CommitTransaction()

            Return Exito

        Catch ex As Exception
            index.RollBackTransaction()
            Throw New Exception(String.Format("ERROR AL INSERTAR USUARIO EN DbMinetra; {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Hands the user to a web service through late binding. User and MinetraWS are typed Object,
    ''' so each member is resolved at run time and a missing member fails only when reached.
    ''' ImportUser receives RelationData, the filled User and License, and its result is returned.
    ''' On error a message is shown and the Integer default 0 comes back.
    ''' </summary>
    Public Overridable Function ImportToDbMinetraWS(ByVal RelationData As String(), ByVal User As Object, ByVal MinetraWS As Object, ByVal License As String) As Integer

        Try
            User.Iniciales = m_INICIALES
            User.Name = m_NOMBRE
            User.Login = m_LOGIN
            User.Password = m_PASS
            User.Email = m_EMAIL
            User.Position = m_PUESTO
            User.Level = m_NIVEL
            User.FirstDay = m_DIAINI
            User.LastDay = m_DIAFIN
            User.Days = m_DIAS
            User.HoraInicial = HoraInicial
            User.HoraFinal = HoraFinal
            User.EmployeeNum = m_CODIGO
            User.BossUserInitials = m_IdJefe
            User.UseEmail = m_UseEmail
            ' Only the single m_GroupId is sent as the user's group; GroupsIds is not passed to
            ' the service.
            User.UserGroupId = m_GroupId

            Dim dto As Integer = MinetraWS.ImportUser(RelationData, User, License)
            Return dto

        Catch ex As Exception
            MessageBox.Show("ERROR AL IMPORTAR USUARIO EN DbMinetra; " & ex.Message)
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Esta función busca el usuario por su identificador de Active Directory
    ''' </summary>
    Public Shared Function ExistUsuario_ByActiveDirectoryGUID(ByVal ActiveDirectoryUserGUID As String) As Boolean

        ' Uses CONFIG.PassConnectionString from the configuration current at call time. A True
        ' result may already have switched [GLOBAL].CONFIG through LoadPassConnectionString.
        Try
            Return ExistUsuario_ByActiveDirectoryGUID(ActiveDirectoryUserGUID, CONFIG.PassConnectionString)
        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO; " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Esta función busca el usuario por su identificador de Active Directory
    ''' </summary>
    Public Shared Function ExistUsuario_ByActiveDirectoryGUID(ByVal ActiveDirectoryUserGUID As String, ByVal PassConnectionString As String) As Boolean

        Dim Sql As String
        Dim Data As DataTable

        Try

            ' The argument is compared, as given, with the stored ADUserGUID, which InsertUser and
            ' UpdateUser write as Codifica_ of the upper-case GUID. Callers therefore have to pass
            ' that stored form, which GetUsuarioByActiveDirectoryGUID_ builds for itself.
            Sql = String.Format("SELECT LOGIN FROM USUARIO WHERE ADUserGUID='{0}'", SqlText(ActiveDirectoryUserGUID))
            Data = SqlHelper.ExecuteDatatable(Sql, PassConnectionString)
            If Not Data Is Nothing Then
                If Data.Rows.Count > 0 Then
                    ' On a match, the first row's LOGIN is used to load that user's own
                    ' configuration before True is returned, just as the login path of
                    ' ExistUsuario_ does.
                    LoadPassConnectionString(CStr(Data.Rows(0)("LOGIN")))
                    Return True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO; " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Case-insensitive check for a column name in USUARIO. It queries the catalog on every call,
    ''' once per InsertUser or UpdateUser. The connection is CONFIG.PassConnectionString, which
    ''' LoadPassConnectionString also copies into CONN_STRING_PASS.
    ''' </summary>
    Public Function UserFieldExists(ByVal FieldName As String) As Boolean
        Dim Result As Boolean
        Dim UserFields As List(Of String) = GetUserDataBaseFields(CONFIG.PassConnectionString)
        ' FindIndex returns -1 when no name matches, so Result is True for any match and False for
        ' an empty list.
        Result = Not (UserFields.FindIndex(Function(ByVal str As String) str.Equals(FieldName, StringComparison.OrdinalIgnoreCase)) = -1)

        Return Result
    End Function

    Public Function GetUserDataBaseFields(ByVal PassConnectionString As String) As List(Of String)
        Dim Sql As String
        Dim Data As DataTable
        Dim FieldsList As List(Of String)

        ' Lists every column of the user table named USUARIO (type 'U') from sys.all_columns. If
        ' no such table exists, the subquery is NULL, no rows come back and the returned list
        ' stays empty.
        Sql = String.Format("SELECT name AS COLUMN_NAME FROM sys.all_columns WHERE object_id=(SELECT Object_id FROM sys.objects WHERE Name='USUARIO' AND type='U')")
        Data = SqlHelper.ExecuteDatatable(Sql, PassConnectionString)
        FieldsList = New List(Of String)
        If Data IsNot Nothing AndAlso Data.Rows.Count > 0 Then
            For Each row As DataRow In Data.Rows
                FieldsList.Add(CStr(row("COLUMN_NAME")))
            Next
        End If

        Return FieldsList
    End Function


#Region "QUERIES"

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por INICIALES
    ''' </summary>
    Public Shared Function GetUsuaurioByIniciales_(ByVal cINICIALES As String) As CLS_USUARIO

        Dim USR As CLS_USUARIO = Nothing

        ' Dispatches on CONFIG_CORP.DbMinetraServer like ExistUsuario_. Both branches rethrow
        ' wrapped errors; this method shows them and then returns USR, which is still Nothing. A
        ' user who is simply not found is also returned as Nothing.
        Try

            If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbMinetraServer) Then
                Return GetUsuaurioByInicialesDbPass(cINICIALES)
            Else
                Return GetUsuarioByInicialesDbMinetra(cINICIALES)
            End If

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        End Try

        Return USR

    End Function

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por INICIALES
    ''' </summary>
    Public Shared Function GetUsuaurioByInicialesDbPass(ByVal cINICIALES As String) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            ' Exact match on INICIALES. GetEntityObject uses only the first row and merges that
            ' user's GRUPO_USER groups into it.
            Sql = "SELECT * FROM USUARIO WHERE INICIALES= '" & SqlText(cINICIALES) & "'"
            USR = GetEntityObject(Sql)

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL BUSCAR USUARIO POR INICIALES; {0}", ex.Message))
        End Try

        Return USR

    End Function

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por INICIALES
    ''' </summary>
    Public Shared Function GetUsuarioByInicialesDbMinetra(ByVal Iniciales As String) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            ' DbMinetra looks up USERS.Iniciales and builds the user through GetUsuarioDbMinetra_,
            ' which gathers the groups from USERS_DETAIL.
            Sql = String.Format("SELECT * FROM USERS WHERE Iniciales='{0}';", SqlText(Iniciales))
            USR = GetUsuarioDbMinetra_(Sql)

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL BUSCAR USUARIO POR INICIALES DbMinetra; {0}", ex.Message))
        End Try

        Return USR

    End Function

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por LOGIN
    ''' </summary>
    Public Shared Function GetUsuaurioByLogin_(ByVal cLOGIN As String) As CLS_USUARIO

        Dim USR As CLS_USUARIO = Nothing

        ' Same dispatch as GetUsuaurioByIniciales_, but exceptions are swallowed without a
        ' message, so Nothing covers both "not found" and "failed".
        Try

            If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbMinetraServer) Then
                Return GetUsuarioByLoginDbPass(cLOGIN)
            Else
                Return GetUsuarioByLoginDbMinetra(cLOGIN)
            End If

        Catch ex As Exception
        End Try

        Return USR

    End Function

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por LOGIN
    ''' </summary>
    Public Shared Function GetUsuarioByLoginDbPass(ByVal cLOGIN As String) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            ' The pass-database branch swallows its own errors, while the DbMinetra branch below
            ' rethrows them wrapped; only the dispatcher above makes the two look alike.
            Sql = "SELECT * FROM USUARIO WHERE LOGIN= '" & SqlText(cLOGIN) & "'"
            USR = GetEntityObject(Sql)

        Catch ex As Exception
        Finally
        End Try


        Return USR

    End Function

    ''' <summary>
    ''' Obtiene los datos del usuario indicado por LOGIN
    ''' </summary>
    Public Shared Function GetUsuarioByLoginDbMinetra(ByVal cLOGIN As String) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            Sql = String.Format("SELECT * FROM USERS WHERE Login='{0}';", SqlText(cLOGIN))
            USR = GetUsuarioDbMinetra_(Sql)

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL BUSCAR USUARIO POR INICIALES DbMinetra; {0}", ex.Message))
        Finally
        End Try

        Return USR

    End Function

    Public Shared Function GetUserByName_(ByVal cName As String) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            ' Exact match on NOMBRE. When several users share a name, only the first row returned
            ' becomes the result.
            Sql = "SELECT * FROM USUARIO WHERE NOMBRE= '" & SqlText(cName) & "'"
            USR = GetEntityObject(Sql)

            Return USR

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        Finally
        End Try

        Return USR

    End Function

    Public Shared Function GetUserById_(ByVal Id As Integer) As CLS_USUARIO

        ' Has no Try of its own; each branch catches its errors, shows them and returns Nothing.
        If String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbMinetraServer) Then
            Return GetUserByIdDbPass(Id)
        Else
            Return GetUserByIdDbMinetra(Id)
        End If

    End Function

    Public Shared Function GetUserByIdDbPass(ByVal Id As Integer) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            ' The integer id is written inside quotes, and SQL Server converts the literal when
            ' comparing it with ID.
            Sql = "SELECT * FROM USUARIO WHERE ID= '" & Id & "'"
            USR = GetEntityObject(Sql)

            Return USR

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        End Try

        Return USR

    End Function

    Public Shared Function GetUserByIdDbMinetra(ByVal Id As Integer) As CLS_USUARIO

        Dim Sql As String
        Dim USR As CLS_USUARIO = Nothing

        Try

            Sql = String.Format("SELECT * FROM USERS WHERE Id={0};", Id)
            USR = GetUsuarioDbMinetra_(Sql)

            Return USR

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        Finally
        End Try

        Return USR

    End Function

    Public Shared Function GetFirstUser() As CLS_USUARIO

        Dim USR As CLS_USUARIO = Nothing

        Try

            ' The user with the lowest ID, loaded with groups and permissions like any other
            ' lookup; GetLastUser below takes the highest ID.
            USR = GetEntityObject("SELECT TOP (1) * FROM USUARIO ORDER BY ID")

            Return USR

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        Finally
        End Try

        Return USR

    End Function

    Public Shared Function GetLastUser() As CLS_USUARIO

        Dim USR As CLS_USUARIO = Nothing

        Try

            USR = GetEntityObject("SELECT TOP (1) * FROM USUARIO ORDER BY ID DESC")

            Return USR

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR INICIALES; " & ex.Message)
        Finally
        End Try

        Return USR

    End Function


    ''' <summary>
    ''' Builds a fully populated user from the first row of a query on CONN_STRING_PASS. It first
    ''' merges the user's GRUPO_USER rows into that row through FillGroupDataDbPass. Then it
    ''' combines user and group values into the level, working days and hours, fills the group
    ''' lists, and finally loads the permissions for the current system. It returns Nothing when
    ''' CONFIG or its connection string is missing, when no row matches, or when anything throws,
    ''' because the Catch is empty.
    ''' </summary>
    Private Shared Function GetEntityObject(ByVal sql As String) As CLS_USUARIO

        Dim USR As New CLS_USUARIO
        Dim dt As DataTable
        Dim dr As DataRow
        ' convOK is set to True and never changed, so every If convOK block below always runs.
        Dim convOK As Boolean = True
        Dim diaVacio As Integer
        Dim mesVacio As Integer
        Dim anyoVacio As Integer
        Dim Dia As Integer
        Dim Mes As Integer
        Dim Anyo As Integer
        'Variables para calcular las Horas
        Dim HoraIniCom1 As Date
        Dim HoraIniCom2 As Date
        Dim HoraIniCom3 As Date
        Dim HoraFinCom1 As Date
        Dim HoraFinCom2 As Date
        Dim HoraFinCom3 As Date
        Dim Cad1, Cad2, Cad3 As String
        Dim Coincide As Boolean
        Dim i As Integer

        Try

            Cad1 = ""
            Cad2 = ""
            Cad3 = ""
            'variables vacias
            diaVacio = 1
            ' Fallbacks for columns that cannot be read: 1 for the three start-day candidates and
            ' 31 for the three end-day candidates. A fallback still competes in the minimum or
            ' maximum below.
            mesVacio = 1
            anyoVacio = 1
            Dia = 31
            Mes = 31
            Anyo = 31
            'inicializaciones
            HoraIniCom1 = Now()
            ' Date.MaxValue for the second start candidate and Date.MinValue for the second end
            ' candidate mean that an unreadable LastHoraFin or LastHoraIni can never win. The
            ' other candidates fall back to Now().
            HoraIniCom2 = Date.MaxValue
            HoraIniCom3 = Now()
            HoraFinCom1 = Now()
            HoraFinCom2 = Date.MinValue
            HoraFinCom3 = Now()

            ' Without a configuration no query is attempted, so this can be called before any
            ' login without throwing.
            If CONFIG Is Nothing OrElse String.IsNullOrEmpty(CONFIG.CONN_STRING_PASS) Then
                Return Nothing
            Else
                dt = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                        ' Must run before the field reads. FillGroupData adds Code, LevelGroup,
                        ' FirstDayGroup, DayEnd, HoraFinGroup, HoraIniGroup and LastDiasLibres to
                        ' the table that owns dr and fills them for this row, and every min/max
                        ' step below reads those columns.
                        Dim GroupData As DataTable = FillGroupDataDbPass(dr) 'Consulta la información de los grupos del usuario localizado
                        USR.ID = CInt(dr(CLS_TABLE_USUARIO_SCHEME.ID))
                        USR.m_INICIALES = CType(dr(CLS_TABLE_USUARIO_SCHEME.INICIALES), String)
                        USR.m_NOMBRE = CType(dr(CLS_TABLE_USUARIO_SCHEME.NOMBRE), String)
                        USR.m_LOGIN = CType(dr(CLS_TABLE_USUARIO_SCHEME.LOGIN), String)
                        USR.m_PASS = Decodifica_(CType(dr(CLS_TABLE_USUARIO_SCHEME.PASS), String))
                        USR.m_EMAIL = dr(CLS_TABLE_USUARIO_SCHEME.EMAIL).ToString.Trim
                        USR.m_CODIGO = CType(IIf(IsDBNull(dr(CLS_TABLE_USUARIO_SCHEME.CODIGO)), String.Empty, dr(CLS_TABLE_USUARIO_SCHEME.CODIGO)), String)
                        USR.m_PUESTO = CInt(dr(CLS_TABLE_USUARIO_SCHEME.PUESTO))
                        USR.m_NIVEL = CInt(dr(CLS_TABLE_USUARIO_SCHEME.NIVEL))
                        ' VB's Or evaluates all three operands, so the row must carry NIVEL,
                        ' Es_Administrador and LevelGroup. Any of them equal to 1 gives level 1,
                        ' and anything else gives 99. Since LevelGroup holds the lowest level
                        ' across the user's groups, a single group at level 1 is enough.
                        If convOK Then
                            'Si el Level Proviene del GROUP USER se revisa si es SuperUser
                            If dr(CLS_TABLE_USUARIO_SCHEME.NIVEL) = 1 Or dr("Es_Administrador") = 1 Or dr(CLS_TABLE_USUARIO_SCHEME.LevelGroup) = 1 Then
                                USR.m_NIVEL = 1 'superusuario
                            Else
                                USR.m_NIVEL = 99 'Nivel normal
                            End If
                        End If
                        USR.m_DIAINI = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DIAINI))
                        If convOK Then
                            Try
                                diaVacio = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DIAINI))
                            Catch : End Try
                            Try
                                mesVacio = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DayOne))
                            Catch : End Try
                            Try
                                anyoVacio = CInt(dr(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup))
                            Catch : End Try
                            ' Three-way minimum of DIAINI, DayOne and FirstDayGroup. For example,
                            ' 3, 1 and 2 take the outer else branch (3 is not below 1), and then 1
                            ' < 2 selects 1.
                            If diaVacio < mesVacio Then
                                If diaVacio < anyoVacio Then
                                    USR.m_DIAINI = diaVacio
                                Else
                                    USR.m_DIAINI = anyoVacio
                                End If
                            Else
                                If mesVacio < anyoVacio Then
                                    USR.m_DIAINI = mesVacio
                                Else
                                    USR.m_DIAINI = anyoVacio
                                End If
                            End If
                        End If
                        USR.m_DIAFIN = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DIAFIN))
                        If convOK Then
                            Try
                                Dia = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DIAFIN))
                            Catch : End Try
                            Try
                                Mes = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DAY_OFF_LAST_GROUP))
                            Catch : End Try
                            Try
                                Anyo = CInt(dr(CLS_TABLE_USUARIO_SCHEME.DayEnd))
                            Catch : End Try
                            ' Three-way maximum of DIAFIN, DAY_OFF_LAST_GROUP and DayEnd. For
                            ' example, 28, 30 and 31 go to the else branch, where 30 > 31 fails,
                            ' so the result is 31.
                            If Dia > Mes Then
                                If Dia > Anyo Then
                                    USR.m_DIAFIN = Dia
                                Else
                                    USR.m_DIAFIN = Anyo
                                End If
                            Else
                                If Mes > Anyo Then
                                    USR.m_DIAFIN = Mes
                                Else
                                    USR.m_DIAFIN = Anyo
                                End If
                            End If
                        End If

                        USR.m_HORAINI = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HORAINI))
                        If convOK Then
                            Try
                                HoraIniCom1 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HORAINI))
                            Catch : End Try
                            Try
                                HoraIniCom2 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.LastHoraFin))
                            Catch : End Try
                            Try
                                HoraIniCom3 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup))
                            Catch : End Try
                            ' The start hour is the earliest of HORAINI, LastHoraFin and
                            ' HoraFinGroup. FillGroupData fills HoraFinGroup with the minimum over
                            ' the groups, so under this name it carries the group start time. The
                            ' values are compared as whole Date values, date part included.
                            If HoraIniCom1 < HoraIniCom2 Then
                                If HoraIniCom1 < HoraIniCom3 Then
                                    USR.m_HORAINI = HoraIniCom1
                                Else
                                    USR.m_HORAINI = HoraIniCom3
                                End If
                            Else
                                If HoraIniCom2 < HoraIniCom3 Then
                                    USR.m_HORAINI = HoraIniCom2
                                Else
                                    USR.m_HORAINI = HoraIniCom3
                                End If
                            End If
                        End If

                        USR.m_HORAFIN = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HORAFIN))
                        If convOK Then
                            Try
                                HoraFinCom1 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HORAFIN))
                            Catch : End Try
                            Try
                                HoraFinCom2 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.LastHoraIni))
                            Catch : End Try
                            Try
                                HoraFinCom3 = CDate(dr(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup))
                            Catch : End Try
                            ' The end hour is the latest of HORAFIN, LastHoraIni and HoraIniGroup,
                            ' where HoraIniGroup holds the groups' maximum. For example, 18:00, an
                            ' unreadable value (MinValue) and 20:00 on the same date give 20:00.
                            If HoraFinCom1 > HoraFinCom2 Then
                                If HoraFinCom1 > HoraFinCom3 Then
                                    USR.m_HORAFIN = HoraFinCom1
                                Else
                                    USR.m_HORAFIN = HoraFinCom3
                                End If
                            Else
                                If HoraFinCom2 > HoraFinCom3 Then
                                    USR.m_HORAFIN = HoraFinCom2
                                Else
                                    USR.m_HORAFIN = HoraFinCom3
                                End If
                            End If
                        End If

                        USR.m_DIAS = CType(dr(CLS_TABLE_USUARIO_SCHEME.DIAS), String)
                        If convOK Then
                            Dim DiasSync As String = String.Empty
                            Try
                                ' Each day string is padded with spaces to seven characters, and a
                                ' space counts as a day off in the merge below.
                                Cad1 = dr(CLS_TABLE_USUARIO_SCHEME.DIAS).ToString
                                If Cad1.Length < 7 Then Cad1 = Cad1.PadRight(7)
                            Catch : End Try
                            Try
                                Cad2 = dr(CLS_TABLE_USUARIO_SCHEME.DiasLibres).ToString
                                If Cad2.Length < 7 Then Cad2 = Cad2.PadRight(7)
                            Catch : End Try
                            Try
                                Cad3 = dr(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres).ToString
                                If Cad3.Length < 7 Then Cad3 = Cad3.PadRight(7)
                            Catch : End Try
                            ' A position becomes "X" when any of the three strings has something
                            ' other than space, "-" or "0" there, and characters past the seventh
                            ' are ignored. For example, "X-X----", "-------" and "----X--" merge
                            ' into "X-X-X--".
                            For i = 0 To 6
                                Coincide = InStr(" -0", Cad1.Substring(i, 1)) = 0 Or InStr(" -0", Cad2.Substring(i, 1)) = 0 Or InStr(" -0", Cad3.Substring(i, 1)) = 0
                                If Coincide Then
                                    DiasSync += "X"
                                Else
                                    DiasSync += "-"
                                End If
                            Next
                            USR.m_DIAS = DiasSync
                        End If

                        'Nuevos campos en el proyecto (PositionCode y GroupCode)
                        USR.m_PositionCode = dr(CLS_TABLE_USUARIO_SCHEME.PUESTOSID).ToString.Trim

                        ' Position 1 is Monday and position 7 is Sunday; a space, "-" or "0" means
                        ' False. If the string is shorter, Mid returns "" and InStr with an empty
                        ' search string returns 1, so a missing position also counts as False.
                        USR.m_LUNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 1, 1)) > 0, False, True)
                        USR.m_MARTES = IIf(InStr(" -0", Mid(USR.m_DIAS, 2, 1)) > 0, False, True)
                        USR.m_MIERCOLES = IIf(InStr(" -0", Mid(USR.m_DIAS, 3, 1)) > 0, False, True)
                        USR.m_JUEVES = IIf(InStr(" -0", Mid(USR.m_DIAS, 4, 1)) > 0, False, True)
                        USR.m_VIERNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 5, 1)) > 0, False, True)
                        USR.m_SABADO = IIf(InStr(" -0", Mid(USR.m_DIAS, 6, 1)) > 0, False, True)
                        USR.m_DOMINGO = IIf(InStr(" -0", Mid(USR.m_DIAS, 7, 1)) > 0, False, True)
                        ' UseEmail becomes 0 when the column is empty or DBNull, and otherwise its
                        ' trimmed text, converted on assignment to the field's type.
                        USR.m_UseEmail = IIf(dr(CLS_TABLE_USUARIO_SCHEME.UseEmail).ToString.Trim.Length = 0, 0, dr(CLS_TABLE_USUARIO_SCHEME.UseEmail).ToString.Trim)

                        USR.GroupsIds.Clear()
                        'Nuevo bloque de asignación del valor de la columna [ADUserGUID] en el objeto
                        If dt.Columns.Contains(CLS_TABLE_USUARIO_SCHEME.ADUserGUID) Then
                            ' When the optional column holds text, that text passes through
                            ' Decodifica_ and then the ADUserGUID setter's normalisation. If
                            ' decoding throws, the GUID is simply left empty.
                            If Not String.IsNullOrWhiteSpace(dr(CLS_TABLE_USUARIO_SCHEME.ADUserGUID).ToString) Then
                                Try
                                    USR.ADUserGUID = Funciones.Decodifica_(dr(CLS_TABLE_USUARIO_SCHEME.ADUserGUID).ToString)
                                Catch
                                    USR.ADUserGUID = String.Empty
                                End Try
                            Else
                                USR.ADUserGUID = String.Empty
                            End If
                        End If
                        'Fin del bloque

                        USR.m_GroupId = IIf(IsDBNull(GroupData.Rows(0)(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)), 1, GroupData.Rows(0)(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID))
                        ' Rows(0) always exists because FillGroupData substitutes a one-row
                        ' default table when the user has no groups. Its Code becomes GroupCode,
                        ' and the GroupId just above falls back to 1 when the id is DBNull.
                        USR.m_GroupCode = GroupData.Rows(0)(CLS_TABLE_GROUP_SCHEME.Code).ToString.Trim
                        USR.m_GroupsInfo.Clear()
                        'PASO TODA LA LISTA DE GRUPOS AL MODELO DE OBJETO
                        GroupData.Columns(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID).ColumnName = CLS_TABLE_USUARIO_SCHEME.ID
                        ' The group columns are renamed to USUARIO names before each row goes to
                        ' CLS_GROUP.GetEntityObject. GROUP_ID becomes ID, which is why the id list
                        ' below reads the ID column. HoraIniGroup and HoraFinGroup become HORAFIN
                        ' and HORAINI respectively.
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.LevelGroup).ColumnName = CLS_TABLE_USUARIO_SCHEME.NIVEL
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres).ColumnName = CLS_TABLE_USUARIO_SCHEME.DIAS
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup).ColumnName = CLS_TABLE_USUARIO_SCHEME.HORAFIN
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup).ColumnName = CLS_TABLE_USUARIO_SCHEME.HORAINI
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup).ColumnName = CLS_TABLE_USUARIO_SCHEME.DIAINI
                        GroupData.Columns(CLS_TABLE_USUARIO_SCHEME.DayEnd).ColumnName = CLS_TABLE_USUARIO_SCHEME.DIAFIN
                        For Each Row As DataRow In GroupData.Rows
                            ' GroupsInfo, GroupsIds and GroupsNames each gain one entry per group
                            ' row in the same order, so index k refers to the same group in all
                            ' three lists.
                            USR.m_GroupsInfo.Add(CLS_GROUP.GetEntityObject(Row))
                            'LLENA LA LISTA DE IDS DE GRUPOS
                            USR.m_GroupsIds.Add(CInt(Row(CLS_TABLE_USUARIO_SCHEME.ID)))
                            USR.m_GroupsNames.Add(Row(CLS_TABLE_GROUP_SCHEME.Code).ToString)
                        Next

                        'carga los permisos
                        Dim MySystems As DataTable = CLS_SISTEMA.GetAllSistemas_()
                        ' Permissions are loaded only for the system row whose ID_SISTEMA equals
                        ' CONFIG.CLAVE_SISTEMA, using its IDSISTEMA_CO together with the user's
                        ' ID, Puesto and GroupId. If there is no such row, or no systems table,
                        ' the empty CLS_PERMISOS from the constructor stays in place.
                        If MySystems IsNot Nothing Then
                            For Each Row As DataRow In MySystems.Rows
                                If Row(CLS_COMMON_SCHEMA.ID_SISTEMA) = CONFIG.CLAVE_SISTEMA Then
                                    USR.m_PERMISOS = CLS_PERMISOS.GetAllPerms_(CType(Row("IDSISTEMA_CO"), Integer), USR.ID, USR.Puesto, USR.GroupId)
                                    Exit For
                                End If
                            Next
                        End If
                        'manda el objeto creado

                        Return USR
                    End If
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
        Finally
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' DbMinetra counterpart of GetEntityObject(sql). It reads USERS on
    ''' CONFIG_CORP.DbMinetraConnectionString, merges the user's USERS_DETAIL groups through
    ''' FillGroupDataDbMinetra and applies the same level, day, hour and weekday rules under the
    ''' DbMinetra column names. It also fills ClavePuesto, the telephone and IsSuperUser, but loads
    ''' no GroupsInfo and no permissions. Errors are rethrown with a DbMinetra prefix instead of
    ''' being swallowed.
    ''' </summary>
    Public Shared Function GetUsuarioDbMinetra_(ByVal sql As String) As CLS_USUARIO

        Dim USR As New CLS_USUARIO
        Dim dt As DataTable
        Dim dr As DataRow
        Dim convOK As Boolean = True
        Dim diaVacio As Integer
        Dim mesVacio As Integer
        Dim anyoVacio As Integer
        Dim Dia As Integer
        Dim Mes As Integer
        Dim Anyo As Integer
        'Variables para calcular las Horas
        Dim HoraIniCom1 As Date
        Dim HoraIniCom2 As Date
        Dim HoraIniCom3 As Date
        Dim HoraFinCom1 As Date
        Dim HoraFinCom2 As Date
        Dim HoraFinCom3 As Date
        Dim Cad1, Cad2, Cad3 As String
        Dim Coincide As Boolean
        Dim i As Integer

        Try

            Cad1 = ""
            Cad2 = ""
            Cad3 = ""
            'variables vacias
            diaVacio = 1
            mesVacio = 1
            anyoVacio = 1
            Dia = 31
            Mes = 31
            Anyo = 31
            'inicializaciones
            HoraIniCom1 = Now()
            HoraIniCom2 = Date.MaxValue
            HoraIniCom3 = Now()
            HoraFinCom1 = Now()
            HoraFinCom2 = Date.MinValue
            HoraFinCom3 = Now()

            ' Returns Nothing without querying when CONFIG is missing or the DbMinetra connection
            ' string is blank.
            If CONFIG Is Nothing OrElse String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraConnectionString) Then
                Return Nothing
            Else
                dt = SqlHelper.ExecuteDatatable(sql, CONFIG_CORP.DbMinetraConnectionString)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                        ' As in the pass loader, this must come before the reads, because it adds
                        ' the group summary columns to dr's table and fills them.
                        Dim GroupData As DataTable = FillGroupDataDbMinetra(dr) 'Consulta la información de los grupos del usuario localizado
                        USR.ID = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.ID))
                        USR.m_INICIALES = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Iniciales), String)
                        USR.m_NOMBRE = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Name), String)
                        USR.m_LOGIN = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Login), String)
                        USR.m_PASS = Decodifica_(CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Password), String))
                        USR.m_EMAIL = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Email).ToString.Trim
                        USR.m_CODIGO = CType(IIf(IsDBNull(dr(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String.Empty, dr(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String)
                        USR.ClavePuesto = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Position).ToString.Trim
                        USR.m_NIVEL = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Level))
                        USR.m_TELEFONO = If(IsDBNull(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone)), String.Empty, dr(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone))
                        ' IsAdmin is kept as read, and the level rule below folds the same column
                        ' set, plus Level and LevelGroup, into m_NIVEL.
                        USR.IsSuperUser = dr(CLS_TABLE_MINETRA_USERS_SCHEME.IsAdmin)
                        If convOK Then
                            'Si el Level Proviene del GROUP USER se revisa si es SuperUser
                            If dr(CLS_TABLE_MINETRA_USERS_SCHEME.Level) = 1 Or dr("Es_Administrador") = 1 Or dr(CLS_TABLE_MINETRA_USERS_SCHEME.LevelGroup) = 1 Then
                                USR.m_NIVEL = 1 'superusuario
                            Else
                                USR.m_NIVEL = 99 'Nivel normal
                            End If
                        End If

                        ' DayOne seeds the start day, and then the minimum with DayFree and
                        ' FirstDayGroup decides it, with 1 as the fallback for an unreadable
                        ' value.
                        USR.m_DIAINI = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
                        If convOK Then
                            Try
                                diaVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
                            Catch : End Try
                            Try
                                mesVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayFree))
                            Catch : End Try
                            Try
                                anyoVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.FirstDayGroup))
                            Catch : End Try
                            If diaVacio < mesVacio Then
                                If diaVacio < anyoVacio Then
                                    USR.m_DIAINI = diaVacio
                                Else
                                    USR.m_DIAINI = anyoVacio
                                End If
                            Else
                                If mesVacio < anyoVacio Then
                                    USR.m_DIAINI = mesVacio
                                Else
                                    USR.m_DIAINI = anyoVacio
                                End If
                            End If
                        End If
                        ' The end day is the maximum of DayEnd, DAY_OFF_LAST_GROUP and
                        ' LastDayGroup, with 31 standing in for any value that cannot be read.
                        USR.m_DIAFIN = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
                        If convOK Then
                            Try
                                Dia = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
                            Catch : End Try
                            Try
                                Mes = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DAY_OFF_LAST_GROUP))
                            Catch : End Try
                            Try
                                Anyo = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastDayGroup))
                            Catch : End Try
                            If Dia > Mes Then
                                If Dia > Anyo Then
                                    USR.m_DIAFIN = Dia
                                Else
                                    USR.m_DIAFIN = Anyo
                                End If
                            Else
                                If Mes > Anyo Then
                                    USR.m_DIAFIN = Mes
                                Else
                                    USR.m_DIAFIN = Anyo
                                End If
                            End If
                        End If

                        ' Hours follow the pass loader: the start is the minimum with LastHoraFin
                        ' and HoraFinGroup, and the end is the maximum with LastHoraIni and
                        ' HoraIniGroup.
                        USR.m_HORAINI = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
                        If convOK Then
                            Try
                                HoraIniCom1 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
                            Catch : End Try
                            Try
                                HoraIniCom2 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraFin))
                            Catch : End Try
                            Try
                                HoraIniCom3 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.HoraFinGroup))
                            Catch : End Try
                            If HoraIniCom1 < HoraIniCom2 Then
                                If HoraIniCom1 < HoraIniCom3 Then
                                    USR.m_HORAINI = HoraIniCom1
                                Else
                                    USR.m_HORAINI = HoraIniCom3
                                End If
                            Else
                                If HoraIniCom2 < HoraIniCom3 Then
                                    USR.m_HORAINI = HoraIniCom2
                                Else
                                    USR.m_HORAINI = HoraIniCom3
                                End If
                            End If
                        End If

                        USR.m_HORAFIN = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
                        If convOK Then
                            Try
                                HoraFinCom1 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
                            Catch : End Try
                            Try
                                HoraFinCom2 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraIni))
                            Catch : End Try
                            Try
                                HoraFinCom3 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.HoraIniGroup))
                            Catch : End Try
                            If HoraFinCom1 > HoraFinCom2 Then
                                If HoraFinCom1 > HoraFinCom3 Then
                                    USR.m_HORAFIN = HoraFinCom1
                                Else
                                    USR.m_HORAFIN = HoraFinCom3
                                End If
                            Else
                                If HoraFinCom2 > HoraFinCom3 Then
                                    USR.m_HORAFIN = HoraFinCom2
                                Else
                                    USR.m_HORAFIN = HoraFinCom3
                                End If
                            End If
                        End If

                        ' Working days are merged from Days, DiasLibres and LastDiasLibres, the
                        ' last being the union of the group day strings that FillGroupData wrote
                        ' into this row.
                        USR.m_DIAS = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Days), String)
                        If convOK Then
                            Dim DiasSync As String = String.Empty
                            Try
                                Cad1 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Days).ToString
                                If Cad1.Length < 7 Then Cad1 = Cad1.PadRight(7)
                            Catch : End Try
                            Try
                                Cad2 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.DiasLibres).ToString
                                If Cad2.Length < 7 Then Cad2 = Cad2.PadRight(7)
                            Catch : End Try
                            Try
                                Cad3 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastDiasLibres).ToString
                                If Cad3.Length < 7 Then Cad3 = Cad3.PadRight(7)
                            Catch : End Try
                            For i = 0 To 6
                                Coincide = InStr(" -0", Cad1.Substring(i, 1)) = 0 Or InStr(" -0", Cad2.Substring(i, 1)) = 0 Or InStr(" -0", Cad3.Substring(i, 1)) = 0
                                If Coincide Then
                                    DiasSync += "X"
                                Else
                                    DiasSync += "-"
                                End If
                            Next
                            USR.m_DIAS = DiasSync
                        End If

                        'Nuevos campos en el proyecto (PositionCode y GroupCode)
                        USR.m_GroupCode = dr(CLS_TABLE_GROUP_SCHEME.Code).ToString.Trim
                        ' GroupCode was placed in the row by FillGroupData from the first group
                        ' row. The position text serves both as PositionCode and, above, as
                        ' ClavePuesto.
                        USR.m_PositionCode = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Position).ToString.Trim

                        USR.m_LUNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 1, 1)) > 0, False, True)
                        USR.m_MARTES = IIf(InStr(" -0", Mid(USR.m_DIAS, 2, 1)) > 0, False, True)
                        USR.m_MIERCOLES = IIf(InStr(" -0", Mid(USR.m_DIAS, 3, 1)) > 0, False, True)
                        USR.m_JUEVES = IIf(InStr(" -0", Mid(USR.m_DIAS, 4, 1)) > 0, False, True)
                        USR.m_VIERNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 5, 1)) > 0, False, True)
                        USR.m_SABADO = IIf(InStr(" -0", Mid(USR.m_DIAS, 6, 1)) > 0, False, True)
                        USR.m_DOMINGO = IIf(InStr(" -0", Mid(USR.m_DIAS, 7, 1)) > 0, False, True)
                        USR.m_UseEmail = IIf(dr(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim.Length = 0, 0, dr(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim)

                        ' Group names and ids come from every USERS_DETAIL row joined with GRUPO.
                        ' When the user has no groups, the default row from FillGroupData supplies
                        ' id 1.
                        USR.GroupsIds.Clear()
                        'PASO TODA LA LISTA DE GRUPOS AL MODELO DE OBJETO
                        For Each Row As DataRow In GroupData.Rows
                            'LLENA LA LISTA DE IDS DE GRUPOS
                            USR.m_GroupsNames.Add(Row(CLS_TABLE_GROUP_SCHEME.Code).ToString)
                            USR.m_GroupsIds.Add(CInt(Row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)))
                        Next

                        'manda el objeto creado
                        Return USR
                    End If
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL CARGAR USUARIO DESDE DbMinetra; {0} ", ex.Message))
        Finally
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds a user from a DbMinetra result table whose rows already carry the group columns; it
    ''' runs no query of its own. The first row supplies the user fields, group id and group code,
    ''' while every row adds one entry to GroupsIds, so the table should hold one row per group of
    ''' the same user. dt must not be Nothing, and an empty table gives Nothing.
    ''' </summary>
    Public Function GetEntityObjectDbMinetra(ByVal dt As DataTable) As CLS_USUARIO

        Dim USR As New CLS_USUARIO
        Dim dr As DataRow
        Dim convOK As Boolean = True
        Dim diaVacio As Integer = 1
        Dim mesVacio As Integer = 1
        Dim anyoVacio As Integer = 1
        Dim Dia As Integer = 31
        Dim Mes As Integer = 31
        Dim Anyo As Integer = 31
        'Variables para calcular las Horas
        Dim HoraIniCom1 As Date = Now()
        Dim HoraIniCom2 As Date = Date.MaxValue
        Dim HoraIniCom3 As Date = Now()
        Dim HoraFinCom1 As Date = Now()
        Dim HoraFinCom2 As Date = Date.MinValue
        Dim HoraFinCom3 As Date = Now()
        Dim Cad1 As String = ""
        Dim Cad2 As String = ""
        Dim Cad3 As String = ""
        Dim Coincide As Boolean
        Dim i As Integer

        If dt.Rows.Count > 0 Then
            dr = dt.Rows(0)
            USR.ID = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.ID))
            USR.m_INICIALES = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Iniciales), String)
            USR.m_NOMBRE = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Name), String)
            USR.m_LOGIN = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Login), String)
            USR.m_PASS = Decodifica_(CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Password), String))
            USR.m_EMAIL = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Email).ToString.Trim
            USR.m_CODIGO = CType(IIf(IsDBNull(dr(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String.Empty, dr(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String)
            ' PUESTO is read by its USUARIO column name, so the DbMinetra table passed in must
            ' contain that column as well.
            USR.m_PUESTO = CInt(dr(CLS_TABLE_USUARIO_SCHEME.PUESTO))
            USR.m_NIVEL = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Level))
            USR.m_TELEFONO = If(IsDBNull(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone)), String.Empty, dr(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone))
            USR.IsSuperUser = dr(CLS_TABLE_MINETRA_USERS_SCHEME.IsAdmin)
            ' Same superuser rule as the other loaders: Level, Es_Administrador or LevelGroup
            ' equal to 1 gives 1, and anything else gives 99.
            If convOK Then
                'Si el Level Proviene del GROUP USER se revisa si es SuperUser
                If dr(CLS_TABLE_MINETRA_USERS_SCHEME.Level) = 1 Or dr("Es_Administrador") = 1 Or dr(CLS_TABLE_MINETRA_USERS_SCHEME.LevelGroup) = 1 Then
                    USR.m_NIVEL = 1 'superusuario
                Else
                    USR.m_NIVEL = 99 'Nivel normal
                End If
            End If

            ' Example of the start-day minimum: DayOne 2, DayFree unreadable (kept at 1) and
            ' FirstDayGroup 1. 2 < 1 fails, then 1 < 1 fails, so the start day becomes 1.
            USR.m_DIAINI = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
            If convOK Then
                Try
                    diaVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
                Catch : End Try
                Try
                    mesVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayFree))
                Catch : End Try
                Try
                    anyoVacio = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.FirstDayGroup))
                Catch : End Try
                If diaVacio < mesVacio Then
                    If diaVacio < anyoVacio Then
                        USR.m_DIAINI = diaVacio
                    Else
                        USR.m_DIAINI = anyoVacio
                    End If
                Else
                    If mesVacio < anyoVacio Then
                        USR.m_DIAINI = mesVacio
                    Else
                        USR.m_DIAINI = anyoVacio
                    End If
                End If
            End If
            USR.m_DIAFIN = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
            If convOK Then
                Try
                    Dia = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
                Catch : End Try
                Try
                    Mes = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.DAY_OFF_LAST_GROUP))
                Catch : End Try
                Try
                    Anyo = CInt(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastDayGroup))
                Catch : End Try
                If Dia > Mes Then
                    If Dia > Anyo Then
                        USR.m_DIAFIN = Dia
                    Else
                        USR.m_DIAFIN = Anyo
                    End If
                Else
                    If Mes > Anyo Then
                        USR.m_DIAFIN = Mes
                    Else
                        USR.m_DIAFIN = Anyo
                    End If
                End If
            End If

            USR.m_HORAINI = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
            If convOK Then
                Try
                    HoraIniCom1 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
                Catch : End Try
                Try
                    HoraIniCom2 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraFin))
                Catch : End Try
                Try
                    HoraIniCom3 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.HoraFinGroup))
                Catch : End Try
                If HoraIniCom1 < HoraIniCom2 Then
                    If HoraIniCom1 < HoraIniCom3 Then
                        USR.m_HORAINI = HoraIniCom1
                    Else
                        USR.m_HORAINI = HoraIniCom3
                    End If
                Else
                    If HoraIniCom2 < HoraIniCom3 Then
                        USR.m_HORAINI = HoraIniCom2
                    Else
                        USR.m_HORAINI = HoraIniCom3
                    End If
                End If
            End If

            ' Example of the end hour: TimeEnd 17:00, LastHoraIni 19:00 and HoraIniGroup 18:00 on
            ' the same date. 17:00 > 19:00 fails, then 19:00 > 18:00 holds, so the end hour
            ' becomes 19:00.
            USR.m_HORAFIN = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
            If convOK Then
                Try
                    HoraFinCom1 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
                Catch : End Try
                Try
                    HoraFinCom2 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraIni))
                Catch : End Try
                Try
                    HoraFinCom3 = CDate(dr(CLS_TABLE_MINETRA_USERS_SCHEME.HoraIniGroup))
                Catch : End Try
                If HoraFinCom1 > HoraFinCom2 Then
                    If HoraFinCom1 > HoraFinCom3 Then
                        USR.m_HORAFIN = HoraFinCom1
                    Else
                        USR.m_HORAFIN = HoraFinCom3
                    End If
                Else
                    If HoraFinCom2 > HoraFinCom3 Then
                        USR.m_HORAFIN = HoraFinCom2
                    Else
                        USR.m_HORAFIN = HoraFinCom3
                    End If
                End If
            End If

            USR.m_DIAS = CType(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Days), String)
            If convOK Then
                Dim DiasSync As String = String.Empty
                Try
                    Cad1 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Days).ToString
                    If Cad1.Length < 7 Then Cad1 = Cad1.PadRight(7)
                Catch : End Try
                Try
                    Cad2 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.DiasLibres).ToString
                    If Cad2.Length < 7 Then Cad2 = Cad2.PadRight(7)
                Catch : End Try
                Try
                    Cad3 = dr(CLS_TABLE_MINETRA_USERS_SCHEME.LastDiasLibres).ToString
                    If Cad3.Length < 7 Then Cad3 = Cad3.PadRight(7)
                Catch : End Try
                For i = 0 To 6
                    Coincide = InStr(" -0", Cad1.Substring(i, 1)) = 0 Or InStr(" -0", Cad2.Substring(i, 1)) = 0 Or InStr(" -0", Cad3.Substring(i, 1)) = 0
                    If Coincide Then
                        DiasSync += "X"
                    Else
                        DiasSync += "-"
                    End If
                Next
                USR.m_DIAS = DiasSync
            End If

            ' GroupId comes from the first row's GROUP_ID and becomes 1 when that value is DBNull.
            USR.m_GroupId = IIf(IsDBNull(dr(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)), 1, dr(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID))
            USR.m_GroupCode = dr(CLS_TABLE_GROUP_SCHEME.Code).ToString.Trim
            USR.m_PositionCode = dr(CLS_TABLE_MINETRA_USERS_SCHEME.Position).ToString.Trim

            USR.m_LUNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 1, 1)) > 0, False, True)
            USR.m_MARTES = IIf(InStr(" -0", Mid(USR.m_DIAS, 2, 1)) > 0, False, True)
            USR.m_MIERCOLES = IIf(InStr(" -0", Mid(USR.m_DIAS, 3, 1)) > 0, False, True)
            USR.m_JUEVES = IIf(InStr(" -0", Mid(USR.m_DIAS, 4, 1)) > 0, False, True)
            USR.m_VIERNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 5, 1)) > 0, False, True)
            USR.m_SABADO = IIf(InStr(" -0", Mid(USR.m_DIAS, 6, 1)) > 0, False, True)
            USR.m_DOMINGO = IIf(InStr(" -0", Mid(USR.m_DIAS, 7, 1)) > 0, False, True)
            USR.m_UseEmail = IIf(dr(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim.Length = 0, 0, dr(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim)

            USR.GroupsIds.Clear()
            'LLENA LA LISTA DE IDS DE GRUPOS
            For Each Row As DataRow In dt.Rows
                ' Every row contributes its GROUP_ID through CInt, so each row needs a non-null
                ' GROUP_ID for the list to build.
                USR.m_GroupsIds.Add(CInt(Row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)))
            Next

            Return USR
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Same mapping as GetEntityObjectDbMinetra, but for a single row that already holds the group
    ''' columns. The user it returns has GroupId, GroupCode and PositionCode set but an empty
    ''' GroupsIds. There is no Try, so conversion errors reach the caller unwrapped.
    ''' </summary>
    Private Shared Function GetUsuarioDbMinetraFromRow(ByVal row As DataRow) As CLS_USUARIO

        Dim USR As New CLS_USUARIO
        Dim convOK As Boolean = True
        Dim diaVacio As Integer = 1
        Dim mesVacio As Integer = 1
        Dim anyoVacio As Integer = 1
        Dim Dia As Integer = 31
        Dim Mes As Integer = 31
        Dim Anyo As Integer = 31
        'Variables para calcular las Horas
        Dim HoraIniCom1 As Date = Now()
        Dim HoraIniCom2 As Date = Date.MaxValue
        Dim HoraIniCom3 As Date = Now()
        Dim HoraFinCom1 As Date = Now()
        Dim HoraFinCom2 As Date = Date.MinValue
        Dim HoraFinCom3 As Date = Now()
        Dim Cad1 As String = ""
        Dim Cad2 As String = ""
        Dim Cad3 As String = ""
        Dim Coincide As Boolean
        Dim i As Integer

        USR.ID = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.ID))
        USR.m_INICIALES = CType(row(CLS_TABLE_MINETRA_USERS_SCHEME.Iniciales), String)
        USR.m_NOMBRE = CType(row(CLS_TABLE_MINETRA_USERS_SCHEME.Name), String)
        USR.m_LOGIN = CType(row(CLS_TABLE_MINETRA_USERS_SCHEME.Login), String)
        USR.m_PASS = Decodifica_(CType(row(CLS_TABLE_MINETRA_USERS_SCHEME.Password), String))
        USR.m_EMAIL = row(CLS_TABLE_MINETRA_USERS_SCHEME.Email).ToString.Trim
        USR.m_CODIGO = CType(IIf(IsDBNull(row(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String.Empty, row(CLS_TABLE_MINETRA_USERS_SCHEME.EmployeeNum)), String)
        USR.m_PUESTO = CInt(row(CLS_TABLE_USUARIO_SCHEME.PUESTO))
        USR.m_NIVEL = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.Level))
        USR.m_TELEFONO = If(IsDBNull(row(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone)), String.Empty, row(CLS_TABLE_MINETRA_USERS_SCHEME.Telephone))
        USR.IsSuperUser = row(CLS_TABLE_MINETRA_USERS_SCHEME.IsAdmin)
        If convOK Then
            'Si el Level Proviene del GROUP USER se revisa si es SuperUser
            If row(CLS_TABLE_MINETRA_USERS_SCHEME.Level) = 1 Or row("Es_Administrador") = 1 Or row(CLS_TABLE_MINETRA_USERS_SCHEME.LevelGroup) = 1 Then
                USR.m_NIVEL = 1 'superusuario
            Else
                USR.m_NIVEL = 99 'Nivel normal
            End If
        End If

        ' Start-day minimum across DayOne, DayFree and FirstDayGroup, with the same fallbacks as
        ' the other DbMinetra loaders.
        USR.m_DIAINI = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
        If convOK Then
            Try
                diaVacio = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DayOne))
            Catch : End Try
            Try
                mesVacio = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DayFree))
            Catch : End Try
            Try
                anyoVacio = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.FirstDayGroup))
            Catch : End Try
            If diaVacio < mesVacio Then
                If diaVacio < anyoVacio Then
                    USR.m_DIAINI = diaVacio
                Else
                    USR.m_DIAINI = anyoVacio
                End If
            Else
                If mesVacio < anyoVacio Then
                    USR.m_DIAINI = mesVacio
                Else
                    USR.m_DIAINI = anyoVacio
                End If
            End If
        End If
        USR.m_DIAFIN = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
        If convOK Then
            Try
                Dia = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DayEnd))
            Catch : End Try
            Try
                Mes = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.DAY_OFF_LAST_GROUP))
            Catch : End Try
            Try
                Anyo = CInt(row(CLS_TABLE_MINETRA_USERS_SCHEME.LastDayGroup))
            Catch : End Try
            If Dia > Mes Then
                If Dia > Anyo Then
                    USR.m_DIAFIN = Dia
                Else
                    USR.m_DIAFIN = Anyo
                End If
            Else
                If Mes > Anyo Then
                    USR.m_DIAFIN = Mes
                Else
                    USR.m_DIAFIN = Anyo
                End If
            End If
        End If

        USR.m_HORAINI = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
        If convOK Then
            Try
                HoraIniCom1 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.TimeIni))
            Catch : End Try
            Try
                HoraIniCom2 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraFin))
            Catch : End Try
            Try
                HoraIniCom3 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.HoraFinGroup))
            Catch : End Try
            If HoraIniCom1 < HoraIniCom2 Then
                If HoraIniCom1 < HoraIniCom3 Then
                    USR.m_HORAINI = HoraIniCom1
                Else
                    USR.m_HORAINI = HoraIniCom3
                End If
            Else
                If HoraIniCom2 < HoraIniCom3 Then
                    USR.m_HORAINI = HoraIniCom2
                Else
                    USR.m_HORAINI = HoraIniCom3
                End If
            End If
        End If

        USR.m_HORAFIN = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
        If convOK Then
            Try
                HoraFinCom1 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.TimeEnd))
            Catch : End Try
            Try
                HoraFinCom2 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.LastHoraIni))
            Catch : End Try
            Try
                HoraFinCom3 = CDate(row(CLS_TABLE_MINETRA_USERS_SCHEME.HoraIniGroup))
            Catch : End Try
            If HoraFinCom1 > HoraFinCom2 Then
                If HoraFinCom1 > HoraFinCom3 Then
                    USR.m_HORAFIN = HoraFinCom1
                Else
                    USR.m_HORAFIN = HoraFinCom3
                End If
            Else
                If HoraFinCom2 > HoraFinCom3 Then
                    USR.m_HORAFIN = HoraFinCom2
                Else
                    USR.m_HORAFIN = HoraFinCom3
                End If
            End If
        End If

        USR.m_DIAS = CType(row(CLS_TABLE_MINETRA_USERS_SCHEME.Days), String)
        If convOK Then
            Dim DiasSync As String = String.Empty
            Try
                Cad1 = row(CLS_TABLE_MINETRA_USERS_SCHEME.Days).ToString
                If Cad1.Length < 7 Then Cad1 = Cad1.PadRight(7)
            Catch : End Try
            Try
                Cad2 = row(CLS_TABLE_MINETRA_USERS_SCHEME.DiasLibres).ToString
                If Cad2.Length < 7 Then Cad2 = Cad2.PadRight(7)
            Catch : End Try
            Try
                Cad3 = row(CLS_TABLE_MINETRA_USERS_SCHEME.LastDiasLibres).ToString
                If Cad3.Length < 7 Then Cad3 = Cad3.PadRight(7)
            Catch : End Try
            ' Example: Days "XXXXX" is padded to "XXXXX" followed by two spaces, and with the
            ' other two strings all "-" the merged result is "XXXXX--".
            For i = 0 To 6
                Coincide = InStr(" -0", Cad1.Substring(i, 1)) = 0 Or InStr(" -0", Cad2.Substring(i, 1)) = 0 Or InStr(" -0", Cad3.Substring(i, 1)) = 0
                If Coincide Then
                    DiasSync += "X"
                Else
                    DiasSync += "-"
                End If
            Next
            USR.m_DIAS = DiasSync
        End If

        ' GROUP_ID, Code and Position must all exist in the row; only a DBNull GROUP_ID is
        ' replaced, by 1.
        USR.m_GroupId = IIf(IsDBNull(row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)), 1, row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID))
        USR.m_GroupCode = row(CLS_TABLE_GROUP_SCHEME.Code).ToString.Trim
        USR.m_PositionCode = row(CLS_TABLE_MINETRA_USERS_SCHEME.Position).ToString.Trim

        USR.m_LUNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 1, 1)) > 0, False, True)
        USR.m_MARTES = IIf(InStr(" -0", Mid(USR.m_DIAS, 2, 1)) > 0, False, True)
        USR.m_MIERCOLES = IIf(InStr(" -0", Mid(USR.m_DIAS, 3, 1)) > 0, False, True)
        USR.m_JUEVES = IIf(InStr(" -0", Mid(USR.m_DIAS, 4, 1)) > 0, False, True)
        USR.m_VIERNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 5, 1)) > 0, False, True)
        USR.m_SABADO = IIf(InStr(" -0", Mid(USR.m_DIAS, 6, 1)) > 0, False, True)
        USR.m_DOMINGO = IIf(InStr(" -0", Mid(USR.m_DIAS, 7, 1)) > 0, False, True)
        USR.m_UseEmail = IIf(row(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim.Length = 0, 0, row(CLS_TABLE_MINETRA_USERS_SCHEME.UseEmail).ToString.Trim)

        Return USR

    End Function

    ''' <summary>
    ''' Maps a USUARIO row that already carries the group columns (LevelGroup, FirstDayGroup,
    ''' DayEnd, the two group hours, LastDiasLibres, GROUP_ID and Code) and queries nothing. Unlike
    ''' GetEntityObject(sql), it fills no group lists, no ADUserGUID and no permissions. A Nothing
    ''' row gives Nothing, and any error is rethrown as "ERROR AL CARGAR USUARIO".
    ''' </summary>
    Public Shared Function GetEntityObject(ByVal row As DataRow) As CLS_USUARIO

        Dim USR As New CLS_USUARIO
        Dim convOK As Boolean
        Dim diaVacio As Integer
        Dim mesVacio As Integer
        Dim anyoVacio As Integer
        Dim Dia As Integer
        Dim Mes As Integer
        Dim Anyo As Integer
        'Variables para calcular las Horas
        Dim HoraIniCom1 As Date
        Dim HoraIniCom2 As Date
        Dim HoraIniCom3 As Date
        Dim HoraFinCom1 As Date
        Dim HoraFinCom2 As Date
        Dim HoraFinCom3 As Date
        Dim Cad1, Cad2, Cad3 As String
        Dim Coincide As Boolean
        Dim i As Integer

        convOK = True
        'variables vacias
        diaVacio = 1
        mesVacio = 1
        anyoVacio = 1
        Dia = 31
        Mes = 31
        Anyo = 31
        'inicializaciones
        HoraIniCom1 = Now()
        HoraIniCom2 = Date.MaxValue
        HoraIniCom3 = Now()
        HoraFinCom1 = Now()
        HoraFinCom2 = Date.MinValue
        HoraFinCom3 = Now()
        Cad1 = ""
        Cad2 = ""
        Cad3 = ""

        Try

            If row IsNot Nothing Then
                USR.ID = CInt(row(CLS_TABLE_USUARIO_SCHEME.ID))
                USR.m_INICIALES = CType(row(CLS_TABLE_USUARIO_SCHEME.INICIALES), String)
                USR.m_NOMBRE = CType(row(CLS_TABLE_USUARIO_SCHEME.NOMBRE), String)
                USR.m_LOGIN = CType(row(CLS_TABLE_USUARIO_SCHEME.LOGIN), String)
                USR.m_PASS = Decodifica_(CType(row(CLS_TABLE_USUARIO_SCHEME.PASS), String))
                USR.m_EMAIL = row(CLS_TABLE_USUARIO_SCHEME.EMAIL).ToString.Trim
                USR.m_CODIGO = CType(IIf(IsDBNull(row(CLS_TABLE_USUARIO_SCHEME.CODIGO)), String.Empty, row(CLS_TABLE_USUARIO_SCHEME.CODIGO)), String)
                USR.m_PUESTO = CInt(row(CLS_TABLE_USUARIO_SCHEME.PUESTO))
                USR.m_NIVEL = CInt(row(CLS_TABLE_USUARIO_SCHEME.NIVEL))
                ' LevelGroup and Es_Administrador are read outside the inner Try blocks, so a row
                ' missing either column ends in the outer Catch instead of falling back to a
                ' default.
                If convOK Then
                    'Si el Level Proviene del GROUP USER se revisa si es SuperUser
                    If row(CLS_TABLE_USUARIO_SCHEME.NIVEL) = 1 Or row("Es_Administrador") = 1 Or row(CLS_TABLE_USUARIO_SCHEME.LevelGroup) = 1 Then
                        USR.m_NIVEL = 1 'superusuario
                    Else
                        USR.m_NIVEL = 99 'Nivel normal
                    End If
                End If
                USR.m_DIAINI = CInt(row(CLS_TABLE_USUARIO_SCHEME.DIAINI))
                If convOK Then
                    Try
                        diaVacio = CInt(row(CLS_TABLE_USUARIO_SCHEME.DIAINI))
                    Catch : End Try
                    Try
                        mesVacio = CInt(row(CLS_TABLE_USUARIO_SCHEME.DayOne))
                    Catch : End Try
                    Try
                        anyoVacio = CInt(row(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup))
                    Catch : End Try
                    ' Example: DIAINI 1, DayOne 3 and FirstDayGroup 2. 1 < 3 and 1 < 2 both hold,
                    ' so the start day stays 1.
                    If diaVacio < mesVacio Then
                        If diaVacio < anyoVacio Then
                            USR.m_DIAINI = diaVacio
                        Else
                            USR.m_DIAINI = anyoVacio
                        End If
                    Else
                        If mesVacio < anyoVacio Then
                            USR.m_DIAINI = mesVacio
                        Else
                            USR.m_DIAINI = anyoVacio
                        End If
                    End If
                End If
                USR.m_DIAFIN = CInt(row(CLS_TABLE_USUARIO_SCHEME.DIAFIN))
                If convOK Then
                    Try
                        Dia = CInt(row(CLS_TABLE_USUARIO_SCHEME.DIAFIN))
                    Catch : End Try
                    Try
                        Mes = CInt(row(CLS_TABLE_USUARIO_SCHEME.DAY_OFF_LAST_GROUP))
                    Catch : End Try
                    Try
                        Anyo = CInt(row(CLS_TABLE_USUARIO_SCHEME.DayEnd))
                    Catch : End Try
                    ' Example: DIAFIN 31, DAY_OFF_LAST_GROUP 30 and DayEnd 28. 31 > 30 and 31 > 28
                    ' both hold, so the end day is 31.
                    If Dia > Mes Then
                        If Dia > Anyo Then
                            USR.m_DIAFIN = Dia
                        Else
                            USR.m_DIAFIN = Anyo
                        End If
                    Else
                        If Mes > Anyo Then
                            USR.m_DIAFIN = Mes
                        Else
                            USR.m_DIAFIN = Anyo
                        End If
                    End If
                End If

                USR.m_HORAINI = CDate(row(CLS_TABLE_USUARIO_SCHEME.HORAINI))
                If convOK Then
                    Try
                        HoraIniCom1 = CDate(row(CLS_TABLE_USUARIO_SCHEME.HORAINI))
                    Catch : End Try
                    Try
                        HoraIniCom2 = CDate(row(CLS_TABLE_USUARIO_SCHEME.LastHoraFin))
                    Catch : End Try
                    Try
                        HoraIniCom3 = CDate(row(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup))
                    Catch : End Try
                    ' An unreadable LastHoraFin stays at Date.MaxValue and never wins this
                    ' minimum.
                    If HoraIniCom1 < HoraIniCom2 Then
                        If HoraIniCom1 < HoraIniCom3 Then
                            USR.m_HORAINI = HoraIniCom1
                        Else
                            USR.m_HORAINI = HoraIniCom3
                        End If
                    Else
                        If HoraIniCom2 < HoraIniCom3 Then
                            USR.m_HORAINI = HoraIniCom2
                        Else
                            USR.m_HORAINI = HoraIniCom3
                        End If
                    End If
                End If

                USR.m_HORAFIN = CDate(row(CLS_TABLE_USUARIO_SCHEME.HORAFIN))
                If convOK Then
                    Try
                        HoraFinCom1 = CDate(row(CLS_TABLE_USUARIO_SCHEME.HORAFIN))
                    Catch : End Try
                    Try
                        HoraFinCom2 = CDate(row(CLS_TABLE_USUARIO_SCHEME.LastHoraIni))
                    Catch : End Try
                    Try
                        HoraFinCom3 = CDate(row(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup))
                    Catch : End Try
                    If HoraFinCom1 > HoraFinCom2 Then
                        If HoraFinCom1 > HoraFinCom3 Then
                            USR.m_HORAFIN = HoraFinCom1
                        Else
                            USR.m_HORAFIN = HoraFinCom3
                        End If
                    Else
                        If HoraFinCom2 > HoraFinCom3 Then
                            USR.m_HORAFIN = HoraFinCom2
                        Else
                            USR.m_HORAFIN = HoraFinCom3
                        End If
                    End If
                End If

                USR.m_DIAS = CType(row(CLS_TABLE_USUARIO_SCHEME.DIAS), String)
                If convOK Then
                    Dim DiasSync As String = String.Empty
                    Try
                        Cad1 = row(CLS_TABLE_USUARIO_SCHEME.DIAS).ToString
                        If Cad1.Length < 7 Then Cad1 = Cad1.PadRight(7)
                    Catch : End Try
                    Try
                        Cad2 = row(CLS_TABLE_USUARIO_SCHEME.DiasLibres).ToString
                        If Cad2.Length < 7 Then Cad2 = Cad2.PadRight(7)
                    Catch : End Try
                    Try
                        Cad3 = row(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres).ToString
                        If Cad3.Length < 7 Then Cad3 = Cad3.PadRight(7)
                    Catch : End Try
                    ' Example: "0X00000", "-------" and "-------" merge into "-X-----", because
                    ' "0" counts as a day off just like "-" and space.
                    For i = 0 To 6
                        Coincide = InStr(" -0", Cad1.Substring(i, 1)) = 0 Or InStr(" -0", Cad2.Substring(i, 1)) = 0 Or InStr(" -0", Cad3.Substring(i, 1)) = 0
                        If Coincide Then
                            DiasSync += "X"
                        Else
                            DiasSync += "-"
                        End If
                    Next
                    USR.m_DIAS = DiasSync
                End If

                USR.m_GroupId = IIf(IsDBNull(row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID)), 1, row(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID))
                USR.m_GroupCode = row(CLS_TABLE_GROUP_SCHEME.Code).ToString.Trim
                ' Here PositionCode comes from the PUESTOSID column, while the numeric PUESTO
                ' stays in Puesto.
                USR.m_PositionCode = row(CLS_TABLE_USUARIO_SCHEME.PUESTOSID).ToString.Trim

                USR.m_LUNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 1, 1)) > 0, False, True)
                USR.m_MARTES = IIf(InStr(" -0", Mid(USR.m_DIAS, 2, 1)) > 0, False, True)
                USR.m_MIERCOLES = IIf(InStr(" -0", Mid(USR.m_DIAS, 3, 1)) > 0, False, True)
                USR.m_JUEVES = IIf(InStr(" -0", Mid(USR.m_DIAS, 4, 1)) > 0, False, True)
                USR.m_VIERNES = IIf(InStr(" -0", Mid(USR.m_DIAS, 5, 1)) > 0, False, True)
                USR.m_SABADO = IIf(InStr(" -0", Mid(USR.m_DIAS, 6, 1)) > 0, False, True)
                USR.m_DOMINGO = IIf(InStr(" -0", Mid(USR.m_DIAS, 7, 1)) > 0, False, True)
                USR.m_UseEmail = IIf(row(CLS_TABLE_USUARIO_SCHEME.UseEmail).ToString.Trim.Length = 0, 0, row(CLS_TABLE_USUARIO_SCHEME.UseEmail).ToString.Trim)

                Return USR
            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL CARGAR USUARIO; {0}", ex.Message))
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Pass-database variant: the group source is the user's GRUPO_USER rows, looked up by user id.
    ''' </summary>
    Private Shared Function FillGroupDataDbPass(ByRef dr As DataRow) As DataTable
        Return FillGroupData(dr, False)
    End Function

    ''' <summary>
    ''' DbMinetra variant: the group source is every USERS_DETAIL row joined to GRUPO for the user's
    ''' initials.
    ''' </summary>
    Private Shared Function FillGroupDataDbMinetra(ByRef dr As DataRow) As DataTable
        Return FillGroupData(dr, True)
    End Function

    ''' <summary>
    ''' Adds seven group summary columns to the table that owns dr and fills them for that row from
    ''' the user's groups. The values are the first group's Code, the MIN of LevelGroup and
    ''' FirstDayGroup, the MAX of DayEnd, the MIN of HoraFinGroup, the MAX of HoraIniGroup, and a
    ''' seven-character union of the groups' LastDiasLibres. It returns the group table so the
    ''' caller can list the groups. Columns.Add throws for a name that already exists, so this can
    ''' run only once per table.
    ''' </summary>
    Private Shared Function FillGroupData(ByRef dr As DataRow, ByVal FillAllGroupData As Boolean) As DataTable

        Dim dt As DataTable = dr.Table
        'Asignamos Código del grupo
        dt.Columns.Add(CLS_TABLE_GROUP_SCHEME.Code, GetType(String))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.LevelGroup, GetType(Integer))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup, GetType(Integer))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.DayEnd, GetType(Integer))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup, GetType(String))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup, GetType(String))
        dt.Columns.Add(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres, GetType(String))
        Dim sqlGrupos As String = Nothing
        Dim Data As DataTable = Nothing

        ' FillAllGroupData chooses the source. True reads DbMinetra's USERS_DETAIL joined to GRUPO
        ' by code, matched on UsersDetailBossInitials against the user's initials. False reads the
        ' pass database's GRUPO_USER by user id. Either result must carry the summary column names
        ' used below.
        If FillAllGroupData Then
            'Consultamos todos los grupos del usuario
            sqlGrupos = String.Format("SELECT * FROM USERS_DETAIL INNER JOIN GRUPO ON USERS_DETAIL.GroupDetailCode=GRUPO.Code WHERE UsersDetailBossInitials='{0}'", SqlText(dr(CLS_TABLE_MINETRA_USERS_SCHEME.Iniciales).ToString))
            Data = SqlHelper.ExecuteDatatable(sqlGrupos, CONFIG_CORP.DbMinetraConnectionString)
        Else
            'Consultamos el grupo principal del usuario
            sqlGrupos = String.Format("SELECT * FROM GRUPO_USER WHERE ID_USUARIO={0};", dr(CLS_TABLE_USUARIO_SCHEME.ID).ToString)
            Data = SqlHelper.ExecuteDatatable(sqlGrupos, CONFIG.CONN_STRING_PASS)
        End If

        ' With no group rows, a one-row default stands in: GROUP_ID 1, Code "AD", level 99, days 1
        ' to 31, times "00:00" and "23:59", and all seven days "X". This guarantees that every
        ' caller can read Rows(0).
        If Data Is Nothing OrElse Data.Rows.Count <= 0 Then
            Data = New DataTable
            Data.Columns.Add(CLS_TABLE_GROUP_DETAIL_SCHEME.GROUP_ID, GetType(Integer))
            'Asignamos Código del grupo
            Data.Columns.Add(CLS_TABLE_GROUP_SCHEME.Code, GetType(String))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.LevelGroup, GetType(Integer))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup, GetType(Integer))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.DayEnd, GetType(Integer))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup, GetType(String))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup, GetType(String))
            Data.Columns.Add(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres, GetType(String))

            Data.Rows.Add(1, "AD", 99, 1, 31, "00:00", "23:59", "XXXXXXX")
        End If

        dr(CLS_TABLE_GROUP_SCHEME.Code) = Data.Rows(0)(CLS_TABLE_GROUP_SCHEME.Code)
        ' DataTable.Compute aggregates over all group rows. The hour columns are strings, so they
        ' compare as text: "09:00" sorts below "18:00", but "9:00" does not. For levels, groups at
        ' 99 and 1 give LevelGroup 1, which makes the loaders treat the user as a superuser.
        dr(CLS_TABLE_USUARIO_SCHEME.LevelGroup) = Data.Compute("MIN(" & CLS_TABLE_USUARIO_SCHEME.LevelGroup & ")", String.Empty)
        dr(CLS_TABLE_USUARIO_SCHEME.FirstDayGroup) = Data.Compute("MIN(" & CLS_TABLE_USUARIO_SCHEME.FirstDayGroup & ")", String.Empty)
        dr(CLS_TABLE_USUARIO_SCHEME.DayEnd) = Data.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.DayEnd & ")", String.Empty)
        dr(CLS_TABLE_USUARIO_SCHEME.HoraFinGroup) = Data.Compute("MIN(" & CLS_TABLE_USUARIO_SCHEME.HoraFinGroup & ")", String.Empty)
        dr(CLS_TABLE_USUARIO_SCHEME.HoraIniGroup) = Data.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.HoraIniGroup & ")", String.Empty)

        ' One string column per weekday. Each group row becomes one row here with "-" or "X" in
        ' each position, so every weekday can be aggregated on its own.
        Dim dtXdias As New DataTable
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.LUNES, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.MARTES, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.MIERCOLES, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.JUEVES, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.VIERNES, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.SABADO, GetType(String))
        dtXdias.Columns.Add(CLS_TABLE_USUARIO_SCHEME.DOMINGO, GetType(String))

        For Each row As DataRow In Data.Rows
            Dim newRow As DataRow = dtXdias.NewRow

            Dim i As Integer = 0
            Dim dias As String = row(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres).ToString
            Dim charDia As Char
            ' Only the first seven characters count, and a shorter string leaves the remaining day
            ' cells of that row unset.
            For Each charDia In dias
                If i >= 7 Then
                    Exit For
                End If
                ' Space, "-" and "0" become "-", and any other character becomes "X".
                newRow(i) = If(InStr(" -0", charDia) > 0, "-", "X")
                i += 1
            Next

            dtXdias.Rows.Add(newRow)
        Next

        ' For each weekday, the MAX of that column across the group rows decides the character in
        ' that position of the union.
        Dim dxText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.LUNES & ")", String.Empty))
        Dim marText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.MARTES & ")", String.Empty))
        Dim mieText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.MIERCOLES & ")", String.Empty))
        Dim JuText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.JUEVES & ")", String.Empty))
        Dim ViText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.VIERNES & ")", String.Empty))
        Dim SaText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.SABADO & ")", String.Empty))
        Dim DoText As String = CStr(dtXdias.Compute("MAX(" & CLS_TABLE_USUARIO_SCHEME.DOMINGO & ")", String.Empty))

        ' The seven results are joined into LastDiasLibres of the user's row, and the loaders then
        ' merge that string with the user's own day strings.
        dr(CLS_TABLE_USUARIO_SCHEME.LastDiasLibres) = String.Format("{0}{1}{2}{3}{4}{5}{6}", dxText, marText, mieText, JuText, ViText, SaText, DoText)

        Return Data

    End Function

    ''' <summary>
    ''' Searches for Codifica_ of the upper-case Guid text, the same form InsertUser and UpdateUser
    ''' write. Guid.ToString uses the hyphenated 32-digit layout, so the stored GUID must have been
    ''' set in that layout to match. Both errors and misses give Nothing.
    ''' </summary>
    Public Shared Function GetUsuarioByActiveDirectoryGUID_(ByVal UserGUID As Guid) As CLS_USUARIO

        Dim USR As CLS_USUARIO = Nothing
        Dim sql As String

        Try

            sql = "SELECT * FROM USUARIO WHERE ADUserGUID= '" & Codifica_(UserGUID.ToString.ToUpper) & "'"
            USR = GetEntityObject(sql)

        Catch ex As Exception
        Finally
        End Try


        Return USR

    End Function

#End Region


#Region "IMPLEMENTACION SERVICIO WEB"

    ''' <summary>
    ''' Always reads USUARIO from the pass database, whatever CONFIG_CORP.DbMinetraServer holds. Its
    ''' INICIALES order sets the sibling order in GetInicialesYSusSubordinados. GetAllUsuarioDbPass
    ''' reports its own failures and returns Nothing; if the outer Catch ever runs, the function
    ''' ends without a Return and also gives Nothing.
    ''' </summary>
    Public Shared Function GetAllUsuario_() As DataTable

        Try
            Dim data As DataTable

            data = GetAllUsuarioDbPass()
            Return data

        Catch ex As Exception
            MessageBox.Show("ERROR AL OBTENER USUARIOS; " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Full USUARIO table ordered by initials on CONN_STRING_PASS. It shows a message and returns
    ''' Nothing if the query fails.
    ''' </summary>
    Public Shared Function GetAllUsuarioDbPass() As DataTable

        Dim dt As DataTable
        Dim data As DataTable = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("SELECT * FROM USUARIO ORDER BY INICIALES ", CONFIG.CONN_STRING_PASS)
            data = dt

        Catch ex As Exception
            MessageBox.Show("ERROR AL CARGAR USUARIOS; " & ex.Message)
        End Try

        Return data

    End Function

    ''' <summary>
    ''' USERS from DbMinetra ordered by Iniciales. It shows a message and returns Nothing on
    ''' failure.
    ''' </summary>
    Public Shared Function GetAllUsuarioDbMinetra() As DataTable

        Dim dt As DataTable
        Dim data As DataTable = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("SELECT * FROM USERS ORDER BY Iniciales", CONFIG_CORP.DbMinetraConnectionString)
            data = dt

        Catch ex As Exception
            MessageBox.Show("ERROR AL CARGAR USUARIOS EN DbMinetra; " & ex.Message)
        End Try

        Return data

    End Function

    ''' <summary>
    ''' USUARIO ordered by initials from whichever connection string is given. Failures are rethrown
    ''' wrapped instead of being shown.
    ''' </summary>
    Public Shared Function GetAllUsuario_(ByVal ConnectionString As String) As DataTable

        Dim dt As DataTable
        Dim data As DataTable = Nothing

        Try

            dt = SqlHelper.ExecuteDatatable("SELECT * FROM USUARIO ORDER BY INICIALES", ConnectionString)
            data = dt

        Catch ex As Exception
            Throw New Exception(String.Format("ERROR AL CARGAR USUARIOS EN DbMinetra; {0}", ex.Message))
        Finally
        End Try

        Return data

    End Function

    Public Shared Function GetAllUsuarioDbMinetra(ByVal ConnectionString As String) As DataTable

        Dim dtResult As DataTable = Nothing

        Try

            dtResult = SqlHelper.ExecuteDatatable("SELECT * FROM USUARIO ORDER BY INICIALES ", CONFIG_CORP.DbMinetraConnectionString)

        Catch ex As Exception
            MessageBox.Show("ERROR AL CARGAR USUARIOS EN DbMinetra; " & ex.Message)
        End Try

        Return dtResult

    End Function

    ''' <summary>
    ''' Looks for the configuration file that belongs to sLogin. If it exists, the file is read, its
    ''' connection strings are copied into the CONN_STRING_SIST, CONN_STRING_PASS and
    ''' CONN_STRING_BOOK slots, and the running CLAVE_SISTEMA is kept. The loaded configuration
    ''' replaces [GLOBAL].CONFIG only if its pass database answers. A missing file or a failed
    ''' connection check leaves the current configuration as it was; other errors are written to the
    ''' console and rethrown.
    ''' </summary>
    Private Shared Sub LoadPassConnectionString(ByVal sLogin As String)
        Dim UserConfig As CLS_Config99
        Dim tempConfig As CLS_Config99
        Dim ExistCFG As Boolean
        Dim msg As String

        Try
            tempConfig = New CLS_Config99(sLogin)
            ' UserConfig and tempConfig are the same object, so the values set through UserConfig
            ' are exactly what [GLOBAL].CONFIG receives below.
            UserConfig = tempConfig
            ExistCFG = File.Exists(UserConfig.ConfigFileName)
            If ExistCFG Then
                UserConfig.Read()
                UserConfig.CONN_STRING_SIST = UserConfig.WelraviaConnectionString
                UserConfig.CONN_STRING_PASS = UserConfig.PassConnectionString
                UserConfig.CONN_STRING_BOOK = UserConfig.SystemConnectionString
                ' The system key comes from the configuration already active, so switching to the
                ' user's file does not change which system's permissions GetEntityObject loads.
                UserConfig.CLAVE_SISTEMA = [GLOBAL].CONFIG.CLAVE_SISTEMA
                Try
                    ' Exceptions from the connection check are ignored, which leaves the previous
                    ' configuration in place.
                    Dim Conectado As Boolean = SqlHelper.VerifyDatabaseConnection(UserConfig.PassConnectionString)
                    If Conectado Then
                        [GLOBAL].CONFIG = tempConfig
                    End If
                Catch : End Try

            End If
            UserConfig = Nothing

        Catch ex As Exception
            msg = String.Format("Error al cargar la configuración inicial para el inicio de sesión; {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the members of one group, excluding the given user. JEFE holds the NOMBRE of the user
    ''' recorded in GRUPO_USER.ID_USER for that membership. Both arguments are quoted text, so SQL
    ''' Server converts them when comparing with the id columns. On failure it shows a message and
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function GetAllUsuarioByIdGrupAndUser(ByVal IdGrup As String, ByVal UsuarioAct As String) As DataTable

        Dim dt As DataTable
        Dim strsql As New System.Text.StringBuilder
        Dim data As DataTable = Nothing

        Try

            strsql.AppendLine("SELECT distinct USUARIO.ID, USUARIO.INICIALES, USUARIO.NOMBRE, USUARIO.LOGIN, USUARIO.PASSWORD, USUARIO.EMAIL, USUARIO.PUESTO, USUARIO.NIVEL, USUARIO.DIAINI, USUARIO.DIAFIN,USUARIO.DIAS, USUARIO.HORAINI, USUARIO.HORAFIN, USUARIO.CODIGO, (SELECT NOMBRE FROM USUARIO B WHERE B.ID = GRUPO_USER.ID_USER AND USUARIO.ID = GRUPO_USER.ID_USUARIO) AS JEFE ")
            strsql.AppendLine("FROM USUARIO ")
            strsql.AppendLine("INNER JOIN GRUPO_USER ON USUARIO.ID = GRUPO_USER.ID_USUARIO ")
            strsql.AppendFormat("WHERE GRUPO_USER.ID_GRUPO = '{0}' AND GRUPO_USER.ID_USUARIO <> '{1}'", SqlText(IdGrup), SqlText(UsuarioAct))

            dt = SqlHelper.ExecuteDatatable(strsql.ToString(), CONFIG.CONN_STRING_PASS)
            data = dt

        Catch ex As Exception
            MessageBox.Show("ERROR AL CARGAR USUARIOS X GRUPO; " & ex.Message)
        End Try

        Return data

    End Function

    ''' <summary>
    ''' True when some USUARIO row on the given connection has these initials. False when none does,
    ''' or after a query error has been shown.
    ''' </summary>
    Public Shared Function GetUsuarioByInicialConexion(ByVal UsuarioAct As String, ByVal ConexionActiva As String) As Boolean

        Dim dt As DataTable
        Dim strsql As New System.Text.StringBuilder
        Dim Existe As Boolean = False

        Try

            strsql.AppendLine("SELECT USUARIO.ID, USUARIO.INICIALES ")
            strsql.AppendLine("FROM USUARIO ")
            strsql.AppendFormat("WHERE USUARIO.INICIALES = '{0}'", SqlText(UsuarioAct))

            dt = SqlHelper.ExecuteDatatable(strsql.ToString(), ConexionActiva)
            If dt.Rows.Count > 0 Then
                Return True
            End If
            Existe = False

        Catch ex As Exception
            MessageBox.Show("ERROR AL BUSCAR USUARIO POR CONEXION; " & ex.Message)
        End Try

        Return Existe

    End Function

#End Region


End Class
End Namespace
