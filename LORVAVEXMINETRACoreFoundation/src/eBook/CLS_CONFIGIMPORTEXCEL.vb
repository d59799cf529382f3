' Stores and reads the prompt configuration for Excel imports, along with each report's prompt
' rows, in book tables. Their names are looked up at run time in BOOKS_CONTROL by template name:
' 'IMPORTEXCEL_CONFIG', 'IMPORTEXCEL_CONFIG_REP' or 'CONFIG_REP_VAR'. A configuration row is tied
' to a template through the TQNDOC column: insert writes TemplateId there, and deleteConfig and
' getConfigTable2 filter on it, while TQCANT1 (ListOrder) sets the read order. replaceConfigInfo
' drives the write path: it converts the incoming table, deletes the template's rows, then builds
' one instance per row and calls insert. Report prompt rows live in the table named by
' getConfigReportVarTableName and are keyed by report id in TABNOM. Apart from the constructor,
' each method catches its own exceptions, shows a MessageBox and returns a sentinel where it
' returns a value.
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA
Namespace eBook
Public Class CLS_CONFIGIMPORTEXCEL
    Public Const KEY_ALLOWED_LENGTH = 4
    Public Property prompt As String = String.Empty
    Public Property HelpId As String = String.Empty
    Public Property ListOrder As Integer
    Public Property TemplateId As Integer

    ''' <summary>
    ''' Table name of the configuration book, taken from CLS_BLOQUE.TAB_ENC in the constructor;
    ''' insert uses it both as the target table and as the BOOKENC value.
    ''' </summary>
    Dim CONFIG_BOOK_ENC As String
    Dim CONFIG_BOOK_ID As Integer
    Dim CONFIG_BOOK_ENC_FIELDS As String

    ''' <summary>
    ''' Resolves the configuration book once per instance, so every instance created by
    ''' replaceConfigInfo repeats the BOOKS_CONTROL lookup. When getBookId returns 0, the book
    ''' fields keep their defaults.
    ''' </summary>
    Public Sub New()
        CONFIG_BOOK_ID = getBookId()
        If CONFIG_BOOK_ID > 0 Then
            Dim book As New CLS_BLOQUE(CONFIG_BOOK_ID)
            CONFIG_BOOK_ENC = book.TAB_ENC
            CONFIG_BOOK_ENC_FIELDS = book.sqlCamposENC
        End If
    End Sub

    ''' <summary>
    ''' Writes this instance as one configuration row: ListOrder goes to TQCANT1, prompt to CAMPO1
    ''' and TemplateId to TQNDOC, the column that deleteConfig and getConfigTable2 filter on.
    ''' Returns whatever ExecuteNonQuery returns, or -1 after showing the error.
    ''' </summary>
    Public Function insert() As Integer

        Try
            ' Single quotes inside prompt and HelpId are doubled so the text stays inside its SQL
            ' literal, and Nothing is treated as an empty string. ListOrder and TemplateId are
            ' written as quoted literals.
            Dim query As String = "INSERT INTO " & CONFIG_BOOK_ENC _
                    & " TQ (TQ.BOOKID,TQ.USUARIO,TQ.TQCANT1,TQ.CAMPO1,TQ.HelpId,TQ.TQNDOC,TQ.BOOKENC) VALUES (" _
                            & CONFIG_BOOK_ID _
                            & ",'" & [GLOBAL].gUsuario.Iniciales _
                            & "','" & ListOrder _
                            & "','" & If(prompt, String.Empty).Replace("'", "''") _
                            & "','" & If(HelpId, String.Empty).Replace("'", "''") _
                            & "','" & TemplateId _
                            & "','" & CONFIG_BOOK_ENC _
                            & "')"

            Dim items_eliminados As Integer = DataAccess.SqlHelper.ExecuteNonQuery(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Return items_eliminados
        Catch ex As Exception
            MessageBox.Show("Error al insertar nuevo registro de CONFIG en CLS_CONFIGIMPORTEXCEL.vb" & ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Recibe una tabla de prompts , elimina lo que había y lo reemplaza con lo nuevo
    ''' </summary>
    ''' <param name="templateId"></param>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' 
    Public Shared Function replaceConfigInfo(ByVal templateId As Integer, ByVal dt As DataTable) As Integer
        Try
            ' A missing table returns -1 before anything is deleted.
            If IsNothing(dt) Then
                Return -1
            End If

            ' ListOrder is an Integer, so the text is converted implicitly. Non-numeric text
            ' throws here, before deleteConfig removes the old rows.
            Dim ordenes(dt.Rows.Count - 1) As Integer
            ' With an empty table, ordenes becomes a zero-length array, both loops do nothing, and
            ' the call just clears the template's rows and returns 0.
            For i = 1 To dt.Rows.Count
                ordenes(i - 1) = dt.Rows(i - 1)("liststring").ToString.Trim
            Next
            ' Deletion happens only after every row's order has converted, so a bad row leaves the
            ' stored configuration unchanged. A negative result from deleteConfig stops the method
            ' before any insert.
            Dim resultadosBorrar As Integer = deleteConfig(templateId)
            If resultadosBorrar < 0 Then
                Return resultadosBorrar
            End If
            For i = 1 To dt.Rows.Count
                ' Each row gets a fresh instance, so the constructor resolves the book table
                ' before insert uses it.
                Dim config As New CLS_CONFIGIMPORTEXCEL
                config.TemplateId = templateId
                config.HelpId = dt.Rows(i - 1)("helpid").ToString.Trim
                config.prompt = dt.Rows(i - 1)("prompt").ToString.Trim
                ' ListOrder takes the value already converted before the delete.
                config.ListOrder = ordenes(i - 1)
                ' The result of insert is not checked; a failed row shows its own message and the
                ' loop goes on to the next row.
                config.insert()
            Next
            Return 0
        Catch ex As Exception
            MessageBox.Show("Error al actualizar prompts de importación en CLS_CONFIGIMPORTEXCEL.replaceConfigInfo, " & ex.Message, "Actualizar Prompts de Importación")
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Removes every configuration row whose TQNDOC equals templateId. When no book id is found,
    ''' the If is skipped and the function returns its default of 0.
    ''' </summary>
    Public Shared Function deleteConfig(ByVal templateId As Integer) As Integer
        Try
            Dim bookId As Integer = getBookId()
            If bookId > 0 Then
                Dim book As New CLS_BLOQUE(bookId)
                ' The table name is resolved through CLS_BLOQUE here, whereas getConfigTable2
                ' reads it from the BOOKENC column of BOOKS_CONTROL.
                Dim table As String = book.TAB_ENC.Trim
                Dim query As String = "DELETE FROM " & table & " TQ WHERE TQ.TQNDOC=" & templateId & " "
                Dim items_eliminados As Integer = DataAccess.SqlHelper.ExecuteNonQuery(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return items_eliminados
            End If
        Catch ex As Exception
            MessageBox.Show("Error al borrar registros de CONFIG en CLS_CONFIGIMPORTEXCEL.vb" & ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Deletes every report-variable row whose TABNOM equals ReportId, the key written by the two
    ''' report insert methods. If no table name is found, the function returns its default of 0.
    ''' </summary>
    Public Shared Function deletePrompts(ByVal ReportId As Integer) As Integer
        Try
            Dim sTablaRepVar As String = CLS_CONFIGIMPORTEXCEL.getConfigReportVarTableName
            If sTablaRepVar.Trim <> String.Empty Then
                Dim query As String = "DELETE FROM " & sTablaRepVar & " WHERE TABNOM=" & ReportId & " "
                Dim items_eliminados As Integer = DataAccess.SqlHelper.ExecuteNonQuery(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return items_eliminados
            End If
        Catch ex As Exception
            MessageBox.Show("Error al borrar registros de CONFIG en CLS_CONFIGIMPORTEXCEL.vb" & ex.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Returns the BOOKID of the 'IMPORTEXCEL_CONFIG' book. Callers treat any value above 0 as
    ''' found. With no connection it returns 0, and the catch returns Nothing, which as an Integer
    ''' is also 0.
    ''' </summary>
    Public Shared Function getBookId() As Integer

        Try
            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                Dim bookid As Integer = DataAccess.SqlHelper.ExecuteScalar("SELECT BOOKID FROM BOOKS_CONTROL WHERE TEMPLATE = 'IMPORTEXCEL_CONFIG'", [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return bookid
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener el BookId de CONFIG en CLS_CONFIGIMPORTEXCEL.vb : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the configuration rows of one template (TQNDOC = templateId), ordered by TQCANT1,
    ''' which insert fills from ListOrder. Returns Nothing after showing a message if there is no
    ''' connection, no book, an empty BOOKENC or an exception.
    ''' </summary>
    Public Shared Function getConfigTable2(ByVal templateId As Integer) As DataTable
        Dim dtConfig As DataTable = Nothing
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                Dim query As String = "SELECT * FROM BOOKS_CONTROL WHERE TEMPLATE = 'IMPORTEXCEL_CONFIG'"
                Dim dtDiccionarioTemplates As DataTable = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                ' Only the first BOOKS_CONTROL row with this template is used; its BOOKENC column
                ' names the configuration table.
                If dtDiccionarioTemplates IsNot Nothing AndAlso dtDiccionarioTemplates.Rows.Count > 0 AndAlso dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim <> String.Empty Then
                    query = "SELECT * FROM " & dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim & " WHERE TQNDOC=" & templateId & " ORDER BY TQCANT1"
                    dtConfig = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Else
                    MessageBox.Show("No se pudo encontrar el libro de configuraciones(IMPORTEXCEL_CONFIG) del template.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al borrar obtener tabla de configiguración en CLS_CONFIGIMPORTEXCEL.getConfigTable2 : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtConfig
    End Function
    ''' <summary>
    ''' Same lookup as getConfigTable2, but returns the configuration rows of every template,
    ''' ordered by TQCANT1.
    ''' </summary>
    Public Shared Function getConfigTable() As DataTable
        Dim dtConfig As DataTable = Nothing
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                Dim query As String = "SELECT * FROM BOOKS_CONTROL WHERE TEMPLATE = 'IMPORTEXCEL_CONFIG'"
                Dim dtDiccionarioTemplates As DataTable = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If dtDiccionarioTemplates IsNot Nothing AndAlso dtDiccionarioTemplates.Rows.Count > 0 AndAlso dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim <> String.Empty Then
                    query = "SELECT * FROM " & dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim & " ORDER BY TQCANT1 "
                    dtConfig = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Else
                    MessageBox.Show("No se pudo encontrar el libro de configuraciones(IMPORTEXCEL_CONFIG) del template.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al borrar obtener tabla de configiguración en CLS_CONFIGIMPORTEXCEL.getConfigTable : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtConfig
    End Function
    ''' <summary>
    ''' Adds one CTRL_PARTBOOK control to the panel for each configuration row of every template, in
    ''' TQCANT1 order, labelled with the prompt text stored in CAMPO1.
    ''' </summary>
    Public Shared Sub loadReportConfig(ByVal pnlAreatrabajo As Panel)
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                Dim query As String = "SELECT * FROM BOOKS_CONTROL WHERE TEMPLATE = 'IMPORTEXCEL_CONFIG'"
                Dim dtDiccionarioTemplates As DataTable = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If dtDiccionarioTemplates IsNot Nothing AndAlso dtDiccionarioTemplates.Rows.Count > 0 AndAlso dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim <> String.Empty Then
                    query = "SELECT * FROM " & dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim & " ORDER BY TQCANT1 "
                    Dim dtConfig As DataTable = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                    If dtConfig IsNot Nothing AndAlso dtConfig.Rows.Count > 0 Then
                        For Each drConfig As DataRow In dtConfig.Rows
                            ' Rows with no HelpId or no TQNDOC get no control.
                            If Not IsDBNull(drConfig("HelpId")) AndAlso Not IsDBNull(drConfig("TQNDOC")) Then
                                Dim prompt As New CTRL_PARTBOOK(pnlAreatrabajo, drConfig)
                                prompt.lblPrompt.Text = drConfig("CAMPO1").ToString.Trim
                                prompt.addControl()
                            End If
                        Next
                    End If
                Else
                    MessageBox.Show("No se pudo encontrar el libro de configuraciones(IMPORTEXCEL_CONFIG) del template.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al borrar obtener tabla de configiguración en CLS_CONFIGIMPORTEXCEL.loadReportConfig : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the BOOKID of the 'IMPORTEXCEL_CONFIG_REP' book, or 0 when there is no connection or
    ''' the query fails.
    ''' </summary>
    Public Shared Function getConfigReportBookId() As Integer
        Dim bookid As Integer = 0
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                bookid = DataAccess.SqlHelper.ExecuteScalar("SELECT BOOKID FROM BOOKS_CONTROL WHERE TEMPLATE = 'IMPORTEXCEL_CONFIG_REP'", [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener el BookId de la config reporte en CLS_CONFIGIMPORTEXCEL.vb : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return bookid
    End Function
    ''' <summary>
    ''' Links one prompt to a report by inserting a single report-variable row with TABNOM =
    ''' idReport, CAMPO1 = idPrompt and fixed values ENTERO1 = 0, ENTERO2 = 1, DSCNAL1 and DSCNAL2 =
    ''' '0'.
    ''' </summary>
    Public Shared Sub insertPreguntainReport(ByVal idReport As Integer, ByVal idPrompt As Integer)
        Try
            Dim sTablaRepVar As String = CLS_CONFIGIMPORTEXCEL.getConfigReportVarTableName
            Dim sql As String
            If sTablaRepVar.Trim <> String.Empty Then
                ' NOCOUNT stops row-count messages, and XACT_ABORT makes any run-time error abort
                ' the transaction. The CATCH block rolls back an open transaction, and THROW
                ' raises the error again so ExecuteNonQuery fails and the catch below shows it.
                sql = "SET NOCOUNT ON;"
                sql += " SET XACT_ABORT ON;"
                sql += " BEGIN TRY"
                sql += " BEGIN TRANSACTION;"
                sql += " SET ANSI_NULLS ON;"
                sql += " SET QUOTED_IDENTIFIER ON;"
                sql += " INSERT INTO " & sTablaRepVar & " (TABNOM,CAMPO1,ENTERO1,ENTERO2,DSCNAL1,DSCNAL2) VALUES (" & idReport & "," & idPrompt & ",0,1,'0','0')"
                sql += "; COMMIT TRANSACTION;"
                sql += " END TRY BEGIN CATCH IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION;"
                sql += " THROW; END CATCH"
                DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            Else
                MessageBox.Show("No se encontró la tabla de variables del reporte.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al agregar campo para reporte en reporteImportacion.vb : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Writes one report-variable row per row of dtRepPrompts, in TABNOM order. The five flag
    ''' columns ENTERO2 to ENTERO6 come from the template's configuration rows, matched by HelpId.
    ''' </summary>
    Public Shared Sub insertPromptsinReport(ByVal idReport As Integer, ByVal dtRepPrompts As DataTable, ByVal templateId As Integer)
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                If dtRepPrompts IsNot Nothing AndAlso dtRepPrompts.Rows.Count > 0 Then
                    Dim sTablaRepVar As String = CLS_CONFIGIMPORTEXCEL.getConfigReportVarTableName
                    Dim sql As String
                    If sTablaRepVar.Trim <> String.Empty Then
                        ' Each configuration row of the template fills one slot of campos in
                        ' TQCANT1 order, so a template can have at most five. A sixth row raises
                        ' an index error, which the catch below shows before any insert runs.
                        Dim dtConfig As DataTable = CLS_CONFIGIMPORTEXCEL.getConfigTable2(templateId)
                        Dim campos() As String = {String.Empty, String.Empty, String.Empty, String.Empty, String.Empty}
                        For a As Integer = 0 To dtConfig.Rows.Count - 1
                            ' The slot holds a column name built from "CAMPO1" and the HelpId. For
                            ' example, HelpId 7 gives "CAMPO17", so dtRepPrompts must have a
                            ' column with that name for each configuration row.
                            campos(a) = "CAMPO1" & dtConfig.Rows(a)("HelpId")
                        Next
                        Dim dataRows() As DataRow = dtRepPrompts.Select(String.Empty, "TABNOM", DataViewRowState.CurrentRows)
                        For Each dr As DataRow In dataRows
                            Dim mensaje As String = String.Empty
                            ' Builds the five comma-separated values for ENTERO2 to ENTERO6. A
                            ' filled slot gives "1" when that row's column is True and "0" when it
                            ' is False or DBNull. An empty slot adds "0" if it comes first,
                            ' otherwise ",'0'".
                            For index = 0 To campos.Length - 1
                                If campos(index).Trim <> String.Empty Then
                                    ' IIf evaluates both branches, so dr(campos(index)) is read
                                    ' either way; a missing column throws here and the catch below
                                    ' handles it.
                                    mensaje &= IIf(mensaje.Trim = String.Empty, IIf(Not IsDBNull(dr(campos(index))) AndAlso dr(campos(index)) = True, "1", "0"), "," & IIf(Not IsDBNull(dr(campos(index))) AndAlso dr(campos(index)) = True, "1", "0"))
                                Else
                                    ' Example: slots "CAMPO17" and "CAMPO19" with True and DBNull
                                    ' give "1,0,'0','0','0'". A template with no configuration
                                    ' rows gives "0,'0','0','0','0'".
                                    mensaje &= IIf(mensaje.Trim = String.Empty, "0", ",'0'")
                                End If
                            Next

                            ' Each row runs as its own batch and transaction, so rows already
                            ' inserted stay in place when a later row fails.
                            sql = "SET NOCOUNT ON;"
                            sql += " SET XACT_ABORT ON;"
                            sql += " BEGIN TRY"
                            sql += " BEGIN TRANSACTION;"
                            sql += " SET ANSI_NULLS ON;"
                            sql += " SET QUOTED_IDENTIFIER ON;"
                            ' The ten values line up with the ten columns. The source row's TABNOM
                            ' goes into ENTERO1, the DSCNAL1 flag goes into ENTERO7, and DSCNAL is
                            ' set to an empty string. Quotes in CAMPO1 are doubled.
                            sql += " INSERT INTO " & sTablaRepVar & " (TABNOM,ENTERO1,CAMPO1,ENTERO2,ENTERO3,ENTERO4,ENTERO5,ENTERO6,ENTERO7,DSCNAL) VALUES (" & idReport & "," & dr("TABNOM") & ",'" & dr("CAMPO1").ToString.Trim.Replace("'", "''") & "'," & mensaje & "," & IIf(Not IsDBNull(dr("DSCNAL1")) AndAlso dr("DSCNAL1") = True, "1", "0") & ",''" & ")"
                            sql += "; COMMIT TRANSACTION;"
                            sql += " END TRY BEGIN CATCH IF @@TRANCOUNT > 0 ROLLBACK TRANSACTION;"
                            sql += " THROW; END CATCH"
                            DataAccess.SqlHelper.ExecuteNonQuery(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                        Next
                    Else
                        MessageBox.Show("No se encontró la tabla de variables del reporte.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Else
                MessageBox.Show("No hay préstamos a éste bloque, no se puede borrar", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al agregar campo para reporte en reporteImportacion.vb : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the table name held in BOOKENC for the 'CONFIG_REP_VAR' template, or an empty string
    ''' when it is missing or the lookup fails. Every caller checks for an empty name before
    ''' building SQL.
    ''' </summary>
    Public Shared Function getConfigReportVarTableName() As String
        Dim tableName As String = String.Empty
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                Dim dtDiccionarioTemplates As DataTable = DataAccess.SqlHelper.ExecuteDatatable("SELECT * FROM BOOKS_CONTROL WHERE TEMPLATE = 'CONFIG_REP_VAR'", [GLOBAL].CONFIG.CONN_STRING_BOOK)
                If dtDiccionarioTemplates IsNot Nothing AndAlso dtDiccionarioTemplates.Rows.Count > 0 AndAlso dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim <> String.Empty Then
                    tableName = dtDiccionarioTemplates.Rows(0)("BOOKENC").ToString.Trim()
                Else
                    tableName = String.Empty
                End If
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener el bloque de configuración en CLS_CONFIGIMPORTEXCEL.vb : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return tableName
    End Function
    ''' <summary>
    ''' Uses the object built from helpId to choose a table (TABNOM) and a key column (CAMPO1), then
    ''' returns the rows whose key column equals key. Returns Nothing when DESCRIP is blank, when
    ''' there is no connection or on error.
    ''' </summary>
    Public Shared Function getRecordByKey(helpId As Integer, key As String) As DataTable
        Try
            Dim helpObj = New CLS_TAB_EST(helpId)
            ' A blank DESCRIP is taken to mean that no help entry was loaded for this id, so no
            ' query is built.
            If helpObj.DESCRIP.Trim.Length = 0 Then
                Return Nothing
            End If

            Dim tabNom As String = helpObj.TABNOM
            Dim campo1 As String = helpObj.CAMPO1

            If [GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty Then
                ' Quotes in key are doubled and Nothing becomes an empty string. The table and
                ' column names come from the CLS_TAB_EST object and are inserted unquoted.
                Dim query As String = "SELECT * FROM " & tabNom & " WHERE " & campo1 & "='" & If(key, String.Empty).Replace("'", "''") & "';"
                Dim dt As DataTable = DataAccess.SqlHelper.ExecuteDatatable(query, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Return dt
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show("Error al obtener el record de CLS_CONFIGIMPORTEXCEL.getRecordbyKey : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the report-variable rows whose TABNOM equals Reportid, the same key used by
    ''' deletePrompts and the insert methods. Returns Nothing if the connection or table name is
    ''' missing, or if the query fails.
    ''' </summary>
    Public Shared Function getReportPrompts(ByVal Reportid As Integer) As DataTable
        Dim dtConfig As DataTable = Nothing
        Try
            If ([GLOBAL].CONFIG IsNot Nothing AndAlso [GLOBAL].CONFIG.CONN_STRING_BOOK <> String.Empty) Then
                Dim sTablaRepVar As String = CLS_CONFIGIMPORTEXCEL.getConfigReportVarTableName
                Dim sql As String
                If sTablaRepVar.Trim <> String.Empty Then
                    sql = "SELECT * FROM " & sTablaRepVar & " WHERE TABNOM=" & Reportid & " "
                    dtConfig = DataAccess.SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_BOOK)
                Else
                    MessageBox.Show("No se definió un nombre de tabla de las variables del reporte.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                MessageBox.Show("No hay una conexión definida para los libros", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show("Error al obtener la lista de prompts de un reporte : " & ex.TargetSite.Name & ", " & ex.Message, "Acceso a la Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dtConfig
    End Function

End Class
End Namespace
