Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
''' <summary>
''' Session variables live in table VARS, one set per numeric IdSession. Names are trimmed and
''' upper-cased before every read and write.
''' </summary>
Public Class CLS_SESS_VARS

#Region "Propiedades privadas y accesores"
    Private _sessionId As String
    Private _connectionString As String
    ''' <summary>
    ''' Cadena de conexión a la BD que contiene las variables de sesión.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _connectionString
        End Get
        Set(value As String)
            _connectionString = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New()
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If
        ' Takes the highest IdSession among the current user's rows. ISNULL turns "no rows" into
        ' 0, so a user without variables gets session "0". If the query fails, _sessionId stays
        ' Nothing.
        getSession()
    End Sub

    ''' <summary>
    ''' Inicializa un objeto de variables de sesión con el id de sesión indicado
    ''' </summary>
    ''' <param name="sessionid">Identificador de la sesion</param>
    Public Sub New(ByVal sessionid As String)
        If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
            ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
        End If

        If sessionid Is Nothing Then
            _sessionId = CStr(0)
        End If

        ' CInt rounds numeric text and normalises it: "0042" becomes "42", and "7.6" becomes "8".
        ' Any text that cannot convert falls back to "0".
        Try
            Dim l As Integer = CInt(sessionid)
            _sessionId = CStr(l)
        Catch
            _sessionId = CStr(0)
        End Try
    End Sub

    ''' <summary>
    ''' Obtiene el id de sesión actualmente usado por el usuario
    ''' </summary>
    Private Sub getSession()
        Try
            Dim sAux As String, sessionid As String
            Dim bNumeric As Boolean
            ' Apostrophes in the initials are doubled so the value stays inside one SQL string
            ' literal.
            sAux = "SELECT ISNULL(MAX(IdSession),0) AS IdSession FROM Vars WHERE Usuario='" & Replace(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "'", "''") & "'"
            sessionid = CStr(SqlHelper.ExecuteScalar(sAux, ConnectionString))
            bNumeric = IsNumeric(sessionid)
            If bNumeric Then

                _sessionId = sessionid
            End If

        Catch _x As Exception
            MessageBox.Show("Error en initializeSession(): " & _x.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Elimina de la BD las variables de la sesión actual y las variables antiguas
    ''' </summary>
    Public Sub closeSession()
        If _sessionId Is Nothing Then
            Exit Sub
        End If

        If Not IsNumeric(_sessionId) Then
            Exit Sub
        End If

        Dim sSql As String

        ' AND binds tighter than OR. The current session's rows are deleted whatever their age;
        ' other sessions' rows go only when older than 10000 minutes, about 6.9 days (10000 /
        ' 1440).
        sSql = "Delete from VARS where IdSession='" & _sessionId & "' or DateDiff(minute,DateCreated,getdate())>10000 and IdSession<>'" & _sessionId & "'"

        Try
            SqlHelper.ExecuteNonQuery(sSql, ConnectionString)
        Catch ex As Exception
            MessageBox.Show("Error al eliminar variables de sessión: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Obtener el valor de una variable relacionada con la sesion actual
    ''' </summary>
    ''' <param name="varName">Nombre de la variable</param>
    ''' <param name="found">Indica si la variable fue encontrada o no</param>
    Public Function getVar(ByVal varName As String, ByRef found As Boolean) As String
        ' Reset first, so found is also False when the query throws.
        found = False
        Dim sSql As String
        ' " total " and "TOTAL" name the same variable. putVar applies the same Trim/ToUpper.
        sSql = "Select VarValue from VARS Where IdSession='" & _sessionId & "' and VarName='" & Replace(varName.Trim.ToUpper, "'", "''") & "'"
        Dim r As DataTable

        Try
            r = SqlHelper.ExecuteDatatable(sSql, ConnectionString)
            If r.Rows.Count > 0 Then
                found = True
                ' When several rows match, only the first row's value is returned.
                Return CStr(r.Rows(0)("VarValue"))
            Else
                found = False
                Return String.Empty
            End If
        Catch
            ' A failed query looks the same to the caller as a missing variable: empty text and
            ' found False.
            Return String.Empty
        End Try
    End Function



    ''' <summary>
    ''' Asignba el valor a una variable 
    ''' </summary>
    ''' <param name="varName">Nombre de la variable</param>
    ''' <param name="varValue">valor de la variable</param>
    Public Function putVar(ByVal varName As String, ByVal varValue As String) As Boolean
        Dim sSql As String
        Dim found As Boolean
        ' The existence check decides between UPDATE and INSERT, so an existing name is
        ' overwritten rather than added again.
        getVar(varName, found)

        If found Then
            ' The value is trimmed before storing, so leading and trailing spaces never
            ' round-trip.
            sSql = "UPDATE VARS SET VarValue='" & Replace(varValue.Trim, "'", "''") & "' where IdSession='" & _sessionId & "' and VarName='" & Replace(varName.Trim.ToUpper, "'", "''") & "'"
        Else
            sSql = "insert into VARS ( IdSession,VarName,VarValue ) VALUES ( '" & _sessionId & "','" & Replace(varName.Trim.ToUpper, "'", "''") & "','" & Replace(varValue.Trim, "'", "''") & "')"
        End If


        Try
            SqlHelper.ExecuteNonQuery(sSql, ConnectionString)
            Return True
        Catch _x As Exception
            MessageBox.Show("Error en la asignación de una variable de sesión: " & _x.Message)
            Return False

        End Try

    End Function
    Public Function getSessionId() As String
        If _sessionId Is Nothing Then
            Return String.Empty
        End If

        ' Callers get an empty string, not Nothing, when no session id was resolved.
        Return _sessionId.Trim
    End Function

End Class
End Namespace
