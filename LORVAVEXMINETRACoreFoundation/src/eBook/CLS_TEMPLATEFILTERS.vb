Imports System.Windows.Forms
Imports System.Drawing
Imports System.Globalization
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBook
''' <summary>
''' Persists and reads template filters, each a header row plus detail rows whose table names are
''' looked up at run time, and turns a stored filter into SQL text, asking the user for the values
''' marked to be asked. Instance members edit one filter; shared members read, list, soft-delete and
''' evaluate filters by id. Every method catches its own exceptions, shows them in a message box and
''' returns a default value instead of throwing.
''' </summary>
Public Class CLS_TEMPLATEFILTERS

    ''' <summary>
    ''' Book name used by checkBookStruct and by getInternalBookId to look up this book's row in
    ''' CORESIS_CAT_LIBROS.
    ''' </summary>
    Public Const bookName_ As String = "TemplateFilters_Sist"

    ''' <summary>
    ''' Header key (num_doc). save treats a value above 0 as an existing filter to update and
    ''' anything else as a new one to insert.
    ''' </summary>
    Public Property FILTERID As Int32
    ''' <summary>
    ''' Template the filter belongs to. checkFilter rejects 0 or negative values, so it must be set
    ''' before saving.
    ''' </summary>
    Public Property TEMPLATEID As Int32
    Private strFILTERSELECTION As String = String.Empty
    Private strFILTERDESCRIPTION As String = String.Empty
    ''' <summary>
    ''' Backing field for MODIFIEDQUERY, stored in the header's reportParam column as 1 or 0.
    ''' </summary>
    Private mblnMODIFIEDQUERY As Boolean = False
    ''' <summary>
    ''' When True, the stored SQL text is treated as a query with placeholders that
    ''' getTemplateFilterString fills in. When False, the condition is built from the detail rows
    ''' instead.
    ''' </summary>
    Public Property MODIFIEDQUERY As Boolean
        Get
            MODIFIEDQUERY = mblnMODIFIEDQUERY
        End Get
        Set(value As Boolean)
            mblnMODIFIEDQUERY = value
        End Set
    End Property
    ''' <summary>
    ''' Filter-line controls whose values become the detail rows. Nothing blocks saving through
    ''' checkFilter. Null entries are skipped, and an empty array saves a header with no details.
    ''' </summary>
    Public Property FILTERCOLLECTION As CTRL_FILTRO()
    ''' <summary>
    ''' SQL text saved as reportSQL. Only its first 4000 characters are written on insert and
    ''' update.
    ''' </summary>
    Public Property FILTERSELECTION As String
        Get
            FILTERSELECTION = strFILTERSELECTION
        End Get
        Set(value As String)
            strFILTERSELECTION = value
        End Set
    End Property
    ''' <summary>
    ''' Saved as reportDescrition on insert only, cut to 1000 characters with single quotes doubled.
    ''' update does not write it.
    ''' </summary>
    Public Property FILTERDESCRIPTION As String
        Get
            FILTERDESCRIPTION = strFILTERDESCRIPTION
        End Get
        Set(value As String)
            strFILTERDESCRIPTION = value
        End Set
    End Property



    ''' <summary>
    ''' Leaves every field at its default, so FILTERID 0 makes a later save insert.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets the id first because Load reads the header and detail rows by FILTERID.
    ''' </summary>
    Public Sub New(ByVal filterid As Int32)
        Me.FILTERID = filterid
        Me.Load()
    End Sub

    ''' <summary>
    ''' Routes to update when FILTERID is positive, otherwise to insert, and passes on their result.
    ''' The catch only runs for exceptions those methods do not handle themselves; the function then
    ''' ends with no Return and yields the Int32 default 0.
    ''' </summary>
    Public Function save() As Int32
        Try

            If (Me.FILTERID > 0) Then
                Return Me.update()
            Else
                Return Me.insert()
            End If


        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Inserts the header and all detail rows in one transaction batch and returns the new num_doc,
    ''' or 0 when a check fails or an exception is caught. The new id is returned but not stored in
    ''' FILTERID, so a second save on the same object inserts again unless the caller assigns it.
    ''' </summary>
    Public Function insert() As Int32
        Dim strSql As String
        Dim result As Int32
        Dim dt As DataTable
        Dim table_name_enc As String = String.Empty
        Dim table_name_det As String = String.Empty
        Dim logueado_por As String = String.Empty
        Dim ctrlFiltro As CTRL_FILTRO

        Try

            ' A missing CONFIG or a blank book connection string stops here with a message, before
            ' any query is run.
            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK.Trim() = String.Empty) Then

                ' Calls checkFilter, which shows its own message for the first missing field, so
                ' the failing branch needs no message here.
                If checkFilter Then

                    strSql = ""

                    dt = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)

                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                        ' The header and detail table names are taken from the first row returned
                        ' by the lookup. Both must be non-blank for any SQL to be built.
                        table_name_enc = dt.Rows(0)("tabla_enc").ToString.Trim
                        table_name_det = dt.Rows(0)("tabla_det").ToString.Trim
                        ' With no logged-in user, creado_por and modificado_por are written as an
                        ' empty string.
                        If Not gUsuario Is Nothing AndAlso Not gUsuario.Login.Trim() = String.Empty Then logueado_por = gUsuario.Login

                        If Not table_name_enc.Trim() = String.Empty AndAlso Not table_name_det.Trim() = String.Empty Then

                            ' The batch declares a variable so the detail inserts can refer to the
                            ' header id produced by the same batch.
                            strSql = "DECLARE @num_doc INT" & vbCrLf

                            ' Writes the header with activo 1 and the current server time.
                            ' reportSQL goes through Funciones.sqlEscape and the description has
                            ' its quotes doubled. Example: description "Cliente's" is stored as
                            ' "Cliente''s" in the statement text, which the server reads as
                            ' Cliente's.
                            strSql &= "INSERT INTO " & table_name_enc & " (" & vbCrLf & _
                            " fecha_creacion, activo, creado_por, template_id, reportSQL, reportDescrition, reportParam" & vbCrLf & _
                            ") VALUES (" & vbCrLf & _
                                "GETDATE(), 1, '" & logueado_por & "', " & Me.TEMPLATEID & ", '" & Funciones.sqlEscape(Mid(Me.FILTERSELECTION, 1, 4000)) & "', '" & Replace(Mid(Me.FILTERDESCRIPTION, 1, 1000), "'", "''") & "', " & IIf(Me.MODIFIEDQUERY, "1", "0") & _
                            ")" & vbCrLf & _
                            "SET @num_doc = SCOPE_IDENTITY()" & vbCrLf

                            ' Appends one INSERT per non-null control, in array order. All detail
                            ' rows point to @num_doc, the SCOPE_IDENTITY of the header insert just
                            ' above.
                            For Each _entry In Me.FILTERCOLLECTION
                                If Not _entry Is Nothing Then
                                    ctrlFiltro = _entry
                                    ' The default value comes from the date picker's short date
                                    ' when tipoCampo matches Type_Date, otherwise from the trimmed
                                    ' text box, with quotes doubled in both cases. preguntar is 1
                                    ' when the check box is ticked, so getTemplateFilterString
                                    ' will ask for that value.
                                    strSql &= "INSERT INTO " & table_name_det & " (" & vbCrLf & " num_doc, fecha_modificacion, activo, modificado_por, campo, concatenacion, Descripcion, indexOrder, tipoCampo, tipoSec, operador, valor_defecto, preguntar" & vbCrLf & _
                                        ") VALUES (" & vbCrLf & _
                                            "@num_doc, GETDATE(), 1, '" & logueado_por & "', '" & ctrlFiltro.NombreFiltro & "', '" & ctrlFiltro.cboConcatena.Text.ToUpper & "', '" & ctrlFiltro.descCampos.Trim() & "', '" & ctrlFiltro.nomCampo.Trim() & "', '" & ctrlFiltro.tipoCampo.Trim().ToUpper & "', '" & ctrlFiltro.tipoSec.Trim().ToUpper() & "', '" & ctrlFiltro.cboOperador.SelectedValue.ToString.Trim & "', '" & Replace(CStr(IIf(ctrlFiltro.tipoCampo.Trim().ToUpper() = Type_Date, ctrlFiltro.dtpFiltro.Value.ToShortDateString, ctrlFiltro.txtFiltro.Text.Trim())), "'", "''") & "', " & IIf(ctrlFiltro.chkPreguntar.Checked, "1", "0") & _
                                    ")" & vbCrLf
                                    ctrlFiltro = Nothing
                                End If
                            Next

                            ' @@ERROR only reflects the statement just before it, so the SELECT of
                            ' the new id is gated on the last statement appended above.
                            strSql &= "IF @@ERROR = 0" & vbCrLf
                            strSql &= "SELECT @num_doc" & vbCrLf

                            ' Wraps the whole batch in a named transaction so the header and its
                            ' details are committed together.
                            strSql = "BEGIN TRAN TRX " & vbCrLf & strSql & "COMMIT TRAN TRX "

                            ' ExecuteScalar returns the first column of the first result set,
                            ' which is the SELECT @num_doc at the end of the batch.
                            result = SqlHelper.ExecuteScalar(strSql, CONFIG.CONN_STRING_BOOK)

                        Else
                            MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                            "para la creación del filtro. Verifique")

                        End If

                    Else
                        MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                        "para la creación del filtro. Verifique")

                    End If

                End If

            Else

                MessageBox.Show("No se pudo determinar la cadena de conexión del libro 'Template'" & _
                                    "para la creación del filtro. Verifique")


            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Stays 0 on every path that shows a message or catches an exception.
        Return result
    End Function

    ''' <summary>
    ''' Rewrites an existing filter: updates the header, deletes all its detail rows and re-inserts
    ''' them from FILTERCOLLECTION in one transaction. Returns the filter id read back by the batch,
    ''' or 0 on failure. The description is not written.
    ''' </summary>
    Public Function update() As Int32
        Dim strSql As String
        Dim result As Int32
        Dim dt As DataTable
        Dim table_name_enc As String
        Dim table_name_det As String
        Dim logueado_por As String = String.Empty
        Dim ctrlFiltro As CTRL_FILTRO
        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK.Trim() = String.Empty) Then

                ' Same validation as insert, so TEMPLATEID, the selection text, the description
                ' and the collection must all be set even for an update.
                If checkFilter() Then

                    strSql = ""

                    dt = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)

                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                        table_name_enc = dt.Rows(0)("tabla_enc").ToString.Trim
                        table_name_det = dt.Rows(0)("tabla_det").ToString.Trim
                        If Not gUsuario Is Nothing AndAlso Not gUsuario.Login.Trim() = String.Empty Then logueado_por = gUsuario.Login

                        If Not table_name_enc.Trim() = String.Empty AndAlso Not table_name_det.Trim() = String.Empty Then

                            ' Leads the batch with a SELECT of the existing num_doc, so
                            ' ExecuteScalar returns that id rather than a count. It is also the
                            ' check that the header row exists.
                            strSql = "SELECT num_doc FROM " & table_name_enc & " WHERE num_doc = " & Me.FILTERID & vbCrLf

                            ' Stamps modificado_por and the time, stores the new SQL and
                            ' MODIFIEDQUERY, and sets reportSQLFinal to NULL.
                            strSql &= "UPDATE " & table_name_enc & " " & vbCrLf & _
                            "SET modificado_por = '" & logueado_por & "'" & vbCrLf & _
                            "	, fecha_modificacion = GETDATE()" & vbCrLf & _
                            "	, reportSQL = '" & Funciones.sqlEscape(Mid(Me.FILTERSELECTION, 1, 4000)) & "', reportSQLFinal = NULL" & vbCrLf & _
                            "	, reportParam = " & IIf(Me.MODIFIEDQUERY, "1", "0") & " WHERE num_doc = " & Me.FILTERID & "" & vbCrLf & _
                            "-- detalle del filtro" & vbCrLf

                            ' Detail rows are physically deleted, not deactivated, before being
                            ' re-inserted. The stored details therefore always mirror the current
                            ' collection, including removals.
                            strSql &= "DELETE FROM " & table_name_det & " WHERE num_doc = " & Me.FILTERID & vbCrLf

                            ' Detail rows reuse FILTERID directly as num_doc, since the header
                            ' keeps its id on update.
                            For Each _entry In Me.FILTERCOLLECTION
                                If Not _entry Is Nothing Then
                                    ctrlFiltro = _entry
                                    strSql &= "INSERT INTO " & table_name_det & " (" & vbCrLf & " num_doc, fecha_modificacion, activo, modificado_por, campo, concatenacion, Descripcion, indexOrder, tipoCampo, tipoSec, operador, valor_defecto, preguntar" & vbCrLf & _
                                        ") VALUES (" & vbCrLf & _
                                            Me.FILTERID & ", GETDATE(), 1, '" & logueado_por & "', '" & ctrlFiltro.NombreFiltro & "', '" & ctrlFiltro.cboConcatena.Text.ToUpper & "', '" & ctrlFiltro.descCampos.Trim() & "', '" & ctrlFiltro.nomCampo.Trim() & "', '" & ctrlFiltro.tipoCampo.Trim().ToUpper & "', '" & ctrlFiltro.tipoSec.Trim().ToUpper() & "', '" & ctrlFiltro.cboOperador.SelectedValue.ToString.Trim & "', '" & Replace(CStr(IIf(ctrlFiltro.tipoCampo.Trim().ToUpper() = Type_Date, ctrlFiltro.dtpFiltro.Value.ToShortDateString, ctrlFiltro.txtFiltro.Text.Trim())), "'", "''") & "', " & IIf(ctrlFiltro.chkPreguntar.Checked, "1", "0") & _
                                    ")" & vbCrLf
                                    ctrlFiltro = Nothing
                                End If
                            Next

                            strSql &= vbCrLf

                            ' Named transaction around the SELECT, the UPDATE, the DELETE and the
                            ' inserts.
                            strSql = "BEGIN TRAN TRX " & vbCrLf & strSql & "COMMIT TRAN TRX "

                            result = SqlHelper.ExecuteScalar(strSql, CONFIG.CONN_STRING_BOOK)

                        Else
                            MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                            "para la creación del filtro. Verifique")

                        End If

                    Else
                        MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                        "para la creación del filtro. Verifique")

                    End If

                End If

            Else

                MessageBox.Show("No se pudo determinar la cadena de conexión del libro 'Template'" & _
                                    "para la creación del filtro. Verifique")


            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Fills the object from the database for FILTERID, through getFilterEnc and then
    ''' getFilterCollection. MODIFIEDQUERY is not read here and keeps its default False, so callers
    ''' that save after loading must set it to keep reportParam.
    ''' </summary>
    Private Sub Load()
        Try
            Dim dtResult As DataTable = getFilterEnc(Me.FILTERID)
            Dim result As Boolean = (Not dtResult Is Nothing AndAlso dtResult.Rows.Count > 0)

            If result Then

                ' A NULL template_id leaves TEMPLATEID unchanged, which is 0 on a new object, so
                ' checkFilter will later refuse to save it.
                If Not IsDBNull(dtResult.Rows(0)("template_id")) Then Me.TEMPLATEID = dtResult.Rows(0)("template_id")
                ' Writes the backing fields directly; the properties would do the same, as their
                ' setters only store the value.
                Me.strFILTERSELECTION = dtResult.Rows(0)("reportSQL").ToString.Trim()
                Me.strFILTERDESCRIPTION = dtResult.Rows(0)("reportDescrition").ToString.Trim()
                ' Rebuilds the filter-line controls from the detail rows. The result is an empty
                ' array, not Nothing, when there are no details.
                Me.FILTERCOLLECTION = getFilterCollection(Me.FILTERID)

            Else
                MessageBox.Show("No se pudo cargar el filtro")
            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Checks, in this order, the template, the SQL text, the description and the collection. It
    ''' returns False with a message at the first failure, so only one problem is reported per call.
    ''' An exception also yields False, the Boolean default.
    ''' </summary>
    Private Function checkFilter() As Boolean
        Try
            If Me.TEMPLATEID <= 0 Then
                MessageBox.Show("Debe tener seleccionado una plantilla para poder añadir el filtro")
                Return False
            ElseIf Me.strFILTERSELECTION.Trim() = String.Empty Then
                MessageBox.Show("No es posible añadir un filtro de plantilla sin una sentencia a definir")
                Return False
            ElseIf Me.strFILTERDESCRIPTION.Trim() = String.Empty Then
                MessageBox.Show("No es posible añadir un filtro de plantilla sin una descripción válida")
                Return False
            ElseIf Me.FILTERCOLLECTION Is Nothing Then
                MessageBox.Show("No es posible añadir un filtro de plantilla sin un elemento de filtro para la plantilla")
                Return False
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Asks CLS_INTERNALBOOKSTRUCT to verify the structure of this book, identified by bookName_.
    ''' It does so only when a book connection string is configured.
    ''' </summary>
    Public Sub checkBookStruct()

        Dim cls As New CLS_INTERNALBOOKSTRUCT
        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK = String.Empty) Then

                Call CLS_INTERNALBOOKSTRUCT.checkBookStruct(bookName_)

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the book id registered under bookName_, with a NULL ID_BOOK read as 0. The result is
    ''' also 0 when the connection is not configured or an exception is caught.
    ''' </summary>
    Public Shared Function getInternalBookId() As Int32
        Dim intRes As Int32 = 0

        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK = String.Empty) Then

                intRes = SqlHelper.ExecuteScalar("SELECT isnull(ID_BOOK, 0) as 'cod_libro' FROM CORESIS_CAT_LIBROS WHERE NAME_BOOK = '" & bookName_ & "'", CONFIG.CONN_STRING_BOOK)

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return intRes
    End Function

    ''' <summary>
    ''' Header table name from the first lookup row, or an empty string when there are no rows, no
    ''' configuration or an exception.
    ''' </summary>
    Public Shared Function getEncTableName() As String
        Dim result As String = String.Empty
        Dim dt As DataTable

        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK = String.Empty) Then

                dt = SqlHelper.ExecuteDatatable("", CONFIG.CONN_STRING_BOOK)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    result = dt.Rows(0)("tabla_enc").ToString.Trim
                Else
                    result = String.Empty
                End If

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Detail table name, with the same empty-string results as getEncTableName.
    ''' </summary>
    Public Shared Function getDetTableName() As String
        Dim result As String = String.Empty
        Dim dt As DataTable

        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK = String.Empty) Then

                dt = SqlHelper.ExecuteDatatable("", CONFIG.CONN_STRING_BOOK)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    result = dt.Rows(0)("tabla_det").ToString.Trim
                Else
                    result = String.Empty
                End If

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' All active headers, treating NULL activo as inactive, sorted by num_doc ascending. Returns
    ''' Nothing when the table name or connection is missing.
    ''' </summary>
    Public Shared Function getAllFilters() As DataTable
        Dim result As DataTable = Nothing
        Dim strSql As String
        Dim table_name As String
        Dim dt As DataTable

        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK.Trim() = String.Empty) Then

                table_name = getEncTableName()

                If Not table_name Is Nothing AndAlso Not table_name.Trim() = String.Empty Then

                    strSql = "select a.*" & vbCrLf & _
                    "from " & table_name & " a " & vbCrLf & _
                    "WHERE ISNULL(a.activo, 0) = 1 " & vbCrLf & _
                    "order by a.num_doc" & vbCrLf

                    dt = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
                    result = dt

                Else
                    MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado")
                End If

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Like getAllFilters but sorted newest first. template_id 0 is a wildcard: 5 returns only
    ''' template 5's active filters, while 0 makes "or 0 = 0" true for every row and returns them
    ''' all.
    ''' </summary>
    Public Shared Function getAllFilters(ByVal template_id As Int32) As DataTable
        Dim result As DataTable = Nothing
        Dim strSql As String
        Dim table_name As String
        Dim dt As DataTable

        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK.Trim() = String.Empty) Then

                table_name = getEncTableName()

                If Not table_name Is Nothing AndAlso Not table_name.Trim() = String.Empty Then

                    strSql = "select a.*" & vbCrLf & _
                    "from " & table_name & " a " & vbCrLf & _
                    "WHERE ISNULL(a.activo, 0) = 1 and (template_id = " & template_id & " or " & template_id & " = 0) " & vbCrLf & _
                    "order by a.num_doc desc" & vbCrLf

                    dt = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
                    result = dt

                Else
                    MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado")
                End If

            Else
                MessageBox.Show("No es posible determinar la cadena" & vbCrLf & _
                                "de conexión al libro de nuestro interés." & vbCrLf & _
                                "Contacte al Administrador del Sistema", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Soft delete: sets activo 0 on the header and on every detail row of num_doc and stamps the
    ''' header with user and time. The rows stay in the tables but drop out of both getAllFilters
    ''' overloads.
    ''' </summary>
    Public Shared Function deletelogic(ByVal num_doc As Int32) As Int32
        Dim strSql As String
        Dim result As Int32
        Dim dt As DataTable
        Dim table_name_enc As String = String.Empty
        Dim table_name_det As String = String.Empty
        Dim logueado_por As String = String.Empty
        Try

            If (Not CONFIG Is Nothing) AndAlso (Not CONFIG.CONN_STRING_BOOK.Trim() = String.Empty) Then

                strSql = ""

                dt = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)

                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                    table_name_enc = dt.Rows(0)("tabla_enc").ToString.Trim
                    table_name_det = dt.Rows(0)("tabla_det").ToString.Trim
                    If Not gUsuario Is Nothing AndAlso Not gUsuario.Login.Trim() = String.Empty Then logueado_por = gUsuario.Login

                    If Not table_name_enc.Trim() = String.Empty AndAlso Not table_name_det.Trim() = String.Empty Then

                        strSql = "UPDATE " & table_name_enc & " " & vbCrLf & _
                        "SET modificado_por = '" & logueado_por & "'" & vbCrLf & _
                        "	, fecha_modificacion = GETDATE()" & vbCrLf & _
                        "	, activo = 0" & vbCrLf & _
                        "WHERE num_doc = " & num_doc & vbCrLf & _
                        "UPDATE " & table_name_det & " " & vbCrLf & _
                        "SET activo = 0" & vbCrLf & _
                        "WHERE num_doc = " & num_doc & vbCrLf

                        strSql = "BEGIN TRAN TRX " & vbCrLf & strSql & "COMMIT TRAN TRX "

                        ' Returns what ExecuteNonQuery reports for the whole batch. Lookup
                        ' failures and exceptions leave the result at 0.
                        result = SqlHelper.ExecuteNonQuery(strSql, CONFIG.CONN_STRING_BOOK)

                    Else
                        MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                        "para la creación del filtro. Verifique")

                    End If

                Else
                    MessageBox.Show("No se pudo determinar el nombre de la tabla de encabezado" & _
                                    "para la creación del filtro. Verifique")

                End If

            Else

                MessageBox.Show("No se pudo determinar la cadena de conexión del libro 'Template'" & _
                                    "para la creación del filtro. Verifique")


            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Header rows for one id. The table name is used without checking it for blank, so a failed
    ''' lookup surfaces through the catch and returns Nothing.
    ''' </summary>
    Public Shared Function getFilterEnc(ByVal filter_id As Int32) As DataTable
        Dim result As DataTable = Nothing
        Dim strSql As String
        Dim table_name As String

        Try

            table_name = getEncTableName()
            strSql = "SELECT * FROM " & table_name & " WHERE num_doc = " & filter_id & ""
            result = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
                  "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Detail rows for one id, or Nothing with a message when the detail table name cannot be
    ''' found.
    ''' </summary>
    Public Shared Function getFilterDetail(ByVal filter_id As Int32) As DataTable
        Dim result As DataTable = Nothing
        Dim strSql As String
        Dim table_name As String
        Try

            table_name = getDetTableName()
            If table_name.Trim() <> String.Empty Then
                strSql = "SELECT * FROM " & table_name & " WHERE num_doc = " & filter_id & ""
                result = SqlHelper.ExecuteDatatable(strSql, CONFIG.CONN_STRING_BOOK)
            Else

                MessageBox.Show("No se pudo cargar el filtro", _
                                "Verificación Libro", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
                  "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Builds one CTRL_FILTRO per detail row, restoring the field, order, description, type,
    ''' concatenation, operator, default value and the ask flag. The controls get no parent panel,
    ''' so the caller must place them. Each control receives its zero-based row position as its last
    ''' constructor argument.
    ''' </summary>
    Public Shared Function getFilterCollection(ByVal filter_id As Int32) As CTRL_FILTRO()
        Dim result As CTRL_FILTRO() = New CTRL_FILTRO() {}
        Dim dr As DataRow
        Dim dt As DataTable
        Dim counter As Integer = 0
        Dim currentFiltro As CTRL_FILTRO
        Dim dummyPanel As Panel = Nothing

        Try

            dt = getFilterDetail(filter_id)

            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then

                For Each dr In dt.Rows
                    ' ReDim to the current Length adds exactly one slot: a 2-element array becomes
                    ' 3, and the new control goes in the last index.
                    ReDim Preserve result(result.Length)
                    result(result.Length - 1) = New CTRL_FILTRO(dummyPanel, dr("campo").ToString.Trim(), _
                                                                dr("indexOrder").ToString.Trim(), _
                                                                dr("descripcion").ToString.Trim(), _
                                                               dr("tipoCampo").ToString.Trim(), 0, counter)
                    currentFiltro = result(result.Length - 1)
                    ' FindString does a prefix match on the stored text. A value found nowhere
                    ' gives -1, which leaves the combo with no selection.
                    currentFiltro.cboConcatena.SelectedIndex = currentFiltro.cboConcatena.FindString(dr("concatenacion").ToString.Trim())
                    currentFiltro.cboOperador.SelectedValue = dr("operador").ToString.Trim()
                    currentFiltro.OPERATOR = dr("operador").ToString.Trim()
                    ' Date-typed rows only load a default value that IsDate accepts. Other types
                    ' copy the stored text to the text box unchanged.
                    If dr("tipoCampo").ToString.Trim().ToUpper() = Type_Date Then
                        If Not IsDBNull(dr("valor_defecto").ToString.Trim()) AndAlso IsDate(dr("valor_defecto").ToString.Trim()) Then currentFiltro.dtpFiltro.Value = dr("valor_defecto").ToString.Trim()
                    Else
                        currentFiltro.txtFiltro.Text = dr("valor_defecto").ToString.Trim()
                    End If
                    If Not IsDBNull(dr("preguntar")) Then currentFiltro.chkPreguntar.Checked = dr("preguntar")
                    currentFiltro.DisplayBotonCerrar = True
                    currentFiltro.DisplaychkPreguntar = True
                    currentFiltro = Nothing
                    counter += 1
                Next

            End If

            ' Inside the Try, so an exception skips it and the function returns Nothing instead of
            ' an array.
            Return result

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Turns filter filter_Id into SQL text, asking the user for every detail row with preguntar 1.
    ''' It returns Nothing when the header or detail rows are missing or an exception occurs, and an
    ''' empty string when the dialog is not confirmed with OK.
    ''' </summary>
    Public Shared Function getTemplateFilterString(ByVal filter_Id As Int32) As String
        Dim arrParams As New ArrayList
        Dim strResult As String = String.Empty
        Dim queryPartial As String = String.Empty
        Dim dtDetail As DataTable
        Dim dtEncab As DataTable
        Dim hasDtEncab As Boolean
        Dim hasDtDetail As Boolean
        Dim dRow As DataRow
        Dim currCtrlSelFiltro As CTRL_SELFILTRO
        Dim selFrmInputFilter As frmInputTemplateFilters
        Dim count As Int32
        Dim frmHeight As Int32

        Try

            dtDetail = getFilterDetail(filter_Id)
            dtEncab = getFilterEnc(filter_Id)

            ' Both the header and at least one detail row are required; otherwise no branch runs
            ' and the function returns Nothing.
            hasDtEncab = (Not dtEncab Is Nothing AndAlso dtEncab.Rows.Count > 0 AndAlso Not dtDetail Is Nothing AndAlso dtDetail.Rows.Count > 0)

            If hasDtEncab Then
                Dim dr() As DataRow

                dr = dtDetail.Select("", String.Empty, DataViewRowState.CurrentRows)
                hasDtDetail = (dr.Length > 0)
                If hasDtDetail Then

                    selFrmInputFilter = New frmInputTemplateFilters
                    For count = 0 To dtDetail.Rows.Count - 1
                        ' Only rows flagged 1 get an input control on the dialog's panel; the
                        ' others keep their stored default value.
                        If Not IsDBNull(dtDetail.Rows(count)("preguntar")) AndAlso dtDetail.Rows(count)("preguntar") = 1 Then

                            dRow = dtDetail.Rows(count)
                            currCtrlSelFiltro = New CTRL_SELFILTRO(selFrmInputFilter.pnlFiltros, dRow("campo").ToString.Trim(), _
                                                                   dRow("indexOrder").ToString.Trim(), _
                                                                   dRow("operador").ToString.Trim(), _
                                                                   dRow("tipoCampo").ToString.Trim(), _
                                                                   String.Empty, _
                                                                   dRow("campo").ToString.Trim(), _
                                                                   selFrmInputFilter.StaBar)
                            currCtrlSelFiltro.addControl()
                            frmHeight = currCtrlSelFiltro.Height
                        End If
                    Next

                    ' The height counts all detail rows, asked or not, times the height of the
                    ' last control added, plus 200. Example: 4 rows with 30-pixel controls give
                    ' 320. With nothing to ask, frmHeight stays 0 and the form is 200 high.
                    selFrmInputFilter.Size = New Size(selFrmInputFilter.Size.Width, (dr.Length * frmHeight) + 200)
                    selFrmInputFilter.ShowDialog()

                    If (selFrmInputFilter.DialogResult <> DialogResult.OK) Then
                        Return String.Empty
                    Else

                        ' With reportParam set, the stored SQL is used as a template: each
                        ' control's nomFiltro text is replaced by its value. Only the asked rows
                        ' have controls, so other placeholders stay in the text as stored.
                        If Not IsDBNull(dtEncab.Rows(0)("reportParam")) AndAlso dtEncab.Rows(0)("reportParam") Then

                            strResult = dtEncab.Rows(0)("reportSQL").ToString.Trim()

                            For Each ctrlFiltro As CTRL_SELFILTRO In selFrmInputFilter.pnlFiltros.Controls
                                Select Case ctrlFiltro.tipoCampo.Trim().ToUpper()
                                    Case Type_Char, Type_VarChar
                                        ' Text values have quotes doubled and are wrapped in
                                        ' quotes, or in '%...%' when the control's comparison is
                                        ' sqlOpLike. Example: O'Neil becomes 'O''Neil', or
                                        ' '%O''Neil%' for a like comparison.
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, IIf(ctrlFiltro.Compara = sqlOpLike, _
                                                                                                  "'%" + Replace(ctrlFiltro.txtFiltro.Text.Trim(), "'", "''") + "%'", _
                                                                                                  "'" + Replace(ctrlFiltro.txtFiltro.Text.Trim(), "'", "''") + "'") _
                                                            )
                                    Case Type_Date
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, "'" + ctrlFiltro.dtpFiltro.Value.ToShortDateString + "'")
                                    Case Else
                                        ' Other types are inserted bare when they parse as a
                                        ' decimal and quoted otherwise, through sqlNumericValue.
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, sqlNumericValue(ctrlFiltro.txtFiltro.Text.Trim()))
                                End Select
                            Next

                            Return strResult
                        Else

                            Dim currCtrlFiltr As CTRL_SELFILTRO = Nothing

                            ' Without reportParam, a condition is built from each detail row in
                            ' table order and the conditions are joined. Asked rows take the
                            ' dialog value; other rows take valor_defecto.
                            For Each dRow In dtDetail.Rows
                                If Not IsDBNull(dRow("preguntar")) AndAlso dRow("preguntar") = 1 Then
                                    ' Disposes the control matched for the previous asked row and
                                    ' resets the variable, so a row whose campo matches no control
                                    ' is skipped rather than reusing an earlier value.
                                    If Not currCtrlFiltr Is Nothing Then
                                        currCtrlFiltr.Dispose()
                                        currCtrlFiltr = Nothing
                                    End If

                                    For Each ctrlFiltro As CTRL_SELFILTRO In selFrmInputFilter.pnlFiltros.Controls
                                        ' The match is by nomFiltro against campo, ignoring case
                                        ' and surrounding spaces.
                                        If ctrlFiltro.nomFiltro.Trim().ToUpper() = dRow("campo").ToString.Trim().ToUpper() Then
                                            currCtrlFiltr = ctrlFiltro
                                            Exit For
                                        End If
                                    Next

                                    If Not currCtrlFiltr Is Nothing Then

                                        queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), IIf(currCtrlFiltr.tipoCampo.Trim().ToUpper() = Type_Date, currCtrlFiltr.dtpFiltro.Value.ToShortDateString, currCtrlFiltr.txtFiltro.Text.Trim()))

                                        If queryPartial.Trim() <> String.Empty Then

                                            ' The first non-empty condition gets no connector.
                                            ' Each later one is preceded by sqlOpAnd when its own
                                            ' row's concatenacion equals sqlOpAnd, and by sqlOpOr
                                            ' otherwise. Example: conditions A, B (AND), C
                                            ' (anything else) give "A AND B OR C".
                                            strResult &= IIf(strResult.Trim() = String.Empty, _
                                                             queryPartial, _
                                                             IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)

                                        End If

                                    End If

                                Else
                                    ' Conditions that come out empty are skipped, for example when
                                    ' the stored default is blank, so that row simply adds
                                    ' nothing.
                                    queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), dRow("valor_defecto").ToString.Trim())
                                    If queryPartial.Trim() <> String.Empty Then
                                        strResult &= IIf(strResult.Trim() = String.Empty, _
                                                         queryPartial, _
                                                         IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)
                                    End If

                                End If
                            Next
                            Return strResult
                        End If

                    End If

                Else


                    If Not IsDBNull(dtEncab.Rows(0)("reportParam")) AndAlso dtEncab.Rows(0)("reportParam") Then
                        Return dtEncab.Rows(0)("reportSQL").ToString.Trim()
                    Else

                        For Each dRow In dtDetail.Rows
                            queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), dRow("valor_defecto").ToString.Trim())
                            If queryPartial.Trim() <> String.Empty Then
                                strResult &= IIf(strResult.Trim() = String.Empty, _
                                                 queryPartial, _
                                                 IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)
                            End If
                        Next
                        Return strResult
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Same evaluation as the one-argument overload, but the caller's values override detail rows
    ''' by position before the dialog is built. The function result starts as an empty string, so
    ''' paths without a Return give an empty string rather than Nothing.
    ''' </summary>
    Public Shared Function getTemplateFilterString(ByVal filter_Id As Int32, ByVal arrParams As ArrayList) As String
        Dim arrValues As New ArrayList
        Dim strResult As String = String.Empty
        Dim queryPartial As String = String.Empty
        Dim dtDetail As DataTable
        Dim dtEncab As DataTable
        Dim hasDtEncab As Boolean
        Dim hasDtDetail As Boolean
        Dim dRow As DataRow
        Dim currCtrlSelFiltro As CTRL_SELFILTRO
        Dim selFrmInputFilter As frmInputTemplateFilters
        Dim count As Int32
        Dim frmHeight As Int32

        getTemplateFilterString = String.Empty

        Try

            dtDetail = getFilterDetail(filter_Id)
            dtEncab = getFilterEnc(filter_Id)

            hasDtEncab = (Not dtEncab Is Nothing AndAlso dtEncab.Rows.Count > 0 AndAlso Not dtDetail Is Nothing AndAlso dtDetail.Rows.Count > 0)

            If hasDtEncab Then

                Dim dr() As DataRow
                Dim assignByParam As Boolean = (Not arrParams Is Nothing AndAlso arrParams.Count > 0)
                If assignByParam Then

                    'Se aprovecha que existe un datarow que guarda la cantidad de filtros
                    'a definir. Se usan las filas para servir como placeholder de la información
                    'que se dio desde programación.
                    dr = dtDetail.Select("", String.Empty, DataViewRowState.CurrentRows)

                    If (dr.Length > 0) Then

                        Dim currArgs As Int32
                        For currArgs = 0 To dr.Length - 1
                            ' Value i goes to detail row i and clears its ask flag, so that row is
                            ' not asked. Extra values are ignored, and Nothing entries or missing
                            ' positions leave the row as stored. Example: three rows and {"10",
                            ' Nothing} set only row 0 to 10. Changes stay in the in-memory table.
                            If currArgs <= arrParams.Count - 1 AndAlso Not arrParams(currArgs) Is Nothing Then
                                dr(currArgs)("valor_defecto") = arrParams(currArgs).ToString.Trim()
                                dr(currArgs)("preguntar") = 0
                            End If
                        Next

                    End If

                End If

                ' Reads the rows again after the overrides. Rows overridden above now have
                ' preguntar 0, so they get no control.
                dr = dtDetail.Select("", String.Empty, DataViewRowState.CurrentRows)
                hasDtDetail = (dr.Length > 0)

                If hasDtDetail Then

                    selFrmInputFilter = New frmInputTemplateFilters
                    For count = 0 To dtDetail.Rows.Count - 1
                        If Not IsDBNull(dtDetail.Rows(count)("preguntar")) AndAlso dtDetail.Rows(count)("preguntar") = 1 Then

                            dRow = dtDetail.Rows(count)
                            currCtrlSelFiltro = New CTRL_SELFILTRO(selFrmInputFilter.pnlFiltros, dRow("campo").ToString.Trim(), _
                                                                   dRow("indexOrder").ToString.Trim(), _
                                                                   dRow("operador").ToString.Trim(), _
                                                                   dRow("tipoCampo").ToString.Trim(), _
                                                                   String.Empty, _
                                                                   dRow("campo").ToString.Trim(), _
                                                                   selFrmInputFilter.StaBar)
                            currCtrlSelFiltro.addControl()
                            frmHeight = currCtrlSelFiltro.Height
                        End If
                    Next

                    ' The dialog is still shown even when every row was supplied by the caller and
                    ' no control was added.
                    selFrmInputFilter.Size = New Size(selFrmInputFilter.Size.Width, (dr.Length * frmHeight) + 200)
                    selFrmInputFilter.ShowDialog()

                    If (selFrmInputFilter.DialogResult <> DialogResult.OK) Then
                        Return String.Empty
                    Else

                        ' In template mode, values supplied by the caller do not replace
                        ' placeholders: only controls on the dialog are substituted, so their
                        ' placeholders remain as stored.
                        If Not IsDBNull(dtEncab.Rows(0)("reportParam")) AndAlso dtEncab.Rows(0)("reportParam") Then

                            strResult = dtEncab.Rows(0)("reportSQL").ToString.Trim()

                            For Each ctrlFiltro As CTRL_SELFILTRO In selFrmInputFilter.pnlFiltros.Controls
                                Select Case ctrlFiltro.tipoCampo.Trim().ToUpper()
                                    Case Type_Char, Type_VarChar
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, IIf(ctrlFiltro.Compara = sqlOpLike, _
                                                                                                  "'%" + Replace(ctrlFiltro.txtFiltro.Text.Trim(), "'", "''") + "%'", _
                                                                                                  "'" + Replace(ctrlFiltro.txtFiltro.Text.Trim(), "'", "''") + "'") _
                                                            )
                                    Case Type_Date
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, "'" + ctrlFiltro.dtpFiltro.Value.ToShortDateString + "'")
                                    Case Else
                                        strResult = Replace(strResult, ctrlFiltro.nomFiltro, sqlNumericValue(ctrlFiltro.txtFiltro.Text.Trim()))
                                End Select
                            Next

                            Return strResult
                        Else

                            Dim currCtrlFiltr As CTRL_SELFILTRO = Nothing

                            ' Caller-supplied values reach the result here, through valor_defecto,
                            ' because their rows are no longer flagged to ask.
                            For Each dRow In dtDetail.Rows
                                If Not IsDBNull(dRow("preguntar")) AndAlso dRow("preguntar") = 1 Then
                                    If Not currCtrlFiltr Is Nothing Then
                                        currCtrlFiltr.Dispose()
                                        currCtrlFiltr = Nothing
                                    End If

                                    For Each ctrlFiltro As CTRL_SELFILTRO In selFrmInputFilter.pnlFiltros.Controls
                                        If ctrlFiltro.nomFiltro.Trim().ToUpper() = dRow("campo").ToString.Trim().ToUpper() Then
                                            currCtrlFiltr = ctrlFiltro
                                            Exit For
                                        End If
                                    Next

                                    If Not currCtrlFiltr Is Nothing Then

                                        queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), IIf(currCtrlFiltr.tipoCampo.Trim().ToUpper() = Type_Date, currCtrlFiltr.dtpFiltro.Value.ToShortDateString, currCtrlFiltr.txtFiltro.Text.Trim()))

                                        If queryPartial.Trim() <> String.Empty Then

                                            strResult &= IIf(strResult.Trim() = String.Empty, _
                                                             queryPartial, _
                                                             IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)

                                        End If

                                    End If

                                Else
                                    queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), dRow("valor_defecto").ToString.Trim())
                                    If queryPartial.Trim() <> String.Empty Then
                                        strResult &= IIf(strResult.Trim() = String.Empty, _
                                                         queryPartial, _
                                                         IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)
                                    End If

                                End If
                            Next
                            Return strResult
                        End If

                    End If

                Else

                    If Not IsDBNull(dtEncab.Rows(0)("reportParam")) AndAlso dtEncab.Rows(0)("reportParam") Then
                        Return dtEncab.Rows(0)("reportSQL").ToString.Trim()
                    Else

                        For Each dRow In dtDetail.Rows
                            queryPartial = getSQLFiltro(dRow("tipoCampo").ToString.Trim(), dRow("campo").ToString.Trim(), dRow("operador").ToString.Trim(), dRow("valor_defecto").ToString.Trim())
                            If queryPartial.Trim() <> String.Empty Then
                                strResult &= IIf(strResult.Trim() = String.Empty, _
                                                 queryPartial, _
                                                 IIf(dRow("concatenacion").ToString.Trim().ToUpper() = sqlOpAnd, " " & sqlOpAnd & " ", " " & sqlOpOr & " ") & queryPartial)
                            End If
                        Next
                        Return strResult
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
              "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Builds one condition "campo operator value" and returns an empty string when any of the four
    ''' inputs is blank. Example: VARCHAR, nombre, = and O'Neil give nombre ='O''Neil'; with the
    ''' like operator the value becomes '%O''Neil%'.
    ''' </summary>
    Private Shared Function getSQLFiltro(ByVal tipo As String, ByVal campo As String, ByVal operador As String, ByVal valor As String) As String
        Dim strResult As String = String.Empty
        Dim filtro As String = String.Empty

        Try
            If tipo.Trim() <> String.Empty AndAlso campo.Trim() <> String.Empty AndAlso operador.Trim() <> String.Empty AndAlso valor.Trim() <> String.Empty Then

                Select Case tipo.ToString.Trim().ToUpper()
                    Case "CHAR", "VARCHAR"
                        strResult &= campo.ToString.Trim() & " " & _
                        IIf(operador.ToString.Trim() = sqlOpLike, _
                            sqlOpLike & " '%", _
                            operador.ToString.Trim() & "'") & Replace(valor.ToString.Trim(), "'", "''") & IIf(operador.ToString.Trim() = sqlOpLike, _
                                                                                                              "%'", _
                                                                                                              "'")
                    Case "DATE"
                        ' Dates that IsDate rejects produce no condition. Valid ones are quoted as
                        ' given, directly after the operator.
                        If IsDate(valor.Trim()) Then
                            strResult &= campo.ToString.Trim() & " " & _
                                operador.ToString.Trim() & "'" & valor.ToString.Trim() & "'"
                        End If
                    Case Else
                        ' Numeric and other types pass through sqlNumericValue. Example: monto, >
                        ' and 10.5 give monto > 10.5, while 1,5 gives monto > '1,5'.
                        strResult &= campo.ToString.Trim() & " " & _
                                     operador.ToString.Trim() & " " & _
                                     sqlNumericValue(valor.ToString.Trim())
                End Select

            End If

            filtro = strResult

        Catch ex As Exception
            MessageBox.Show("Error al ejecutar método " & ex.TargetSite.Name & ": " & ex.Message, _
               "Sistema LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return filtro
    End Function

    ''' <summary>
    ''' Returns the text unchanged when it parses with invariant culture, allowing only a leading
    ''' sign and a decimal point. Anything else is quoted with its quotes doubled. Example: -3.25
    ''' stays bare, while 1,000 and 12abc become '1,000' and '12abc'.
    ''' </summary>
    Private Shared Function sqlNumericValue(ByVal valor As String) As String
        Dim numero As Decimal
        If Decimal.TryParse(valor, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, numero) Then
            Return valor
        End If
        Return "'" & Replace(valor, "'", "''") & "'"
    End Function

End Class

End Namespace
