' Loads, creates and updates a template record kept in the TEMPLATECONF table, and deletes its
' pages. It also offers shared queries that read template configuration, help text and the
' document list from the database named by CONFIG.CONN_STRING_BOOK. An instance is filled field by
' field or by the key constructor, which runs loadTemplate. Save then inserts when the key is 0
' and updates otherwise, and afterwards stamps the resulting key on each non-null page before
' saving it. The query methods open their own connection or go through SqlHelper, show failures in
' a message box and return Nothing, 0, False or an empty string instead of throwing.
' getControlCollection joins the fixed header controls from getEncFixedFields with one control per
' configuration row read by getTemplateFieldsInfo.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Namespace eBook
''' <summary>
''' Holds one TEMPLATECONF row in memory, with defaults for every field so an object never loaded
''' from the database can still be inserted.
''' </summary>
Public Class CLS_PLANTILLA


    ''' <summary>
    ''' Database key of the template. A value of 0 means not yet stored, which makes Save call
    ''' insert; the new identity is then written back here.
    ''' </summary>
    Private _CVE_DOC As Integer = 0
    Private _TIPO_DOC As Integer = 0
    Private _DESC_DOC As String = String.Empty
    ''' <summary>
    ''' Taken from gUsuario.Login when the object is built, so a new template records the current
    ''' login. loadTemplate replaces it with the stored value.
    ''' </summary>
    Private _ULT_PASW As String = gUsuario.Login
    ''' <summary>
    ''' This default of 256 is kept whenever the loaded fldAnchoPanel column is DBNull or no row is
    ''' found. Both insert and Update write it.
    ''' </summary>
    Private _ALTO_PNLENC As Integer = 256
    Private _PLANTILLAPADRE As Integer = 0
    Private _CVE_BLOQ As Integer = 0
    ''' <summary>
    ''' Status character. insert writes it inside quotes, and loadTemplate keeps only the first
    ''' character of the stored text.
    ''' </summary>
    Private _ESTATUS As Char = "A"c
    ''' <summary>
    ''' Stays Nothing until the property getter loads it or a caller assigns it. Save reads this
    ''' field directly, so pages are saved only after one of those has happened.
    ''' </summary>
    Private _TEMPLATEPAGESCOLLECTION As CLS_TEMPLATEENCPAGES()

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The key must be set before loadTemplate because the load query filters on it. A missing row
    ''' leaves the defaults in place and shows a message.
    ''' </summary>
    Public Sub New(ByVal CVE_DOC As Integer)
        _CVE_DOC = CVE_DOC
        loadTemplate()
    End Sub

    ''' <summary>
    ''' Setting the key does not reload the other fields. It only decides whether Save inserts or
    ''' updates, and which key the pages receive.
    ''' </summary>
    Public Property CVE_DOC() As Integer
        Get
            Return _CVE_DOC
        End Get
        Set(ByVal value As Integer)
            _CVE_DOC = value
        End Set
    End Property

    Public Property TIPO_DOC() As Integer
        Get
            Return _TIPO_DOC
        End Get
        Set(ByVal value As Integer)
            _TIPO_DOC = value
        End Set
    End Property

    Public Property DESC_DOC() As String
        Get
            Return _DESC_DOC
        End Get
        Set(ByVal value As String)
            _DESC_DOC = value
        End Set
    End Property

    Public Property ULT_PASW() As String
        Get
            Return _ULT_PASW
        End Get
        Set(ByVal value As String)
            _ULT_PASW = value
        End Set
    End Property

    Public Property ALTO_PNLENC() As Integer
        Get
            Return _ALTO_PNLENC
        End Get
        Set(ByVal value As Integer)
            _ALTO_PNLENC = value
        End Set
    End Property

    Public Property PLANTILLAPADRE() As Integer
        Get
            Return _PLANTILLAPADRE
        End Get
        Set(ByVal value As Integer)
            _PLANTILLAPADRE = value
        End Set
    End Property

    Public Property CVE_BLOQ() As Integer
        Get
            Return _CVE_BLOQ
        End Get
        Set(ByVal value As Integer)
            _CVE_BLOQ = value
        End Set
    End Property

    Public Property ESTATUS() As Char
        Get
            Return _ESTATUS
        End Get
        Set(ByVal value As Char)
            _ESTATUS = value
        End Set
    End Property

    Public Property TEMPLATEPAGESCOLLECTION() As CLS_TEMPLATEENCPAGES()
        Get
            ' Lazy load: the first read fetches pages for the current key and caches any
            ' non-Nothing result. A read while the key is still 0 caches what getPageCollection
            ' returns for 0, and later reads keep that array even after Save assigns a real key.
            If _TEMPLATEPAGESCOLLECTION Is Nothing Then _TEMPLATEPAGESCOLLECTION = CLS_TEMPLATEENCPAGES.getPageCollection(_CVE_DOC)
            Return _TEMPLATEPAGESCOLLECTION
        End Get
        Set(ByVal value As CLS_TEMPLATEENCPAGES())
            _TEMPLATEPAGESCOLLECTION = value
        End Set
    End Property

    ''' <summary>
    ''' _CommonTemplate is written only by insert. loadTemplate does not read it and Update does not
    ''' write it, so a loaded object carries 0 here unless a caller sets it.
    ''' </summary>
    Private _CommonTemplate As Integer = 0
    Public Property CommonTemplate() As Integer
        Get
            Return _CommonTemplate
        End Get
        Set(ByVal value As Integer)
            _CommonTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Copies the first row returned by getTemplateConf into the fields. Numeric columns are copied
    ''' only when not DBNull, so their defaults survive. Text columns go through ToString, which
    ''' turns DBNull into an empty string, and then Trim.
    ''' </summary>
    Private Sub loadTemplate()
        Try
            Dim dt As DataTable = getTemplateConf(_CVE_DOC)
            ' getTemplateConf returns Nothing after a query error, having already shown its own
            ' message. So both Nothing and an empty table fall into the No data branch.
            Dim boolValor1 As Boolean = Not dt Is Nothing AndAlso dt.Rows.Count > 0
            If boolValor1 Then
                Dim boolValor2 As Boolean = Not IsDBNull(dt.Rows(0)(TemplateConfTable.fldTipoDoc))
                If boolValor2 Then
                    _TIPO_DOC = dt.Rows(0)(TemplateConfTable.fldTipoDoc)
                End If
                _DESC_DOC = dt.Rows(0)(TemplateConfTable.fldDescDoc).ToString.Trim
                _ULT_PASW = dt.Rows(0)(TemplateConfTable.fldLastUser).ToString.Trim
                If Not IsDBNull(dt.Rows(0)(TemplateConfTable.fldAnchoPanel)) Then
                    _ALTO_PNLENC = dt.Rows(0)(TemplateConfTable.fldAnchoPanel)
                End If
                If Not IsDBNull(dt.Rows(0)(TemplateConfTable.fldPlantillaPadre)) Then
                    _PLANTILLAPADRE = dt.Rows(0)(TemplateConfTable.fldPlantillaPadre)
                End If
                If Not IsDBNull(dt.Rows(0)(TemplateConfTable.fldCodeTerminos)) Then
                    _CVE_BLOQ = dt.Rows(0)(TemplateConfTable.fldCodeTerminos)
                End If
                ' CChar keeps only the first character of the trimmed text; for example, stored
                ' text AB becomes the character A.
                _ESTATUS = CChar(dt.Rows(0)(TemplateConfTable.fldStatus).ToString.Trim)
            Else
                MessageBox.Show("No data found", "Info", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ' An exception part way through leaves the fields read so far in place and the rest at
            ' their defaults.
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new key after an insert and the affected row count after an update. It returns 0
    ''' when insert fails or when an exception reaches the catch here, since the catch has no
    ''' Return.
    ''' </summary>
    Public Function Save() As Integer
        Dim intSave As Integer
        Try
            ' insert returns 0 on every failure path. In that case the key stays 0 and the page
            ' loop below is skipped.
            If _CVE_DOC = 0 Then
                intSave = insert()
                Me._CVE_DOC = intSave
            Else
                intSave = Update()
            End If

            ' Both guards matter. A failed insert leaves the key at 0. Update gives 0 both when no
            ' row matched and after its own caught exception, and either result still passes
            ' intSave >= 0, so pages are saved for an existing key in those cases.
            If intSave >= 0 AndAlso _CVE_DOC <> 0 Then
                If Not Me._TEMPLATEPAGESCOLLECTION Is Nothing Then
                    If Me._TEMPLATEPAGESCOLLECTION.Length > 0 Then
                        For Each objPage As CLS_TEMPLATEENCPAGES In Me._TEMPLATEPAGESCOLLECTION
                            If Not objPage Is Nothing Then
                                ' Stamping the key first lets pages created before the template
                                ' existed point at the freshly inserted identity.
                                objPage.TEMPLATEID = _CVE_DOC
                                objPage.save()
                            End If
                        Next
                    End If
                End If
            End If

            Return intSave
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Builds one INSERT with positional VALUES. The order is type, description, last user, panel
    ''' height, parent, block key, status, common template, and it must match the insertable columns
    ''' of TEMPLATECONF. The batched SELECT returns SCOPE_IDENTITY, the identity made by this insert
    ''' in the same scope, as column RESULT.
    ''' </summary>
    Function insert() As Integer

        Try
            Dim intResults As Integer
            Dim strSqlText As String
            Dim dt As DataTable
            Dim boolValor1 As Boolean
            Dim boolValor2 As Boolean

            ' Refuses to run when CONFIG is Nothing or its connection string is blank, and also
            ' when the description is blank. Each refusal shows a message and returns 0.
            boolValor1 = Not CONFIG Is Nothing AndAlso CONFIG.CONN_STRING_BOOK.Trim <> String.Empty
            If boolValor1 Then
                boolValor2 = _DESC_DOC.Trim <> String.Empty
                If boolValor2 Then
                    ' The description is cut to its first 20 characters before single quotes are
                    ' doubled. A 25-character name stores only characters 1 to 20, and O'Brien is
                    ' sent as O''Brien.
                    strSqlText = "INSERT INTO TEMPLATECONF VALUES (" & _TIPO_DOC & "," &
                        "'" & Replace(Mid(_DESC_DOC, 1, 20), "'", "''") & "','" & Replace(_ULT_PASW, "'", "''") & "'," &
                        _ALTO_PNLENC & "," & _PLANTILLAPADRE & "," & _CVE_BLOQ & ",'" & _ESTATUS & "'," & _CommonTemplate & ")" &
                        "; SELECT CAST(SCOPE_IDENTITY() AS int) AS RESULT"

                    dt = SqlHelper.ExecuteDatatable(strSqlText, CONFIG.CONN_STRING_BOOK)
                    If Not dt Is Nothing Then
                        ' The result is accepted only when a row exists and RESULT is non-null,
                        ' numeric and positive. Otherwise intResults keeps its default of 0, which
                        ' Save treats as not inserted.
                        Dim boolResults As Boolean = dt.Rows.Count > 0 AndAlso
                            Not IsDBNull(dt.Rows(0)("RESULT")) AndAlso
                            IsNumeric(dt.Rows(0)("RESULT")) AndAlso
                            CInt(dt.Rows(0)("RESULT")) > 0
                        If boolResults Then
                            intResults = dt.Rows(0)("RESULT")
                        End If
                    End If
                Else
                    MessageBox.Show("Campo ID_DOC no ha sido inicializado ", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return intResults
                End If
            Else
                MessageBox.Show("Cadena de conexion no inicializada", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return intResults
            End If
            Return intResults
        Catch ex As Exception

            ' The catch has no Return, so the function gives the Integer default of 0.
            MessageBox.Show("Existe un error en la ejecución de la aplicación.(Error al insertar CLS_PLANTILLA.Insert()." & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes only DESC_DOC and ALTO_PNLENC for the current key. Changes on the object to type,
    ''' parent, block key, status or common template are not stored by this call. The description is
    ''' not cut to 20 characters here, as it is in insert.
    ''' </summary>
    Function Update() As Integer

        Dim Results As Integer
        Dim strSqlText As String
        Try

            strSqlText = "UPDATE TEMPLATECONF SET DESC_DOC = '" & Replace(_DESC_DOC, "'", "''") & "',ALTO_PNLENC =" & _ALTO_PNLENC &
                " WHERE clave_doc = " & _CVE_DOC & ""

            ' The row count from ExecuteNonQuery becomes Save's result: 1 when the key matched, 0
            ' when no row has that key.
            Results = SqlHelper.ExecuteNonQuery(strSqlText, CONFIG.CONN_STRING_BOOK)

            Return Results

        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Removes the import configuration through CLS_CONFIGIMPORTEXCEL.deleteConfig, then each
    ''' TEMPLATEENCPAGES row whose TEMPLATEID or CVE_DOC equals the key. This method does not delete
    ''' the TEMPLATECONF row. It returns the number of page rows removed, or 0 when the key is not
    ''' positive or an exception occurs.
    ''' </summary>
    Public Function deletelog() As Integer
        Try
            If _CVE_DOC > 0 Then
                ' The import configuration goes first; if that call throws, the page rows are left
                ' in place.
                CLS_CONFIGIMPORTEXCEL.deleteConfig(_CVE_DOC)
                Dim strSqlText As String = "DELETE FROM TEMPLATEENCPAGES WHERE TEMPLATEID =" & _CVE_DOC & " or " &
                    "CVE_DOC = '" & _CVE_DOC & "'"
                Dim results As Integer = SqlHelper.ExecuteNonQuery(strSqlText, CONFIG.CONN_STRING_BOOK)

                Return results
            Else
                MessageBox.Show("No Template is Selected to delete", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Returns every column of the TEMPLATECONF rows whose form id column equals CVE_DOC. The table
    ''' is empty when none match, and Nothing is returned after an error; loadTemplate uses only the
    ''' first row.
    ''' </summary>
    Public Shared Function getTemplateConf(ByVal CVE_DOC As Integer) As DataTable
        Dim cmdi As SqlCommand
        Dim strSqlText As String
        Dim dt As New DataTable
        Dim dt_result As DataTable = Nothing
        Dim cnninfo As SqlConnection = Nothing

        Try
            strSqlText = "SELECT * from " & TemplateConfTable.tblName & " WHERE " & TemplateConfTable.fldFormID & "=" & CVE_DOC

            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.CommandText = strSqlText
            Dim da As New SqlDataAdapter(cmdi)
            da.Fill(dt)
            dt_result = dt
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally closes the connection on both paths. cnninfo is tested because the
            ' SqlConnection constructor or Open may have failed before it was usable.
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return dt_result
    End Function

    ''' <summary>
    ''' Fills one DataSet with three tables named by the tblName constants of TemplateConfTable,
    ''' TemplateConfDataTable and TemplateConfVistaTable, in that order. All three fills share one
    ''' open connection and one command whose text is swapped between them.
    ''' </summary>
    Public Shared Function getTemplateFieldsInfo(ByVal CVE_DOC As Integer) As DataSet
        Dim cmdi As SqlCommand
        Dim strSqlText As String
        Dim dts As New DataSet
        Dim dt_result As DataSet = Nothing
        Dim cnninfo As SqlConnection = Nothing

        Try
            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text

            strSqlText = "SELECT * from " & TemplateConfTable.tblName & " WHERE " & TemplateConfTable.fldFormID & "=" & CVE_DOC
            cmdi.CommandText = strSqlText
            Dim da As New SqlDataAdapter(cmdi)
            ' Naming each filled table lets callers find it by name; getControlCollection compares
            ' these names to decide how to build controls.
            da.Fill(dts, TemplateConfTable.tblName)

            strSqlText = "SELECT * from " & TemplateConfDataTable.tblName & " WHERE " & TemplateConfDataTable.fldFormID & "=" & CVE_DOC
            cmdi.CommandText = strSqlText
            da = New SqlDataAdapter(cmdi)
            da.Fill(dts, TemplateConfDataTable.tblName)

            strSqlText = "SELECT * from " & TemplateConfVistaTable.tblName & " WHERE " & TemplateConfVistaTable.fldFormID & "=" & CVE_DOC
            cmdi.CommandText = strSqlText
            da = New SqlDataAdapter(cmdi)
            da.Fill(dts, TemplateConfVistaTable.tblName)
            dt_result = dts
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return dt_result
    End Function

    Public Shared Function getTemplateFieldsInfo(ByVal CVE_DOC As Integer, ByVal tipo_sec As String) As DataSet
        Dim cmdi As SqlCommand
        Dim strSqlText As String
        Dim ds As New DataSet
        Dim dt_result As DataSet = Nothing
        Dim cnninfo As SqlConnection = Nothing

        Try
            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.Parameters.AddWithValue("@tipo_sec", If(tipo_sec, String.Empty))

            strSqlText = "SELECT * from " & TemplateConfTable.tblName & " WHERE " & TemplateConfTable.fldFormID & "=" & CVE_DOC & " AND " & TemplateConfTable.fldStatus & "=@tipo_sec"
            cmdi.CommandText = strSqlText
            Dim da As New SqlDataAdapter(cmdi)
            da.Fill(ds, TemplateConfTable.tblName)

            strSqlText = "SELECT * from " & TemplateConfDataTable.tblName & " WHERE " & TemplateConfDataTable.fldFormID & "=" & CVE_DOC & " AND " & TemplateConfDataTable.fldStatus & "=@tipo_sec"
            cmdi.CommandText = strSqlText
            da = New SqlDataAdapter(cmdi)
            da.Fill(ds, TemplateConfDataTable.tblName)

            strSqlText = "SELECT * from " & TemplateConfVistaTable.tblName & " WHERE " & TemplateConfVistaTable.fldFormID & "=" & CVE_DOC & " AND " & TemplateConfVistaTable.fldStatus & "=@tipo_sec"
            cmdi.CommandText = strSqlText
            da = New SqlDataAdapter(cmdi)
            da.Fill(ds, TemplateConfVistaTable.tblName)
            dt_result = ds
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return dt_result
    End Function

    ''' <summary>
    ''' The LEFT JOIN keeps every ENCABEZADO document even without a TEMPLATECONF row;
    ''' COMMON_TEMPLATE is then DBNull. A document with two matching TEMPLATECONF rows appears
    ''' twice.
    ''' </summary>
    Public Shared Function GetAllPlantillas() As DataTable
        Dim cmdi As SqlCommand
        Dim strSqlText As String
        Dim dt As New DataTable
        Dim dt_result As DataTable = Nothing
        Dim cnninfo As SqlConnection = Nothing

        Try
            strSqlText = "SELECT DOC.CVE_DOC,DOC.DESC_DOC,DOC.TIPO_DOC, CFG.COMMON_TEMPLATE FROM ENCABEZADO AS DOC" &
                " LEFT JOIN TEMPLATECONF AS CFG ON DOC.CVE_DOC = CFG.CLAVE_DOC"
            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.CommandText = strSqlText
            Dim da As New SqlDataAdapter(cmdi)
            da.Fill(dt)
            dt_result = dt
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return dt_result
    End Function

    ''' <summary>
    ''' Returns only the DESC_DOC column of every ENCABEZADO row, with no filter.
    ''' </summary>
    Public Shared Function GetAllDescPlantillas() As DataTable
        Dim cmdi As SqlCommand
        Dim strSqlText As String
        Dim dt As New DataTable
        Dim dt_result As DataTable = Nothing
        Dim cnninfo As SqlConnection = Nothing

        Try
            strSqlText = "SELECT DESC_DOC FROM ENCABEZADO"
            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.CommandText = strSqlText
            Dim da As New SqlDataAdapter(cmdi)
            da.Fill(dt)
            dt_result = dt
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return dt_result
    End Function

    ''' <summary>
    ''' Looks up the help text for one field of a template and also reports, through ByRef tabId,
    ''' the TABID stored with it. Returns the trimmed help text, or an empty string when no row
    ''' matches or an error occurs.
    ''' </summary>
    Public Shared Function getHelpConf(ByVal templateCode As Integer, ByVal fieldName As String, ByRef tabId As Integer) As String
        Dim strSqlText As String = "select C.TEXTO_AYUDA, C.TABID from " & HELPFIELDTABLE.tblName & " AS C " &
            "WHERE C." & HELPFIELDTABLE.fldTemplateID & " =" & templateCode & " AND C." & HELPFIELDTABLE.fldFieldName &
            "=@fieldName"
        Dim dt As New DataTable
        Dim strResults As String
        Dim cnninfo As SqlConnection = Nothing

        Try
            ' Reset before anything can fail, so the caller sees 0 whenever no row is found or an
            ' exception is caught.
            tabId = 0
            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            Dim cmdi As New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.CommandText = strSqlText
            cmdi.Parameters.AddWithValue("@fieldName", If(fieldName, String.Empty))
            Dim da As New SqlDataAdapter(cmdi)
            da.Fill(dt)

            If dt.Rows.Count > 0 Then

                Dim dr As DataRow = dt.Rows(0)
                ' A DBNull TABID cannot be converted to Integer. That throws into the catch, which
                ' shows a message and returns an empty string with tabId still 0.
                tabId = dr(HELPFIELDTABLE.fldTabId)
                strResults = dr(HELPFIELDTABLE.fldHelpText).ToString.Trim
            Else
                strResults = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            strResults = String.Empty
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try
        Return strResults
    End Function

    ''' <summary>
    ''' Sets the TABID of the help row that matches the template and field name. The UPDATE runs
    ''' through SqlDataAdapter.Fill, which executes the command even though no rows come back. True
    ''' means only that no exception occurred; it is also returned when no row matched.
    ''' </summary>
    Public Shared Function SaveHelpConf(ByVal templateCode As Integer, ByVal fieldName As String, ByVal tabId As Integer) As Boolean

        Dim strSqlText As String = "Update " & HELPFIELDTABLE.tblName & " Set " & HELPFIELDTABLE.fldTabId & "=" & tabId &
            " WHERE " & HELPFIELDTABLE.fldTemplateID & "=" & templateCode & " AND " & HELPFIELDTABLE.fldFieldName &
            "=@fieldName"
        Dim dt As New DataTable
        Dim cnn As SqlConnection = Nothing

        Try
            cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnn.Open()
            Dim cmd As New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.Text
            cmd.CommandText = strSqlText
            cmd.Parameters.AddWithValue("@fieldName", If(fieldName, String.Empty))
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            Return True
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If Not cnn Is Nothing Then cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Two-step check. The TABHELPTABLE row for tabId names a table and a field, and the method
    ''' then asks whether any row of that table has that field equal to value. For example, a row
    ''' naming table T and field F, with value X, gives True when T holds at least one row where F =
    ''' X.
    ''' </summary>
    Public Shared Function isInHelpTable(ByVal value As String, ByVal tabId As Integer) As Boolean
        Dim strSqlText As String = "SELECT * FROM " & TABHELPTABLE.tblName & " WHERE " & TABHELPTABLE.fldId & "=" & tabId
        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter
        Dim dt As New DataTable
        Dim dr As DataRow
        Dim tablename, fieldname As String
        Dim cnn As SqlConnection = Nothing

        Try
            cnn = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnn.Open()
            cmd = New SqlCommand
            cmd.Connection = cnn
            cmd.CommandType = CommandType.Text
            cmd.CommandText = strSqlText
            da = New SqlDataAdapter(cmd)
            da.Fill(dt)

            ' When no row exists for tabId, the If is skipped and the function ends without a
            ' Return, giving the Boolean default False.
            If dt.Rows.Count > 0 Then
                dr = dt.Rows(0)
                tablename = dr(TABHELPTABLE.fldTablename).ToString.Trim
                fieldname = dr(TABHELPTABLE.fldFieldname).ToString.Trim
                ' A blank table name or field name gives False without running the second query.
                If (tablename.Length = 0) Or (fieldname.Length = 0) Then
                    Return False
                Else
                    strSqlText = "SELECT * FROM " & tablename & " WHERE " & fieldname & "=@value"
                    Dim dt2 As New DataTable
                    ' The second command reuses the connection opened above, which stays open
                    ' until Finally.
                    cmd = New SqlCommand
                    cmd.Connection = cnn
                    cmd.CommandType = CommandType.Text
                    cmd.CommandText = strSqlText
                    cmd.Parameters.AddWithValue("@value", If(value, String.Empty))
                    da = New SqlDataAdapter(cmd)
                    da.Fill(dt2)
                    If dt2.Rows.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If Not cnn Is Nothing Then cnn.Close()
        End Try

    End Function


    ''' <summary>
    ''' Returns the same rows as the third query of getTemplateFieldsInfo, as a table on its own.
    ''' Returns Nothing after an error.
    ''' </summary>
    Public Shared Function getAllVistasfromTemplate(ByVal TemplateID As Integer) As DataTable
        Dim dt As New DataTable
        Dim dt_res As DataTable = Nothing
        Dim cmdi As SqlCommand
        Dim da As SqlDataAdapter
        Dim strSqlText As String = String.Empty
        Dim cnninfo As SqlConnection = Nothing

        Try
            strSqlText = "SELECT * FROM " & TemplateConfVistaTable.tblName & " WHERE " & TemplateConfVistaTable.fldFormID & "=" & TemplateID

            cnninfo = New SqlConnection(CONFIG.CONN_STRING_BOOK)
            cnninfo.Open()
            cmdi = New SqlCommand
            cmdi.Connection = cnninfo
            cmdi.CommandType = CommandType.Text
            cmdi.CommandText = strSqlText
            da = New SqlDataAdapter(cmdi)
            da.Fill(dt)
            dt_res = dt
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not cnninfo Is Nothing Then cnninfo.Close()
        End Try

        Return dt_res
    End Function

    ''' <summary>
    ''' Builds the fixed header controls. Control_Fijos(8) declares an upper bound of 8, so there
    ''' are nine controls, indices 0 to 8. Each gets a description, name and field type from the
    ''' STR_ constants, chosen by its index.
    ''' </summary>
    Public Shared Function getEncFixedFields() As CLS_ControlBase()
        Dim Control_Fijos(8) As CLS_ControlBase
        Dim cls_ctl As CLS_ControlBase
        Dim control_list() As CLS_ControlBase = Nothing

        Try

            ' The loop bound follows the array length. A new entry therefore needs both a larger
            ' bound and a new Case; an index without a Case stays a blank control.
            For i As Integer = 0 To Control_Fijos.Length - 1
                Control_Fijos(i) = New CLS_ControlBase
                cls_ctl = Control_Fijos(i)

                Select Case i
                    Case 0
                        cls_ctl.Descripcion = STR_TEM_TIPDOC
                        cls_ctl.Nombre = STR_TEM_TIPDOC_Nombre
                        cls_ctl.TipoCampo = STR_GRDOBJ
                    Case 1
                        cls_ctl.Descripcion = STR_TEM_AREA
                        cls_ctl.Nombre = STR_TEM_AREA_Nombre
                        cls_ctl.TipoCampo = STR_CMBOBJ
                    Case 2
                        cls_ctl.Descripcion = STR_TEM_ELABORO
                        cls_ctl.Nombre = STR_TEM_ELABORO_Nombre
                        cls_ctl.TipoCampo = STR_CMBOBJ
                    Case 3
                        cls_ctl.Descripcion = STR_TEM_REVISO
                        cls_ctl.Nombre = STR_TEM_REVISO_Nombre
                        cls_ctl.TipoCampo = STR_TXTOBJ
                    Case 4
                        cls_ctl.Descripcion = STR_TEM_AUTORIZO
                        cls_ctl.Nombre = STR_TEM_AUTORIZO_Nombre
                        cls_ctl.TipoCampo = STR_TXTOBJ
                    Case 5
                        cls_ctl.Descripcion = STR_TEM_TERMINOS
                        cls_ctl.Nombre = STR_TEM_TERMINOS_Nombre
                        cls_ctl.TipoCampo = STR_GRDOBJ
                    Case 6
                        cls_ctl.Descripcion = STR_TEM_SUBTIPDOC
                        cls_ctl.Nombre = STR_TEM_SUBTIPDOC_Nombre
                        cls_ctl.TipoCampo = STR_GRDOBJ
                    Case 7
                        cls_ctl.Descripcion = STR_TEM_NUMINT
                        cls_ctl.Nombre = STR_TEM_NUMINT_Nombre
                        cls_ctl.TipoCampo = STR_GRDOBJ
                    Case 8
                        cls_ctl.Descripcion = STR_TEM_ESTADO
                        cls_ctl.Nombre = STR_TEM_ESTADO_Nombre
                        cls_ctl.TipoCampo = STR_GRDOBJ

                End Select
                cls_ctl = Nothing
            Next

            control_list = Control_Fijos
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Nothing is returned only when an exception stopped the loop; otherwise all nine controls
        ' come back.
        Return control_list
    End Function

    ''' <summary>
    ''' Returns one control per configuration row of the template, preceded by the nine fixed header
    ''' controls when withFixedFields is True. Rows follow the DataSet's table order:
    ''' TemplateConfTable, then TemplateConfDataTable, then TemplateConfVistaTable. Returns Nothing
    ''' after an exception.
    ''' </summary>
    Public Shared Function getControlCollection(ByVal template_id As Integer, ByVal withFixedFields As Boolean) As CLS_ControlBase()
        ' pkctrl numbers only configuration rows and keeps counting across the three tables; the
        ' fixed controls do not advance it.
        Dim pkctrl As Integer = 0
        ' Starts as an empty array rather than Nothing, so ReDim Preserve and Length work when no
        ' fixed controls are requested.
        Dim control_list() As CLS_ControlBase = {}

        Try
            Dim dtConfPackage As New DataTable
            dtConfPackage.Columns.Add(TemplateConfTable.fldPKClaveDoc, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldFieldName, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsRequired, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldType, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldConfig, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldFieldFather, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldFilter, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldBNGTable, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldBNGFieldName, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsKey, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldSerieLogFolio, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldSerieLogNumCtl, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsHidden, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsRdOnly, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldLenght, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldWidth, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldPassword, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldPasswordTable, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldWebService, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldValidation, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsDuplicate, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsMultiple, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldLetter, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldFormula, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldCalcOrder, GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsFieldFullWord, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsCombo, GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldSource, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIsTable, GetType(String))
            dtConfPackage.Columns.Add(TemplateConfTable.fldDefultvalue, GetType(String))
            dtConfPackage.Columns.Add("FLD_RELATED_BNG_FIELD", GetType(String))
            dtConfPackage.Columns.Add("FLD_RELATED_BNG_TABLE", GetType(Boolean))
            dtConfPackage.Columns.Add("FLD_RELATED_TEMPLATEID", GetType(Integer))
            dtConfPackage.Columns.Add(TemplateConfTable.fldName, GetType(String))
            dtConfPackage.Columns.Add("FLD_HOUR", GetType(Boolean))
            dtConfPackage.Columns.Add(TemplateConfTable.fldIndex, GetType(Integer))

            ' Loads the three configuration tables through the filtered overload of
            ' getTemplateFieldsInfo. If that load fails it returns Nothing, and the For Each below
            ' then throws into the catch.
            Dim dsconf As DataSet = getTemplateFieldsInfo(template_id, TemplateConfTable.tblName)

            If withFixedFields = True Then
                control_list = getEncFixedFields()
            End If

            For Each dt2 As DataTable In dsconf.Tables
                ' Names are trimmed and upper-cased before comparison. A table is handled only
                ' when its tblName constant matches that form; any other table is skipped.
                Dim tablename As String = dt2.TableName.Trim.ToUpper
                Select Case tablename
                    Case TemplateConfTable.tblName
                        For Each dr As DataRow In dsconf.Tables(dt2.TableName).Rows
                            ' Grows the array by one. ReDim to upper bound Length turns length n
                            ' into n+1, and the new slot is index n. With nine fixed controls, the
                            ' first configuration row lands at index 9 with ID 0.
                            ReDim Preserve control_list(control_list.Length)
                            control_list(control_list.Length - 1) = New CLS_ControlBase
                            With control_list(control_list.Length - 1)
                                .ID = pkctrl
                                ' A field type of 1 gives a combo control; any other value or
                                ' DBNull gives a text control. IIf evaluates both of its branches,
                                ' so both column reads always run.
                                .TipoCampo = CStr(IIf((Not IsDBNull(dr(TemplateConfTable.fldType)) AndAlso CBool(dr(TemplateConfTable.fldType) = 1)), STR_CMBOBJ, STR_TXTOBJ))
                                .Descripcion = dr(TemplateConfTable.fldFieldName).ToString.Trim
                                .Obligatorio = dr(TemplateConfTable.fldIsRequired).ToString.Trim
                                .Configuracion = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldConfig)), dr(TemplateConfTable.fldConfig), 0))
                                .Campo_Padre = dr(TemplateConfTable.fldFieldFather).ToString.Trim
                                .Campo_Filtro = dr(TemplateConfTable.fldFilter).ToString.Trim
                                .Tabla_BNG = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldBNGTable)), dr(TemplateConfTable.fldBNGTable), 0))
                                .Nombre_Campo_BNG = dr(TemplateConfTable.fldBNGFieldName).ToString.Trim
                                .Es_Campo_Llave_BNG = dr(TemplateConfTable.fldIsKey).ToString.Trim
                                .ID_Plantilla = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldSerieLogFolio)), dr(TemplateConfTable.fldSerieLogFolio), 0))
                                .Oculto = dr(TemplateConfTable.fldIsHidden).ToString.Trim
                                .SoloLectura = dr(TemplateConfTable.fldIsRdOnly).ToString.Trim
                                ' Defaults when the column is DBNull: length 50, width 112, and a
                                ' tab index of four times pkctrl. For example, the third
                                ' configuration row (pkctrl 2) gets tab index 8.
                                .Longitud = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldLenght)), dr(TemplateConfTable.fldLenght), 50))
                                .Width = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldWidth)), dr(TemplateConfTable.fldWidth), 112))
                                .TabIndex = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldIndex)), dr(TemplateConfTable.fldIndex), pkctrl * 4))
                                .ID_Datos = CInt(IIf(Not IsDBNull(dr(TemplateConfTable.fldDataID)), dr(TemplateConfTable.fldDataID), 0))
                                .Duplicado = dr(TemplateConfTable.fldIsDuplicate).ToString.Trim
                                .Multiple = dr(TemplateConfTable.fldIsMultiple).ToString.Trim
                                .esCampoBase = dr(TemplateConfTable.fldIsBaseField).ToString.Trim
                                .Relacional = dr(TemplateConfTable.fldIsRelated).ToString.Trim
                                .Nombre = dr(TemplateConfTable.fldName).ToString.Trim
                                .Documentacion = dr(TemplateConfTable.fldComments).ToString.Trim
                                .ValidacionEspecial = dr(TemplateConfTable.fldSpecialValidation).ToString.Trim
                                .FuncionEspecial = dr(TemplateConfTable.fldSpecialFunction).ToString.Trim
                                .FuncionAutomatica = dr(TemplateConfTable.fldAtomicFunction).ToString.Trim
                                .DefValue = dr(TemplateConfTable.fldDefultvalue).ToString.Trim
                                ' A DBNull hour column gives False.
                                .HourType = CBool(IIf(Not IsDBNull(dr(TemplateConfTable.fldHour)), dr(TemplateConfTable.fldHour), 0))
                            End With
                            pkctrl = pkctrl + 1
                        Next
                    Case TemplateConfDataTable.tblName
                        For Each dr As DataRow In dsconf.Tables(dt2.TableName).Rows
                            ReDim Preserve control_list(control_list.Length)
                            control_list(control_list.Length - 1) = New CLS_ControlBase
                            With control_list(control_list.Length - 1)
                                .ID = pkctrl
                                ' Rows from the data table always become text controls.
                                .TipoCampo = STR_TXTOBJ
                                .Descripcion = dr(TemplateConfDataTable.fldFieldName).ToString.Trim
                                .Obligatorio = dr(TemplateConfDataTable.fldIsRequired).ToString.Trim
                                .Configuracion = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldConfig)), dr(TemplateConfDataTable.fldConfig), 0))
                                .Campo_Padre = dr(TemplateConfDataTable.fldFieldFather).ToString.Trim
                                .Campo_Filtro = dr(TemplateConfDataTable.fldFilter).ToString.Trim
                                .Tabla_BNG = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldBNGTable)), dr(TemplateConfDataTable.fldBNGTable), 0))
                                .Nombre_Campo_BNG = dr(TemplateConfDataTable.fldBNGFieldName).ToString.Trim
                                .Es_Campo_Llave_BNG = dr(TemplateConfDataTable.fldIsKey).ToString.Trim
                                .ID_Plantilla = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldSerieLogFolio)), dr(TemplateConfDataTable.fldSerieLogFolio), 0))
                                .Oculto = dr(TemplateConfDataTable.fldIsHidden).ToString.Trim
                                .SoloLectura = dr(TemplateConfDataTable.fldIsRdOnly).ToString.Trim
                                ' Longitud is fixed at 12 here; the row's own length column is not
                                ' read for data rows.
                                .Longitud = 12 'se hardcodea por el control
                                ' Same tab index fallback as above, pkctrl times four, counted
                                ' across tables. A data row after five configuration rows (pkctrl
                                ' 5) gets tab index 20.
                                .TabIndex = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldIndex)), dr(TemplateConfDataTable.fldIndex), pkctrl * 4))
                                .Password = dr(TemplateConfDataTable.fldPassword).ToString.Trim
                                .TablaPassword = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldPasswordTable)), dr(TemplateConfDataTable.fldPasswordTable), 0))
                                .ID_Datos = CInt(IIf(Not IsDBNull(dr(TemplateConfDataTable.fldDataID)), dr(TemplateConfDataTable.fldDataID), 0))
                                .WebService = dr(TemplateConfDataTable.fldWebService).ToString.Trim
                                .Duplicado = dr(TemplateConfDataTable.fldIsDuplicate).ToString.Trim
                                .esCampoBase = dr(TemplateConfDataTable.fldIsBaseField).ToString.Trim
                                .Relacional = dr(TemplateConfDataTable.fldIsRelated).ToString.Trim
                                .Nombre = dr(TemplateConfDataTable.fldName).ToString.Trim
                                .Documentacion = dr(TemplateConfDataTable.fldComments).ToString.Trim
                                .ValidacionEspecial = dr(TemplateConfDataTable.fldSpecialValidation).ToString.Trim
                                .FuncionEspecial = dr(TemplateConfDataTable.fldSpecialFunction).ToString.Trim
                                .FuncionAutomatica = dr(TemplateConfDataTable.fldAtomicFunction).ToString.Trim
                            End With
                            pkctrl = pkctrl + 1
                        Next
                    Case TemplateConfVistaTable.tblName
                        For Each dr As DataRow In dsconf.Tables(dt2.TableName).Rows
                            ReDim Preserve control_list(control_list.Length)
                            control_list(control_list.Length - 1) = New CLS_ControlBase
                            With control_list(control_list.Length - 1)
                                .ID = pkctrl
                                ' View rows always become grid controls. Unlike the other tables,
                                ' their tab index falls back to 0.
                                .TipoCampo = STR_GRDOBJ
                                .Descripcion = dr(TemplateConfVistaTable.fldFieldName).ToString.Trim
                                .Obligatorio = dr(TemplateConfVistaTable.fldIsRequired).ToString.Trim
                                .Configuracion = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldConfig)), dr(TemplateConfVistaTable.fldConfig), 0))
                                .Campo_Padre = dr(TemplateConfVistaTable.fldFieldFather).ToString.Trim
                                .Campo_Filtro = dr(TemplateConfVistaTable.fldFilter).ToString.Trim
                                .Tabla_BNG = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldBNGTable)), dr(TemplateConfVistaTable.fldBNGTable), 0))
                                .Nombre_Campo_BNG = dr(TemplateConfVistaTable.fldBNGFieldName).ToString.Trim
                                .Es_Campo_Llave_BNG = dr(TemplateConfVistaTable.fldIsKey).ToString.Trim
                                .ID_Plantilla = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldSerieLogFolio)), dr(TemplateConfVistaTable.fldSerieLogFolio), 0))
                                .Oculto = dr(TemplateConfVistaTable.fldIsHidden).ToString.Trim
                                .SoloLectura = dr(TemplateConfVistaTable.fldIsRdOnly).ToString.Trim
                                .TabIndex = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldIndex)), dr(TemplateConfVistaTable.fldIndex), 0))
                                .Validacion = dr(TemplateConfVistaTable.fldValidation).ToString.Trim
                                .ID_Datos = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldDataID)), dr(TemplateConfVistaTable.fldDataID), 0))
                                .Formula = dr(TemplateConfVistaTable.fldFormula).ToString.Trim
                                .OrdenCalculo = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldCalcOrder)), dr(TemplateConfVistaTable.fldCalcOrder), 0))
                                .Letra = dr(TemplateConfVistaTable.fldLetter).ToString.Trim
                                .esCampoBase = dr(TemplateConfVistaTable.fldIsBaseField).ToString.Trim
                                .Relacional = dr(TemplateConfVistaTable.fldIsRelated).ToString.Trim
                                .Nombre = dr(TemplateConfVistaTable.fldName).ToString.Trim
                                .Documentacion = dr(TemplateConfVistaTable.fldComments).ToString.Trim
                                .ValidacionEspecial = dr(TemplateConfVistaTable.fldSpecialValidation).ToString.Trim
                                .FuncionEspecial = dr(TemplateConfVistaTable.fldSpecialFunction).ToString.Trim
                                .FuncionAutomatica = dr(TemplateConfVistaTable.fldAtomicFunction).ToString.Trim
                                ' LinkaVista is read only for view rows and falls back to 0 when
                                ' DBNull.
                                .LinkaVista = CInt(IIf(Not IsDBNull(dr(TemplateConfVistaTable.fldLinkaVista)), dr(TemplateConfVistaTable.fldLinkaVista), 0))
                                .DefValue = dr(TemplateConfTable.fldDefultvalue).ToString.Trim
                            End With
                            pkctrl = pkctrl + 1
                        Next
                End Select
            Next
            Return control_list
        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Counts TEMPLATECONF rows with exactly this description and returns True only for a count of
    ''' exactly 1. No match, duplicates and an exception all give False.
    ''' </summary>
    Public Shared Function chkIfTemplateExists(ByVal TemplateName As String) As Boolean
        Dim Results As Integer
        Dim strSqlText As String
        Try
            ' Compares the full name, while insert stores only the first 20 characters. An
            ' inserted 25-character name therefore does not match its stored row here.
            strSqlText = "SELECT COUNT(DESC_DOC) as number FROM TEMPLATECONF " &
                "WHERE DESC_DOC = '" & Replace(TemplateName, "'", "''") & "' "

            Results = CInt(SqlHelper.ExecuteScalar(strSqlText, CONFIG.CONN_STRING_BOOK))

            If Results = 1 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Exception in " & ex.TargetSite.Name & vbCrLf & ex.Message, STR_APP_NAME, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function


End Class
End Namespace
