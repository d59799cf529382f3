' Reads and writes group records in a grupos table and keeps the group's rows in permisos in step
' with them. It works against either a local database reached through CONFIG.CONN_STRING_PASS or a
' central one reached through CONFIG_CORP.DbMinetraConnectionString. Instance methods build SQL
' text from the object's properties and inherited m_ fields (level, day range, day string, start
' and end hours) and run it through SqlHelper; Insert and Update then call the permissions object
' the constructor creates. Shared getters pick the database by whether CONFIG_CORP.DbMinetraServer
' is blank and map the first result row into a new CLS_GROUP, with defaults for NULL columns.
' Several methods show errors in a message box and return 0 or Nothing, while SaveInDbMinetra,
' GetAllGroups and GetAllRelations rethrow them wrapped in a new exception.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace Classes
Public Class CLS_GROUP
    Inherits CLS_ELEMENTO

    Public Sub New()
        ' m_PERMISOS is created here because Insert and Update call SetPermGroup_ on it after
        ' their SQL runs.
        Me.m_PERMISOS = New CLS_PERMISOS()
    End Sub

    '''''''''PROPIEDADES
    Public Property ID As Integer
    Public Property Clave As String
    Public Property Descripcion As String

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
    ''' it's becomes it''s, which the database reads back as it's.
    ''' </summary>
    Private Shared Function SqlStr(value As String) As String
        Return Replace(value, "'", "''")
    End Function

    Public Overridable Function Insert() As Integer
        Try
            '***********************************************************************
            Dim query As String
            ' The trailing select @@identity makes ExecuteScalar return the identity value of the
            ' row just inserted. Hours are turned into text with the ConfigHour format, and the
            ' day string goes in as stored.
            query = "INSERT INTO grupos( " _
               & "Clave,Descripcion,Nivel,DiasInicial,DiasFinal,Dias,HoraInicial,HoraFinal) " _
               & "VALUES ('" + SqlStr(Me.Clave) + "',N'" + SqlStr(Me.Descripcion) + "'," + m_NIVEL.ToString + "," + m_DIAINI.ToString + "," + m_DIAFIN.ToString + ",N'" + SqlStr(m_DIAS) + "',N'" + Format(m_HORAINI, ConfigHour) + "',N'" + Format(m_HORAFIN, ConfigHour) + "');select @@identity;"
            Dim ID As Integer
            ID = SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)
            ' Permissions are stored under the new identity, so they are written only after the
            ' insert itself succeeded. If this call fails, the grupos row already exists but the
            ' method still returns 0.
            m_PERMISOS.SetPermGroup_(ID)
            Return ID
            '***************************************************************************************************
        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
            ' 0 is the failure value here, and the error message has already been shown, so
            ' callers only need to check for 0.
            Return 0
        End Try
    End Function

    Public Overridable Function SaveInDbMinetra(ProjectId As Integer, License As String) As Integer
        Try
            '***********************************************************************
            Dim query As String
            ' Writes the same columns as Insert to the central database, plus CreateDate,
            ' OrganizationId (taken from ProjectId) and License. CreateDate uses the invariant
            ' culture and a 12-hour clock with AM/PM, so the text does not depend on the locale of
            ' the machine.
            query = "INSERT INTO grupos( " _
               & "Clave,Descripcion,Nivel,DiasInicial,DiasFinal,Dias,HoraInicial,HoraFinal, CreateDate, OrganizationId, License) " _
               & "VALUES (N'" + SqlStr(Me.Clave) + "',N'" + SqlStr(Me.Descripcion) + "'," + m_NIVEL.ToString + "," + m_DIAINI.ToString + "," + m_DIAFIN.ToString + ",N'" + SqlStr(m_DIAS) + "',N'" + Format(m_HORAINI, ConfigHour) + "',N'" + Format(m_HORAFIN, ConfigHour) + "',N'" + CreateDate.ToString("MM/dd/yyyy hh:mm tt", System.Globalization.CultureInfo.InvariantCulture) + "'," & ProjectId & ",N'" & SqlStr(License) & "'); set @id = @@identity;"
            Dim ID As Integer
            ID = SqlHelper.ExecuteScalar(query, CONFIG_CORP.DbMinetraConnectionString)
            Return ID
            '***************************************************************************************************
        Catch ex As Exception
            ' Unlike Insert, the error is rethrown with a prefix, so the caller must handle it. No
            ' permissions are written on this path.
            Throw New Exception(String.Format("Error saving Group data in remote database. {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Group and MinetraWS are typed as Object, so every member used here is resolved at run time.
    ''' A misspelled or renamed member fails only when this line runs, and the exception goes to the
    ''' catch below.
    ''' </summary>
    Public Overridable Function SaveInDbMinetraWS(Group As Object, MinetraWS As Object, License As String) As Integer
        Try
            '***********************************************************************
            If Group IsNot Nothing Then
                Group.Clave = Me.Clave
                Group.Descripcion = Me.Descripcion
                Group.Nivel = Me.m_NIVEL
                Group.DiasInicial = Me.m_DIAINI
                Group.DiasFinal = Me.m_DIAFIN
                Group.HoraInicial = Me.HoraInicial
                Group.HoraFinal = Me.HoraFinal
                Group.Dias = Me.m_DIAS
                ' Each of the seven day flags is True when the character at that position of
                ' m_DIAS is not blank after Trim. Mid past the end of the string yields an empty
                ' string, so a short string leaves the later days False. For example, "LM V" gives
                ' Lunes True, Martes True, Miercoles False, Jueves True, and False for Viernes
                ' through Domingo.
                Group.Lunes = IIf(Trim(Mid(Me.m_DIAS, 1, 1)) = String.Empty, False, True)
                Group.Martes = IIf(Trim(Mid(Me.m_DIAS, 2, 1)) = String.Empty, False, True)
                Group.Miercoles = IIf(Trim(Mid(Me.m_DIAS, 3, 1)) = String.Empty, False, True)
                Group.Jueves = IIf(Trim(Mid(Me.m_DIAS, 4, 1)) = String.Empty, False, True)
                Group.Viernes = IIf(Trim(Mid(Me.m_DIAS, 5, 1)) = String.Empty, False, True)
                Group.Sabado = IIf(Trim(Mid(Me.m_DIAS, 6, 1)) = String.Empty, False, True)
                Group.Domingo = IIf(Trim(Mid(Me.m_DIAS, 7, 1)) = String.Empty, False, True)
                Group.CreateDate = Me.m_CreateDate
                ' The result of InsertGroup is converted to Integer as this method's return value.
                Return MinetraWS.InsertGroup(Group, License)
            Else
                Return 0
            End If
            '***************************************************************************************************
        Catch ex As Exception
            ' After the message the function ends without a Return, so Visual Basic returns the
            ' Integer default of 0.
            MessageBox.Show("Error:" + ex.Message)
        Finally

        End Try
    End Function
    Public Overridable Function Update() As Integer
        Try
            '***********************************************************************
            Dim query As String
            ' The row is matched by Clave, so Update cannot change Clave itself; every other
            ' listed column is overwritten with the object's current values.
            query = "UPDATE grupos SET Descripcion='" & SqlStr(Me.Descripcion) & "', Nivel=" + m_NIVEL.ToString + ", DiasInicial=" + m_DIAINI.ToString + ",DiasFinal=" + m_DIAFIN.ToString + ",Dias='" + SqlStr(m_DIAS) + "',HoraInicial='" + Format(m_HORAINI, ConfigHour) + "',HoraFinal='" + Format(m_HORAFIN, ConfigHour) + "' WHERE Clave='" & SqlStr(Me.Clave) & "'"
            Dim ID As Integer
            ID = SqlHelper.ExecuteNonQuery(query, CONFIG.CONN_STRING_PASS)
            ' Permissions are refreshed with Me.ID rather than with any value from the query, so
            ' ID must already hold the group's Id, as GetGroup sets it.
            m_PERMISOS.SetPermGroup_(Me.ID)
            Return ID
            '***************************************************************************************************
        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
            Return 0
        End Try
    End Function

    Public Overridable Function Delete(Code As String) As Integer
        ' permID must be read before the grupos row is deleted, because GetId finds the group by
        ' Clave through a subquery on grupos. After the delete, that subquery would match nothing.
        Dim permID As Integer = Me.GetId(Code)
        Dim query As String
        query = String.Format("DELETE FROM grupos WHERE Id='{0}'", SqlStr(Code))
        SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)

        'borra los permisos del grupo
        query = String.Format("DELETE FROM permisos WHERE tipo=2 and id_tabla={0}", permID)
        SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)
    End Function
    ''' <summary>
    ''' Removes the group row and then its tipo 2 rows in permisos keyed by the same Id. Nothing is
    ''' caught, so an exception from either call reaches the caller, and the second delete does not
    ''' run if the first one fails.
    ''' </summary>
    Public Function Delete(IdGroup As Integer) As Integer
        Dim query As String
        query = String.Format("DELETE FROM grupos WHERE Id={0}", IdGroup)
        SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)

        'borra los permisos del grupo
        query = String.Format("DELETE FROM permisos WHERE tipo=2 and id_tabla={0}", IdGroup)
        SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)
    End Function
    ''' <summary>
    ''' Returns the Id of a tipo 2 permisos row whose id_tabla is the Id of a group with this Clave.
    ''' ExecuteScalar yields the value from the first matching row.
    ''' </summary>
    Private Function GetId(Code As String) As Integer
        Dim query As String
        query = String.Format("SELECT Id FROM permisos WHERE tipo=2 and id_tabla in (SELECT Id FROM grupos WHERE CLAVE='{0}')", SqlStr(Code))
        Return SqlHelper.ExecuteScalar(query, CONFIG.CONN_STRING_PASS)
    End Function

    ''' <summary>
    ''' Exceptions from either branch are shown here, and in that case Nothing is returned.
    ''' </summary>
    Public Shared Function GetAllGroups_() As DataTable
        Dim result As DataTable = Nothing
        Try
            ' A blank or whitespace DbMinetraServer selects the local database; any other value
            ' selects the central one. GetGroupById_ and GetGroupByCode_ use the same rule.
            If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
                result = GetAllGroupsDbPass()
            Else
                result = GetAllGroupsDbMinetra()
            End If
        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Has no catch, so a query error propagates to GetAllGroups_, which shows it.
    ''' </summary>
    Public Shared Function GetAllGroupsDbPass() As DataTable
        Dim query As String = "SELECT * FROm grupos"
        Dim tbl As DataTable = SqlHelper.ExecuteDatatable(query, CONFIG.CONN_STRING_PASS)
        If tbl IsNot Nothing Then
            Return tbl
        End If
        Return Nothing
    End Function

    Public Shared Function GetAllGroupsDbMinetra() As DataTable
        Dim query As String = "SELECT * FROm grupos"
        Dim tbl As DataTable = SqlHelper.ExecuteDatatable(query, CONFIG_CORP.DbMinetraConnectionString)
        Return If(tbl, Nothing)
    End Function

    ''' <summary>
    ''' Collects id_tabla from every permisos row with this Id_Trab, of any tipo. A UserId of 0 or
    ''' less returns an empty list without querying. On an error, the message is shown and the list
    ''' is returned with whatever rows were added before the failure.
    ''' </summary>
    Public Shared Function GroupsIdsByUserId(UserId As Integer) As List(Of Integer)
        Dim list As List(Of Integer) = Nothing
        Try
            list = New List(Of Integer)
            If UserId > 0 Then
                Dim sql As String = String.Format("SELECT Id_tabla from permisos where Id_Trab={0}", UserId)
                Dim tbl As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)
                If tbl IsNot Nothing Then

                    For Each row As DataRow In tbl.Rows()
                        list.Add(row("Id_tabla"))
                    Next
                End If
            End If
            Return list
        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
        End Try
        Return list
    End Function

    ''' <summary>
    ''' Reads all groups through whatever connection string the caller passes. A null table gives
    ''' Nothing, and errors are rethrown with a prefixed message, so the caller must catch them.
    ''' </summary>
    Public Shared Function GetAllGroups(ConnectionString As String) As DataTable
        Dim query As String
        Dim result As DataTable = Nothing
        Try
            query = "SELECT * FROm grupos"
            Dim tbl As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)
            If tbl IsNot Nothing Then
                result = tbl
            Else
                result = Nothing
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("No se obtuvieron los datos de la Organización externa. {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Follows the same pattern as GetAllGroups, but reads every row of Hijos_Padres.
    ''' </summary>
    Public Shared Function GetAllRelations(ConnectionString As String) As DataTable
        Dim query As String
        Dim result As DataTable = Nothing
        Try
            query = "SELECT * FROM Hijos_Padres"
            Dim tbl As DataTable = SqlHelper.ExecuteDatatable(query, ConnectionString)
            If tbl IsNot Nothing Then
                result = tbl
            Else
                result = Nothing
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("No se obtuvieron las Relaciones de la Organización externa. {0}", ex.Message))
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Nothing is caught here, so exceptions from either branch reach the caller; GetGroup and
    ''' GetGroupDbMinetra handle their own errors.
    ''' </summary>
    Public Shared Function GetGroupById_(nID As Integer) As CLS_GROUP
        If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
            Return GetGroupByIdDbPass(nID)
        End If
        Return GetGroupByIdDbMinetra(nID)
    End Function

    ''' <summary>
    ''' The query is passed to GetGroup, which always runs it on the local connection.
    ''' </summary>
    Public Shared Function GetGroupByIdDbPass(Id As Integer) As CLS_GROUP
        Dim sql As String
        sql = String.Format("SELECT * FROM grupos where Id={0}", Id)
        Return GetGroup(sql)
    End Function

    Public Shared Function GetGroupByIdDbMinetra(Id As Integer) As CLS_GROUP
        Dim sql As String
        sql = String.Format("SELECT * FROM grupos where Id={0}", Id)
        Return GetGroupDbMinetra(sql)
    End Function

    Public Shared Function GetGroupByCode_(cCLAVE As String) As CLS_GROUP
        If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
            Return GetGroupByCodeDbPass(cCLAVE)
        End If
        Return GetGroupByCodeDbMinetra(cCLAVE)
    End Function

    ''' <summary>
    ''' The code is quote-escaped with SqlStr before it is placed in the WHERE clause. If several
    ''' groups share a Clave, only the first returned row is used.
    ''' </summary>
    Public Shared Function GetGroupByCodeDbPass(Code As String) As CLS_GROUP
        Dim sql As String
        sql = String.Format("SELECT * FROM grupos where Clave='{0}'", SqlStr(Code))
        Return GetGroup(sql)
    End Function
    Public Shared Function GetGroupByCodeDbMinetra(Code As String) As CLS_GROUP
        Dim sql As String
        sql = String.Format("SELECT * FROM grupos where Clave='{0}'", SqlStr(Code))
        Return GetGroupDbMinetra(sql)
    End Function

    ''' <summary>
    ''' Runs the given SQL on CONFIG.CONN_STRING_PASS and maps only the first row. Zero rows fall
    ''' through to the final Return Nothing, and a null table returns Nothing directly. Clave and
    ''' Descripcion are not checked for DBNull, so a NULL in either raises a cast error, which is
    ''' shown before Nothing is returned.
    ''' </summary>
    Private Shared Function GetGroup(sql As String) As CLS_GROUP
        'OBTENER LOS DATOS DEL GRUPO
        Dim Gru As New CLS_GROUP
        Try

            Dim tbl As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)
            If tbl IsNot Nothing Then
                If tbl.Rows.Count > 0 Then
                    Dim row As DataRow = tbl.Rows(0)
                    Gru.ID = row("Id")
                    Gru.Clave = row("Clave")
                    Gru.Descripcion = row("Descripcion")
                    ' The NULL defaults are 99 for Nivel, 1 for DiasInicial, 31 for DiasFinal,
                    ' 00:00 for both hours, and 0000000 for Dias. Because 0 is not blank, that
                    ' default Dias string sets all seven day flags to True.
                    Gru.m_NIVEL = IIf(IsDBNull(row("Nivel")), 99, row("Nivel"))
                    Gru.m_DIAINI = IIf(IsDBNull(row("DiasInicial")), 1, row("DiasInicial"))
                    Gru.m_DIAFIN = IIf(IsDBNull(row("DiasFinal")), 31, row("DiasFinal"))
                    Gru.m_HORAINI = IIf(IsDBNull(row("HoraInicial")), "00:00", row("HoraInicial"))
                    Gru.m_HORAFIN = IIf(IsDBNull(row("HoraFinal")), "00:00", row("HoraFinal"))
                    Gru.m_DIAS = IIf(IsDBNull(row("Dias")), "0000000", row("Dias"))
                    Gru.m_LUNES = IIf(Trim(Mid(Gru.m_DIAS, 1, 1)) = String.Empty, False, True)
                    Gru.m_MARTES = IIf(Trim(Mid(Gru.m_DIAS, 2, 1)) = String.Empty, False, True)
                    Gru.m_MIERCOLES = IIf(Trim(Mid(Gru.m_DIAS, 3, 1)) = String.Empty, False, True)
                    Gru.m_JUEVES = IIf(Trim(Mid(Gru.m_DIAS, 4, 1)) = String.Empty, False, True)
                    Gru.m_VIERNES = IIf(Trim(Mid(Gru.m_DIAS, 5, 1)) = String.Empty, False, True)
                    Gru.m_SABADO = IIf(Trim(Mid(Gru.m_DIAS, 6, 1)) = String.Empty, False, True)
                    Gru.m_DOMINGO = IIf(Trim(Mid(Gru.m_DIAS, 7, 1)) = String.Empty, False, True)
                    Return Gru
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
        Finally

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same mapping and NULL defaults as GetGroup but reads from the central connection.
    ''' ID here comes from the ProjectId column, not from Id, so an Update call on the result
    ''' refreshes permissions under that value.
    ''' </summary>
    Public Shared Function GetGroupDbMinetra(sql As String) As CLS_GROUP
        'OBTENER LOS DATOS DEL GRUPO
        Dim Gru As New CLS_GROUP
        Try

            Dim tbl As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG_CORP.DbMinetraConnectionString)
            If tbl IsNot Nothing Then
                If tbl.Rows.Count > 0 Then
                    Dim row As DataRow = tbl.Rows(0)
                    Gru.ID = row("ProjectId")
                    Gru.Clave = row("Clave")
                    Gru.Descripcion = row("Descripcion")
                    Gru.m_NIVEL = IIf(IsDBNull(row("Nivel")), 99, row("Nivel"))
                    Gru.m_DIAINI = IIf(IsDBNull(row("DiasInicial")), 1, row("DiasInicial"))
                    Gru.m_DIAFIN = IIf(IsDBNull(row("DiasFinal")), 31, row("DiasFinal"))
                    Gru.m_HORAINI = IIf(IsDBNull(row("HoraInicial")), "00:00", row("HoraInicial"))
                    Gru.m_HORAFIN = IIf(IsDBNull(row("HoraFinal")), "00:00", row("HoraFinal"))
                    Gru.m_DIAS = IIf(IsDBNull(row("Dias")), "0000000", row("Dias"))
                    Gru.m_LUNES = IIf(Trim(Mid(Gru.m_DIAS, 1, 1)) = String.Empty, False, True)
                    Gru.m_MARTES = IIf(Trim(Mid(Gru.m_DIAS, 2, 1)) = String.Empty, False, True)
                    Gru.m_MIERCOLES = IIf(Trim(Mid(Gru.m_DIAS, 3, 1)) = String.Empty, False, True)
                    Gru.m_JUEVES = IIf(Trim(Mid(Gru.m_DIAS, 4, 1)) = String.Empty, False, True)
                    Gru.m_VIERNES = IIf(Trim(Mid(Gru.m_DIAS, 5, 1)) = String.Empty, False, True)
                    Gru.m_SABADO = IIf(Trim(Mid(Gru.m_DIAS, 6, 1)) = String.Empty, False, True)
                    Gru.m_DOMINGO = IIf(Trim(Mid(Gru.m_DIAS, 7, 1)) = String.Empty, False, True)
                    Return Gru
                End If
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
        Finally

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps a row the caller already has, such as one from the table returned by GetAllGroups or
    ''' GetAllGroups_. A Nothing row returns Nothing. A missing column or a NULL Clave or
    ''' Descripcion raises an error, which is shown before Nothing is returned.
    ''' </summary>
    Public Shared Function GetEntityObject(row As DataRow) As CLS_GROUP
        'OBTENER LOS DATOS DEL GRUPO
        Dim Gru As New CLS_GROUP
        Try
            If row IsNot Nothing Then
                Gru.ID = row("Id")
                Gru.Clave = row("Clave")
                Gru.Descripcion = row("Descripcion")
                Gru.m_NIVEL = IIf(IsDBNull(row("Nivel")), 99, row("Nivel"))
                Gru.m_DIAINI = IIf(IsDBNull(row("DiasInicial")), 1, row("DiasInicial"))
                Gru.m_DIAFIN = IIf(IsDBNull(row("DiasFinal")), 31, row("DiasFinal"))
                Gru.m_HORAINI = IIf(IsDBNull(row("HoraInicial")), "00:00", row("HoraInicial"))
                Gru.m_HORAFIN = IIf(IsDBNull(row("HoraFinal")), "00:00", row("HoraFinal"))
                Gru.m_DIAS = IIf(IsDBNull(row("Dias")), "0000000", row("Dias"))
                Gru.m_LUNES = IIf(Trim(Mid(Gru.m_DIAS, 1, 1)) = String.Empty, False, True)
                Gru.m_MARTES = IIf(Trim(Mid(Gru.m_DIAS, 2, 1)) = String.Empty, False, True)
                Gru.m_MIERCOLES = IIf(Trim(Mid(Gru.m_DIAS, 3, 1)) = String.Empty, False, True)
                Gru.m_JUEVES = IIf(Trim(Mid(Gru.m_DIAS, 4, 1)) = String.Empty, False, True)
                Gru.m_VIERNES = IIf(Trim(Mid(Gru.m_DIAS, 5, 1)) = String.Empty, False, True)
                Gru.m_SABADO = IIf(Trim(Mid(Gru.m_DIAS, 6, 1)) = String.Empty, False, True)
                Gru.m_DOMINGO = IIf(Trim(Mid(Gru.m_DIAS, 7, 1)) = String.Empty, False, True)
                ' CreateDate is read only here, so the row must contain that column. GetGroup and
                ' GetGroupDbMinetra leave m_CreateDate unset.
                Gru.m_CreateDate = row("CreateDate")
                Return Gru
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error:" + ex.Message)
        Finally

        End Try
        Return Nothing
    End Function

End Class
End Namespace
