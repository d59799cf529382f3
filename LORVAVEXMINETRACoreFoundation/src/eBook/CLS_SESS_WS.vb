' Stores and reloads one saved configuration per report and per user in the VARS_CONS_WS table,
' through the book connection string held in the global config. Constructing with a report id
' loads the current user's row at once. Save then chooses Insert when Id is still 0 and Update
' otherwise. The filter chain and the SQL statement are split into three 4000-character columns on
' write and joined back on load. Every database method catches its own exceptions and shows them
' in a message box instead of passing them to the caller.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook

Public Class CLS_SESS_WS

#Region "Propiedades y atributos privados"

    ''' <summary>
    ''' Row key in VARS_CONS_WS. It stays 0 until a row is loaded or inserted, and Save uses that 0
    ''' to choose between Insert and Update.
    ''' </summary>
    Private _id As Integer
    ''' <summary>
    ''' Used together with the current user's initials to select the row in every query, so each
    ''' user keeps a separate configuration for the same report.
    ''' </summary>
    Private _wsReportId As Integer
    ''' <summary>
    ''' Insert and Update write nothing unless both this and _sqlStatement hold non-blank text.
    ''' </summary>
    Private _chain As String
    Private _sqlStatement As String
    Private _actualPrompts As String
    Private _filterSelection As String
    ''' <summary>
    ''' Starts as an empty string so it can be escaped and written even if the caller never sets it.
    ''' </summary>
    Private _aditionalInfo1 As String = String.Empty
    Private _aditionalInfo2 As String = String.Empty
    Private _aditionalInfo3 As String = String.Empty
    ''' <summary>
    ''' Identificador único del WebService
    ''' </summary>
    Public Property Id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    ''' <summary>
    ''' Referencia al registro del informe correspondiente al WS
    ''' </summary>
    Public Property WSReport_Id As Integer
        Get
            Return _wsReportId
        End Get
        Set(value As Integer)
            _wsReportId = value
        End Set
    End Property

    ''' <summary>
    ''' Encadenamiento de campos de control de wizard
    ''' </summary>
    Public Property Chain As String
        Get
            Return _chain
        End Get
        Set(value As String)
            _chain = value
        End Set
    End Property

    ''' <summary>
    ''' Sentencia Sql que genera la fuente de datos del informe
    ''' </summary>
    Public Property SqlStatement As String
        Get
            Return _sqlStatement
        End Get
        Set(value As String)
            _sqlStatement = value
        End Set
    End Property

    ''' <summary>
    ''' Actual valor de cada prompts asignado como parámetro de la fuente de datos
    ''' </summary>
    Public Property ActualPrompts As String
        Get
            Return _actualPrompts
        End Get
        Set(value As String)
            _actualPrompts = value
        End Set
    End Property

    ''' <summary>
    ''' Selección del usuario: Listado de los objetos seleccionados
    ''' </summary>
    Public Property FilterSelection As String
        Get
            Return _filterSelection
        End Get
        Set(value As String)
            _filterSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Primera información adicional
    ''' </summary>
    Public Property AditionalInfo1 As String
        Get
            Return _aditionalInfo1
        End Get
        Set(value As String)
            _aditionalInfo1 = value
        End Set
    End Property
    ''' <summary>
    ''' Segunda información adicional
    ''' </summary>
    Public Property AditionalInfo2 As String
        Get
            Return _aditionalInfo2
        End Get
        Set(value As String)
            _aditionalInfo2 = value
        End Set
    End Property

    ''' <summary>
    ''' Tercera información adicional
    ''' </summary>
    Public Property AditionalInfo3 As String
        Get
            Return _aditionalInfo3
        End Get
        Set(value As String)
            _aditionalInfo3 = value
        End Set
    End Property

#End Region

#Region "Metodos principales"

    ''' <summary>
    ''' Constructor por defecto
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Inicializa un objeto Web Service Session con el id de WebService que se desea carga
    ''' </summary>
    ''' <param name="WSReportId">Identificador del WebService</param>
    Public Sub New(ByVal WSReportId As Integer)
        _wsReportId = WSReportId
        ' Loading happens immediately. If no row matches, the fields keep their defaults and _id
        ' stays 0, so a later Save inserts a new row.
        loadSessionWSConfig()
    End Sub

    ''' <summary>
    ''' Carga los datos de un WebService que ha sido previamente salvado en la BD
    ''' </summary>
    Public Sub loadSessionWSConfig()
        Try
            Dim sSql As String
            ' The report id is placed inside quotes as text. Single quotes in the user's initials
            ' are doubled so they cannot end the literal.
            sSql = "Select * From VARS_CONS_WS Where WSReport_Id='" & _wsReportId & "' and Usuario = '" & Replace(Global.LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "'", "''") & "'"
            Dim r As DataTable

            r = SqlHelper.ExecuteDatatable(sSql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK)
            ' Only the first row is read. With no rows, or a Nothing table, the object is left
            ' unchanged.
            If Not r Is Nothing AndAlso r.Rows.Count > 0 Then
                Me._id = CInt(r.Rows(0)("Id"))
                ' The pieces are joined in order 1, 2, 3 and only the joined text is trimmed, so
                ' spaces at a 4000-character boundary are kept. For example, 9000 characters are
                ' stored as 4000 + 4000 + 1000 and read back as one string.
                Me._chain = (r.Rows(0)("SQLFilter1").ToString & r.Rows(0)("SQLFilter2").ToString & r.Rows(0)("SQLFilter3").ToString).Trim
                Me._sqlStatement = (r.Rows(0)("SQLStmt1").ToString & r.Rows(0)("SQLStmt2").ToString & r.Rows(0)("SQLStmt3").ToString).Trim
                ' These fields are single columns, so they are not split or joined like the chain
                ' and the statement.
                Me._actualPrompts = r.Rows(0)("ActualPrompts").ToString.Trim
                Me._filterSelection = r.Rows(0)("FilterSelection").ToString.Trim
                Me._aditionalInfo1 = r.Rows(0)("AditionalInfo1").ToString.Trim
                Me._aditionalInfo2 = r.Rows(0)("AditionalInfo2").ToString.Trim
                Me._aditionalInfo3 = r.Rows(0)("AditionalInfo3").ToString.Trim
            End If
        Catch ex As Exception
            ' The error is shown and not rethrown, so the caller may get an object whose fields
            ' are only partly loaded.
            MessageBox.Show("Error en " & ex.TargetSite.Name & ": " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Salva los datos del Web Service
    ''' </summary>
    Public Function Save() As Integer
        Try
            Dim id As Integer
            ' On success the new identity is stored in _id, so the next Save on this object
            ' updates the row instead of inserting a second one.
            If Me._id = 0 Then
                id = Me.Insert()
                ' When Insert returns 0, no Return is reached and the function yields the Integer
                ' default, 0. Insert returns 0 for a blank chain or statement, or after an error.
                If id > 0 Then
                    Me._id = id
                    Return id
                End If
            Else
                ' Update ends its batch with SELECT 0, so this path returns 0 when it succeeds.
                Return Me.Update()
            End If
        Catch ex As Exception
            MessageBox.Show("Error en " & ex.TargetSite.Name & ": " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Inserta los datos en la BD - END POINT
    ''' </summary>
    Private Function Insert() As Integer
        Dim sSql As String, ret As Integer
        Dim sFilter1 As String = String.Empty, sFilter2 As String = String.Empty, sFilter3 As String = String.Empty
        Dim sSqlStmt1 As String = String.Empty, sSqlStmt2 As String = String.Empty, sSqlStmt3 As String = String.Empty

        Try

            ' Both texts must be non-blank. Otherwise sSql is never built and ret stays 0.
            If Me._chain.Trim <> String.Empty AndAlso Me._sqlStatement.Trim <> String.Empty Then
                ' Mid is 1-based and returns an empty string when the start is past the end. A
                ' 5000-character chain therefore becomes 4000, then 1000, then "". Characters
                ' after position 12000 are not stored.
                sFilter1 = Mid(Me._chain, 1, 4000)
                sFilter2 = Mid(Me._chain, 4001, 4000)
                sFilter3 = Mid(Me._chain, 8001, 4000)

                ' Reads through the property, which returns the same _sqlStatement field.
                sSqlStmt1 = Mid(SqlStatement, 1, 4000)
                sSqlStmt2 = Mid(SqlStatement, 4001, 4000)
                sSqlStmt3 = Mid(SqlStatement, 8001, 4000)

                ' The INSERT and SELECT SCOPE_IDENTITY() run as one batch, so the scalar result is
                ' the identity value created by this insert.
                sSql = "INSERT INTO VARS_CONS_WS (WSReport_Id, Usuario, SQLFilter1, SQLFilter2, SQLFilter3, SQLStmt1, SQLStmt2, SQLStmt3, " _
                & "ActualPrompts, FilterSelection, AditionalInfo1, AditionalInfo2, AditionalInfo3)" _
                & " VALUES ('" & _wsReportId & "', '" & Replace(Global.LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "'", "''") & "', '" & sqlEscape(sFilter1) & "', '" & sqlEscape(sFilter2) & "', '" & sqlEscape(sFilter3) _
                & "', '" & sqlEscape(sSqlStmt1) & "', '" & sqlEscape(sSqlStmt2) & "', '" & sqlEscape(sSqlStmt3) & "', '" & sqlEscape(Me._actualPrompts) & "', '" & sqlEscape(Me._filterSelection) _
                & "', '" & sqlEscape(Me._aditionalInfo1) & "', '" & sqlEscape(Me._aditionalInfo2) & "', '" & sqlEscape(Me._aditionalInfo3) & "'); SELECT SCOPE_IDENTITY();"

                ' CInt converts the identity value to the Integer that Save stores in _id.
                ret = CInt(SqlHelper.ExecuteScalar(sSql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))
            End If
        Catch ex As Exception
            MessageBox.Show("Error en " & ex.TargetSite.Name & ": " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Actualiza los datos en la BD - END POINT
    ''' </summary>
    Private Function Update() As Integer
        Dim sSql As String, ret As Integer
        Dim sFilter1 As String = String.Empty, sFilter2 As String = String.Empty, sFilter3 As String = String.Empty
        Dim sSqlStmt1 As String = String.Empty, sSqlStmt2 As String = String.Empty, sSqlStmt3 As String = String.Empty
        Try
            ' Same guard as Insert: with a blank chain or statement nothing is updated and 0 is
            ' returned.
            If Me._chain.Trim <> String.Empty AndAlso Me._sqlStatement.Trim <> String.Empty Then
                sFilter1 = Mid(Me._chain, 1, 4000)
                sFilter2 = Mid(Me._chain, 4001, 4000)
                sFilter3 = Mid(Me._chain, 8001, 4000)

                sSqlStmt1 = Mid(SqlStatement, 1, 4000)
                sSqlStmt2 = Mid(SqlStatement, 4001, 4000)
                sSqlStmt3 = Mid(SqlStatement, 8001, 4000)

                ' The row is matched by report id and user initials, not by _id. Every column
                ' except the key pair is overwritten.
                sSql = "UPDATE VARS_CONS_WS SET SQLFilter1 = '" & sqlEscape(sFilter1) _
                & "', SQLFilter2 = '" & sqlEscape(sFilter2) _
                & "', SQLFilter3 = '" & sqlEscape(sFilter3) _
                & "', SQLStmt1 = '" & sqlEscape(sSqlStmt1) _
                & "', SQLStmt2 = '" & sqlEscape(sSqlStmt2) _
                & "', SQLStmt3 = '" & sqlEscape(sSqlStmt3) _
                & "', ActualPrompts = '" & sqlEscape(Me._actualPrompts) _
                & "', FilterSelection = '" & sqlEscape(Me._filterSelection) _
                & "', AditionalInfo1 = '" & sqlEscape(Me._aditionalInfo1) _
                & "', AditionalInfo2 = '" & sqlEscape(Me._aditionalInfo2) _
                & "', AditionalInfo3 = '" & sqlEscape(Me._aditionalInfo3) _
                & "' WHERE WSReport_Id ='" & _wsReportId & "' and Usuario = '" & Replace(Global.LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "'", "''") & "'; SELECT 0;"

                ' The trailing SELECT 0 makes the result 0 whether or not any row was updated.
                ret = CInt(SqlHelper.ExecuteScalar(sSql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))

            End If
        Catch ex As Exception
            MessageBox.Show("Error en " & ex.TargetSite.Name & ": " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Busca un webService por el id de su informe
    ''' </summary>
    ''' <param name="WSReportId">Identificador del informe</param>
    Public Shared Function Find(ByVal WSReportId As Integer) As CLS_SESS_WS
        Try
            Dim sSql As String, id As Integer

            ' Only checks whether a row exists for this report and user. The full load happens in
            ' the constructor below.
            sSql = "SELECT Id FROM VARS_CONS_WS WHERE WSReport_Id='" & WSReportId & "' and Usuario = '" & Replace(Global.LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "'", "''") & "'"

            id = CInt(SqlHelper.ExecuteScalar(sSql, Global.LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))

            If id > 0 Then
                ' Builds a new object, which runs a second query through loadSessionWSConfig to
                ' fill every field.
                Return New CLS_SESS_WS(WSReportId)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en " & ex.TargetSite.Name & ": " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Reached when the id is not positive or an exception was shown, so callers must handle a
        ' Nothing result.
        Return Nothing
    End Function
#End Region

End Class

End Namespace
