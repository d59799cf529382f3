Imports System.Data.SqlClient
Imports System.Text
Imports [GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess

Namespace Classes
''' <summary>
''' Clase para manejar las operaciones de la tabla SITI_PUESTOS
''' </summary>
Partial Public Class CLS_PUESTO
    Inherits CLS_ELEMENTO

    Public Sub New()
        ' Insert and Update both use this permissions helper, so every instance gets one at
        ' construction.
        m_PERMISOS = New CLS_PERMISOS()
    End Sub

    'propiedades
    ''' <summary>
    ''' Propiedad pública ID de la tabla SITI_PUESTOS.
    ''' </summary>
    ''' <returns>ID de base de datos</returns>
    Public Property ID As Integer
    ''' <summary>
    ''' Propiedad pública CLAVE mapeada a la columna CLAVE en la tabla SITI_PUESTOS
    ''' </summary>
    ''' <returns>Clave del puesto</returns>
    Public Property Clave As String
    ''' <summary>
    ''' Propiedad pública Nombre mapeada a la columna DESCRIPCION en la tabla SITI_PUESTOS
    ''' </summary>
    ''' <returns>Nombre del puesto</returns>
    Public Property Descripcion As String

    ''' <summary>
    ''' Duplica las comillas simples de un valor de texto para la sentencia SQL
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubling single quotes keeps a value inside its quoted SQL literal. Example: O'Brien is
        ' written as 'O''Brien'.
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Inserta un nuevo puesto en  la base de datos ProcLorvavex
    ''' </summary>
    ''' <returns>Identificador en entero en la BD</returns>
    Public Overridable Function Insert() As Integer
        Try
            Dim sql As String
            Dim res As Integer
            ' SCOPE_IDENTITY() runs in the same batch, so the scalar returned is the ID created by
            ' this INSERT, not one created by a trigger or another session.
            sql = "INSERT INTO SITI_PUESTOS( CLAVE, DESCRIPCION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN) " &
                  "VALUES('" & SqlText(Clave) & "','" & SqlText(Descripcion) & "'," & m_NIVEL.ToString() & "," & m_DIAINI.ToString &
                  "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm") &
                  "','" & Format(m_HORAFIN, "HH:mm") & "')  SELECT SCOPE_IDENTITY()"
            res = SqlHelper.ExecuteScalar(sql, CONFIG.CONN_STRING_PASS)
            ' Permissions are created for the new ID only after the INSERT has succeeded.
            m_PERMISOS.SetPermisosPuesto_(res)
            Return res
        Catch ex As Exception
            ' Failures are shown to the user and reported as 0, so callers must treat 0 as "not
            ' inserted".
            MessageBox.Show("Error al insertar" + vbCrLf + ex.Message)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Inserta un puesto en la base de datos Minetra
    ''' </summary>
    Overridable Function SaveInDbMinetra(License As String) As Integer
        Try
            Dim sql As String
            Dim res As Integer

            ' Same columns as Insert plus LICENSE, written to the corporate database. Errors are
            ' rethrown rather than shown, so the caller must catch them.
            sql = "INSERT INTO SITI_PUESTOS ( CLAVE, DESCRIPCION, NIVEL, DIAINI, DIAFIN, DIAS, HORAINI, HORAFIN, LICENSE) " &
                  "VALUES('" & SqlText(Clave) & "','" & SqlText(Descripcion) & "'," & m_NIVEL.ToString() & "," & m_DIAINI.ToString &
                  "," & m_DIAFIN.ToString & ",'" & SqlText(m_DIAS) & "','" & Format(m_HORAINI, "HH:mm") &
                  "','" & Format(m_HORAFIN, "HH:mm") & "','" & SqlText(License) & "')  SELECT SCOPE_IDENTITY()"

            res = SqlHelper.ExecuteScalar(sql, CONFIG_CORP.DbMinetraConnectionString)
            Return res
        Catch ex As Exception
            Throw New Exception(String.Format("Error al Puesto" + vbCrLf + "{0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    '''  Importa un puesta a la BD de Minetra a través de su WebService
    ''' </summary>
    ''' <param name="License">Licencia CORP</param>
    ''' <returns>ID de puesto en Minetra</returns>
    Overridable Function ImportToDbConsfotWS(Puesto As Object, MinetraWS As Object, ByVal License As String) As Integer
        Try
            If Puesto IsNot Nothing Then
                Puesto.CLAVE = Me.Clave
                Puesto.DESCRIPCION = Me.Descripcion
                Puesto.NIVEL = Me.m_NIVEL
                Puesto.DIAINI = Me.m_DIAINI
                Puesto.DIAFIN = Me.m_DIAFIN
                Puesto.HORAINI = Me.HoraInicial
                Puesto.HORAFIN = Me.HoraFinal
                Puesto.DIAS = Me.m_DIAS
                ' Each flag reads one position of DIAS, Monday first: a blank or missing character
                ' means no work that day, and any other character, including '0', means work.
                ' Example: "LMXJV  " gives Monday to Friday true and Saturday and Sunday false.
                Puesto.LUNES = IIf(Trim(Mid(Me.m_DIAS, 1, 1)) = String.Empty, False, True)
                Puesto.MARTES = IIf(Trim(Mid(Me.m_DIAS, 2, 1)) = String.Empty, False, True)
                Puesto.MIERCOLES = IIf(Trim(Mid(Me.m_DIAS, 3, 1)) = String.Empty, False, True)
                Puesto.JUEVES = IIf(Trim(Mid(Me.m_DIAS, 4, 1)) = String.Empty, False, True)
                Puesto.VIERNES = IIf(Trim(Mid(Me.m_DIAS, 5, 1)) = String.Empty, False, True)
                Puesto.SABADO = IIf(Trim(Mid(Me.m_DIAS, 6, 1)) = String.Empty, False, True)
                Puesto.DOMINGO = IIf(Trim(Mid(Me.m_DIAS, 7, 1)) = String.Empty, False, True)
                ' Puesto and MinetraWS are typed Object, so CLAVE, LUNES, addPuesto and the other
                ' members are resolved at run time. A renamed member on the service type fails
                ' only when this runs.
                Return MinetraWS.addPuesto(Puesto, License)
            Else
                Return 0
            End If

        Catch ex As Exception
            ' After the message, the function ends without a Return, so the caller gets 0, the
            ' same value as for a null Puesto.
            MessageBox.Show("Error al Puesto" + vbCrLf + ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Actualiza el puesto en la base de datos
    ''' </summary>
    ''' <returns>Número de registros afectados</returns>
    Public Overridable Function Update() As Integer
        Try
            Dim sql As String
            Dim res As Integer
            ' The row is located by CLAVE, so the key itself can never change through Update. A
            ' key with no matching row affects 0 rows.
            sql = "UPDATE SITI_PUESTOS " &
                  "set DESCRIPCION='" & SqlText(Descripcion) &
                  "', NIVEL= " & m_NIVEL.ToString() &
                  ", DIAINI='" & m_DIAINI.ToString &
                  "', DIAFIN='" & m_DIAFIN.ToString &
                  "', DIAS='" & SqlText(m_DIAS) &
                  "', HORAINI='" & Format(m_HORAINI, "HH:mm") &
                  "', HORAFIN='" & Format(m_HORAFIN, "HH:mm") &
                  "' WHERE  CLAVE = '" & SqlText(Clave) & "'"

            res = SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_PASS)
            m_PERMISOS.SetPermisosPuesto_(Me.ID)
            Return res
        Catch ex As Exception
            MessageBox.Show("Error al Inserta el puesto" + vbCrLf + ex.Message)
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Realiza un borrado lógico del puesto
    ''' </summary>
    Public Overridable Function Delete() As Integer
        Dim SQL As New StringBuilder
        Try

            ' Counts people still holding the position: ESTATUS 2 marks a retired row, and
            ' ID_PUESTO 0 means no position assigned.
            SQL.AppendLine("SELECT COUNT(ID) ")
            SQL.AppendLine("FROM SITI_PERSONAS WITH (NOLOCK) ")
            SQL.AppendLine("WHERE ESTATUS<>2 AND ID_PUESTO<>0 ")
            SQL.AppendLine(String.Format("AND ID_PUESTO={0}", Me.ID))
            Dim ES_UTILIZADO As Boolean

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL.ToString(), CONFIG.CONN_STRING_PASS)

            ' A null table or an empty result counts as not in use, so the retirement goes ahead.
            ES_UTILIZADO = If(dt IsNot Nothing, dt.Rows.Count > 0 AndAlso CInt(dt.Rows(0)(0)) > 0, False)
            If ES_UTILIZADO Then
                ' This exception is caught by the Catch below and only shown to the user. Delete
                ' then returns 0, and the position is not retired.
                Throw New Exception("No se puede borrar un puesto en uso")
            End If
            SQL = New StringBuilder
            ' Retirement is logical: ESTATUS=2 keeps the row, and every list query here filters it
            ' out with ESTATUS!=2.
            SQL.AppendLine(String.Format("UPDATE SITI_PUESTOS SET ESTATUS=2 WHERE ID={0}", Me.ID))
            Return SqlHelper.ExecuteNonQuery(SQL.ToString(), CONFIG.CONN_STRING_PASS)
        Catch ex As Exception
            MessageBox.Show("Error al Borrar puesto" + vbCrLf + ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Recupera todos los puestos en la Base de Datos
    ''' </summary>
    ''' <returns>una tabla con todos los elementos</returns>
    Public Shared Function GetAllPuestos_() As DataTable
        Try
            ' A blank DbMinetraServer means no corporate database is configured, so the local
            ' database is read. Otherwise the corporate database is read.
            If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
                Return GetAllPuestosDbPass()
            End If
            Return GetAllPuestosDbMinetra()
        Catch ex As Exception
            MessageBox.Show("Error al Obtener todos los puestos" + vbCrLf + ex.Message)
        End Try
    End Function
    Shared Function GetAllPuestosDbPass() As DataTable
        ' NOLOCK reads do not wait on writers and may include uncommitted rows.
        Return SqlHelper.ExecuteDatatable("SELECT * FROM SITI_PUESTOS WITH (NOLOCK) WHERE ESTATUS!=2", CONFIG.CONN_STRING_PASS)
    End Function
    Shared Function GetAllPuestosDbMinetra() As DataTable
        Return SqlHelper.ExecuteDatatable("SELECT * FROM SITI_PUESTOS WITH (NOLOCK) WHERE ESTATUS!=2", CONFIG_CORP.DbMinetraConnectionString)
    End Function

    ''' <summary>
    ''' Obtien un listado de puestos
    ''' </summary>
    ''' <returns></returns>
    Shared Function GetAllPuestos(ByVal ConnectionString As String) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim DtPass As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM SITI_PUESTOS WITH (NOLOCK) WHERE ESTATUS!=2", ConnectionString)
            If DtPass IsNot Nothing Then
                dt = DtPass
            End If

        Catch ex As Exception
            ' Unlike GetAllPuestos_, errors here are rethrown with the resource message, and a
            ' null result is returned as Nothing.
            Throw New Exception(String.Format(My.Resources._ClaseExceptoinGetAll, ex.Message))
        End Try
        Return dt
    End Function
    'FIN GET ALL
    ''' <summary>
    ''' Regresa un puesto de la BD a partir de un ID
    ''' </summary>
    ''' <param name="nID">ID del puesto</param>
    ''' <returns>Objeto CLS_PUESTO poblado</returns>
    Public Shared Function GetPuestoById_(ByVal nID As Integer) As CLS_PUESTO
        ' Routed by the same DbMinetraServer rule as GetAllPuestos_. Both paths format the same
        ' resource query.
        If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
            Return GetPuestoByIdDbPass(nID)
        End If
        Return GetPuestoByIdDbMinetra(nID)
    End Function
    Shared Function GetPuestoByIdDbPass(ByVal Id As Integer) As CLS_PUESTO
        ' The resource query takes the value through String.Format placeholder {0}.
        Dim SQL As String = String.Format(My.Resources._UtilQueryGetPuestoById, Id)
        Return GetPuesto(SQL)
    End Function
    Shared Function GetPuestoByIdDbMinetra(ByVal Id As Integer) As CLS_PUESTO
        Dim SQL As String = String.Format(My.Resources._UtilQueryGetPuestoById, Id)
        Return GetPuestoDbMinetra(SQL)
    End Function
    ''' <summary>
    ''' Regresa el puesto de la base de datos a partir de una clave
    ''' </summary>
    ''' <param name="cCLAVE">Clave del puesto</param>
    ''' <returns>Puesto poblado</returns>
    Public Shared Function GetPuestoByClave_(ByVal cCLAVE As String) As CLS_PUESTO
        If String.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer) Then
            Return GetPuestoByClaveDbPass(cCLAVE)
        End If
        Return GetPuestoByClaveDbMinetra(cCLAVE)
    End Function

    Shared Function GetPuestoByClaveDbPass(ByVal Clave As String) As CLS_PUESTO
        ' The key goes through SqlText before it is placed in the quoted literal of the resource
        ' query.
        Dim SQL As String = String.Format(My.Resources._UtilQueryGetPuestoByClave, SqlText(Clave))

        Return GetPuesto(SQL)
    End Function


    Shared Function GetPuestoByClaveDbMinetra(ByVal Clave As String) As CLS_PUESTO
        Dim SQL As String = String.Format(My.Resources._UtilQueryGetPuestoByClave, SqlText(Clave))

        Return GetPuestoDbMinetra(SQL)
    End Function

    Private Shared Function GetPuesto(ByVal sql As String) As CLS_PUESTO

        Dim Puesto As CLS_PUESTO = Nothing
        Try

            ' This reader always uses the local connection string; GetPuestoDbMinetra is the
            ' corporate twin. Only the first row is used, and no rows returns Nothing.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG.CONN_STRING_PASS)
            Dim pst As New CLS_PUESTO
            If dt IsNot Nothing Then

                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    Puesto = pst
                    Puesto.ID = CType(row("ID"), Integer)
                    Puesto.Clave = CType(row("CLAVE"), String)
                    Puesto.Descripcion = CType(row("DESCRIPCION"), String)

                    ' IIf evaluates both branches, so row("NIVEL") is read even when it is null.
                    ' Defaults for null columns: level 99, days 1 to 31, hours "00:00", DIAS
                    ' "0000000".
                    Puesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")) = True, 99, row("NIVEL"))
                    Puesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")) = True, 1, row("DIAINI"))

                    Puesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")) = True, 31, row("DIAFIN"))

                    Puesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")) = True, "00:00", row("HORAINI"))
                    Puesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")) = True, "00:00", row("HORAFIN"))

                    Puesto.m_DIAS = IIf(IsDBNull(row("DIAS")) = True, "0000000", row("DIAS"))
                    ' Same positional rule as the web service import. The default "0000000" is
                    ' non-blank in every position, so a null DIAS loads with all seven day flags
                    ' true.
                    Puesto.m_LUNES = IIf(Trim(Mid(Puesto.m_DIAS, 1, 1)) = String.Empty, False, True)
                    Puesto.m_MARTES = IIf(Trim(Mid(Puesto.m_DIAS, 2, 1)) = String.Empty, False, True)
                    Puesto.m_MIERCOLES = IIf(Trim(Mid(Puesto.m_DIAS, 3, 1)) = String.Empty, False, True)
                    Puesto.m_JUEVES = IIf(Trim(Mid(Puesto.m_DIAS, 4, 1)) = String.Empty, False, True)
                    Puesto.m_VIERNES = IIf(Trim(Mid(Puesto.m_DIAS, 5, 1)) = String.Empty, False, True)
                    Puesto.m_SABADO = IIf(Trim(Mid(Puesto.m_DIAS, 6, 1)) = String.Empty, False, True)
                    Puesto.m_DOMINGO = IIf(Trim(Mid(Puesto.m_DIAS, 7, 1)) = String.Empty, False, True)

                End If
            End If


        Catch ex As Exception
            ' Errors are shown rather than rethrown, so callers cannot tell a failed read from a
            ' missing position. Both arrive as Nothing.
            MessageBox.Show("Error al recuperar el puesto dela base de datos" + vbCrLf + ex.Message)
        Finally

        End Try

        Return Puesto

    End Function


    Private Shared Function GetPuestoDbMinetra(ByVal sql As String) As CLS_PUESTO

        Dim Puesto As CLS_PUESTO = Nothing
        Try

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(sql, CONFIG_CORP.DbMinetraConnectionString)
            Dim pst As New CLS_PUESTO
            If dt IsNot Nothing Then

                If dt.Rows.Count > 0 Then
                    Dim row As DataRow = dt.Rows(0)
                    Puesto = pst
                    Puesto.ID = CType(row("ID"), Integer)
                    Puesto.Clave = CType(row("CLAVE"), String)
                    Puesto.Descripcion = CType(row("DESCRIPCION"), String)

                    Puesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")) = True, 99, row("NIVEL"))
                    Puesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")) = True, 1, row("DIAINI"))
                    Puesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")) = True, 31, row("DIAFIN"))

                    Puesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")) = True, "00:00", row("HORAINI"))
                    Puesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")) = True, "00:00", row("HORAFIN"))

                    Puesto.m_DIAS = IIf(IsDBNull(row("DIAS")) = True, "0000000", row("DIAS"))
                    Puesto.m_LUNES = IIf(Trim(Mid(Puesto.m_DIAS, 1, 1)) = String.Empty, False, True)
                    Puesto.m_MARTES = IIf(Trim(Mid(Puesto.m_DIAS, 2, 1)) = String.Empty, False, True)
                    Puesto.m_MIERCOLES = IIf(Trim(Mid(Puesto.m_DIAS, 3, 1)) = String.Empty, False, True)
                    Puesto.m_JUEVES = IIf(Trim(Mid(Puesto.m_DIAS, 4, 1)) = String.Empty, False, True)
                    Puesto.m_VIERNES = IIf(Trim(Mid(Puesto.m_DIAS, 5, 1)) = String.Empty, False, True)
                    Puesto.m_SABADO = IIf(Trim(Mid(Puesto.m_DIAS, 6, 1)) = String.Empty, False, True)
                    Puesto.m_DOMINGO = IIf(Trim(Mid(Puesto.m_DIAS, 7, 1)) = String.Empty, False, True)

                End If
            End If


        Catch ex As Exception
            MessageBox.Show("Error al recuperar el puesto dela base de datos" + vbCrLf + ex.Message)
        Finally

        End Try

        Return Puesto

    End Function

    ''' <summary>
    ''' Regresa un puesto de la base de datos a partir de un renglón
    ''' </summary>
    ''' <param name="row">Datarow del renglón</param>
    ''' <returns>puesto poblado</returns>
    Shared Function GetEntityObject(row As DataRow) As CLS_PUESTO
        Dim Puesto As CLS_PUESTO = Nothing
        Try
            Dim pst As New CLS_PUESTO
            If row IsNot Nothing Then
                Puesto = pst
                Puesto.ID = CType(row("ID"), Integer)
                Puesto.Clave = CType(row("CLAVE"), String)
                Puesto.Descripcion = CType(row("DESCRIPCION"), String)

                Puesto.m_NIVEL = IIf(IsDBNull(row("NIVEL")) = True, 99, row("NIVEL"))

                Puesto.m_DIAINI = IIf(IsDBNull(row("DIAINI")) = True, 1, row("DIAINI"))
                Puesto.m_DIAFIN = IIf(IsDBNull(row("DIAFIN")) = True, 31, row("DIAFIN"))

                ' Hours stored with a dot, such as "08.30", become "08:30". The dot is replaced
                ' only when both HORAINI and HORAFIN contain one; otherwise both values are kept
                ' as stored.
                If row("HORAINI").ToString().Contains(".") And row("HORAFIN").ToString().Contains(".") Then
                    Dim hraIni As String = row("HORAINI").ToString().Replace(".", ":")
                    Dim hraFin As String = row("HORAFIN").ToString().Replace(".", ":")
                    Puesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")) = True, "00:00", hraIni)
                    Puesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")) = True, "00:00", hraFin)
                Else
                    Puesto.m_HORAINI = IIf(IsDBNull(row("HORAINI")) = True, "00:00", row("HORAINI"))
                    Puesto.m_HORAFIN = IIf(IsDBNull(row("HORAFIN")) = True, "00:00", row("HORAFIN"))
                End If


                Puesto.m_DIAS = IIf(IsDBNull(row("DIAS")) = True, "0000000", row("DIAS"))
                Puesto.m_LUNES = IIf(Trim(Mid(Puesto.m_DIAS, 1, 1)) = String.Empty, False, True)
                Puesto.m_MARTES = IIf(Trim(Mid(Puesto.m_DIAS, 2, 1)) = String.Empty, False, True)
                Puesto.m_MIERCOLES = IIf(Trim(Mid(Puesto.m_DIAS, 3, 1)) = String.Empty, False, True)
                Puesto.m_JUEVES = IIf(Trim(Mid(Puesto.m_DIAS, 4, 1)) = String.Empty, False, True)
                Puesto.m_VIERNES = IIf(Trim(Mid(Puesto.m_DIAS, 5, 1)) = String.Empty, False, True)
                Puesto.m_SABADO = IIf(Trim(Mid(Puesto.m_DIAS, 6, 1)) = String.Empty, False, True)
                Puesto.m_DOMINGO = IIf(Trim(Mid(Puesto.m_DIAS, 7, 1)) = String.Empty, False, True)

            Else
                ' A null row returns Nothing. Conversion errors from the row are rethrown with the
                ' resource message rather than shown.
                Return Nothing
            End If

        Catch ex As Exception
            Throw New Exception(String.Format(My.Resources._ClaseExceptionGetPuesto, ex.Message))
        Finally

        End Try

        Return Puesto


    End Function

End Class
End Namespace
