Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace eBook
''' <summary>
''' Every database helper here builds its SQL as text, runs it through SqlHelper or SqlClient
''' against CONFIG.CONN_STRING_BOOK, and quotes text values with sqlEscape. Errors are shown in a
''' MessageBox instead of being passed to the caller; chkifTableExists is the one helper that also
''' rethrows.
''' </summary>
Public Module ModFunciones
    ''' <summary>
    ''' Key filter: it returns Keyascii to accept the key or 0 to reject it, and texto is the text
    ''' already typed. Digits and the comma pass the first check through InStr; the Select below can
    ''' then override that result.
    ''' </summary>
    Public Function SoloNumeros(ByVal Keyascii As Short, ByVal texto As String) As Short
        If InStr("1234567890,", Chr(Keyascii)) = 0 Then
            SoloNumeros = 0
        Else
            SoloNumeros = Keyascii
        End If
        ' Backspace (8) and Enter (13) are accepted after the list check. The comma is always
        ' accepted, even when texto already holds one.
        Select Case Keyascii
            Case 8
                SoloNumeros = Keyascii
            Case 13
                SoloNumeros = Keyascii
            ' Keyascii 46 is not in the allowed list, so it is accepted only while texto has no
            ' comma. With texto "125" the result is 46; with texto "12,5" InStr returns 3 and the
            ' result stays 0.
            Case 46
                If InStr(texto, ",") = 0 Then
                    SoloNumeros = Keyascii
                End If
        End Select
    End Function

    Public Function CaracteresPermitidos(ByVal texto As String) As String
        ' The format string has no placeholder, so String.Format returns it unchanged and the
        ' Space(1) argument has no effect. The allowed set is A to Z, Ñ and the space.
        Dim permitidos As String = String.Format("ABCDEFGHIJKLMNÑOPQRSTUVWXYZ ", Space(1))
        Dim resultado As String = String.Empty
        ' Walks the trimmed text one character at a time, using 1-based Mid positions, and keeps
        ' each character InStr finds in the allowed set; a non-zero position counts as True. Trim
        ' drops outer spaces while inner ones are kept, so " AB-1 C " gives "AB C". An empty
        ' string skips the loop and returns "".
        For idx As Integer = 1 To texto.Trim.Length
            If InStr(permitidos, Mid(texto.Trim, idx, 1)) Then
                resultado += Mid(texto.Trim, idx, 1)
            End If
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Compares FieldName against every entry of DataLayer.Functions.ReservedNames after trimming
    ''' and uppercasing both sides, so " select " matches "SELECT". It returns True on the first
    ''' match.
    ''' </summary>
    Public Function isReservedName(ByVal FieldName As String) As Boolean
        Try
            Dim rName As String
            'Check If Is Reserved Word
            For Each rName In DataLayer.Functions.ReservedNames
                If (rName.Trim.ToUpper = FieldName.Trim.ToUpper) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ' After the message the function ends with no Return, so the caller receives the
            ' Boolean default, False.
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal. Nothing comes
    ''' back as Nothing and an empty string comes back empty.
    ''' </summary>
    Public Function sqlEscape(ByVal s As String) As String
        Dim escaped As String = Nothing

        If Not s Is Nothing Then
            escaped = s

            Dim startidx = 0
            ' Each pass finds the next quote at or after startidx and inserts a second quote in
            ' front of it. The index then skips both quotes, so the pair is never scanned again;
            ' without the +2 the loop would keep finding the same quote. For "O'Neil": the quote
            ' is found at 1, the text becomes "O''Neil", startidx becomes 3, no further quote is
            ' found and the loop exits.
            Do
                'search for the first single quote from startidx
                startidx = escaped.IndexOf("'", startidx)

                'if nothing found, exit loop
                If startidx < 0 Then Exit Do

                'if single quote is found, prepend second one
                escaped = escaped.Insert(startidx, "'")

                'increment startidx by 2, one because of the character found by indexOf and one for the newly inserted character
                startidx = startidx + 2

            Loop
        End If

        Return escaped
    End Function

    ''' <summary>
    ''' Verifica la existencia de una tabla
    ''' </summary>
    Public Function chkifTableExists(ByVal table_name As String) As Boolean
        Try

            Dim strsql As String
            ' Counts INFORMATION_SCHEMA.TABLES rows with this name in any schema. A name present
            ' in several schemas gives a count above 1, which the > 0 test still treats as True.
            strsql = "SELECT count(1) FROM INFORMATION_SCHEMA.TABLES Where TABLE_NAME = '" & sqlEscape(table_name) & "'"
            Dim Count As Integer = SqlHelper.ExecuteScalar(strsql, CONFIG.CONN_STRING_BOOK)
            If Count > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Unlike the other helpers, it rethrows after showing the message, so the caller also
            ' sees the exception.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Valida si el encabezado del reporte existe, y lo actualiza con el de la licencia actual
    ''' </summary>
    Public Function reconstructEnc(ByVal sqlstatement As String, ByVal table_name As String, ByVal Book As CLS_BLOQUE) As Boolean
        ' Detecta las columnas del reporte
        Dim dtEnc As New DataTable
        ' Cn is declared outside the Try blocks so the Finally can dispose it on every exit path,
        ' including the early Return False.
        Dim Cn As SqlClient.SqlConnection = Nothing
        Try
            Dim SQL As String
            Dim Dcmd As SqlClient.SqlCommand
            Dim dtAdapter As SqlClient.SqlDataAdapter

            ' Mantiene las columnas seleccionadas en el reporte
            SQL = "Alter Table " & table_name & " Drop Column ALL_SELECT_BOOK_" & table_name
            ' Runs before the table is rebuilt. If this ALTER fails, the outer Catch shows the
            ' error and the function returns False without running any later step.
            SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)

            ' Splits the uppercased statement at the first "FROM" and inserts INTO table_name
            ' there. WHERE 1 = 0 copies the column layout but no rows. For "Select Cod, Nom From
            ' Clientes" and table REP1, InStr gives 17, and the result is "SELECT COD, NOM  INTO
            ' REP1 FROM CLIENTES WHERE 1 = 0". The whole statement is uppercased, but table_name
            ' keeps the case it was given. With no FROM, InStr returns 0 and Mid gets a length of
            ' -1, which throws into the outer Catch.
            SQL = Mid(sqlstatement.Trim.ToUpper, 1, InStr(sqlstatement.Trim.ToUpper, "FROM") - 1) & " INTO " & table_name & " " & Mid(sqlstatement.Trim.ToUpper, InStr(sqlstatement.Trim.ToUpper, "FROM")) & " WHERE 1 = 0"
            dtEnc.Clear()

            ' Detecta las columnas del reporte
            Try
                Cn = New SqlClient.SqlConnection(CONFIG.CONN_STRING_BOOK)
                Cn.Open()
                Dcmd = New SqlClient.SqlCommand
                Dcmd.Connection = Cn
                ' The timeout is in seconds and also applies later, when Dcmd is reused for the
                ' ALTER TABLE ADD.
                Dcmd.CommandTimeout = 999
                Dcmd.CommandText = SQL
                dtAdapter = New SqlClient.SqlDataAdapter(Dcmd)
                ' Fill is used only to run the statement; SELECT ... INTO sends no result set
                ' back, so dtEnc stays empty.
                dtAdapter.Fill(dtEnc)
            Catch ex As Exception
                MessageBox.Show("Error en: " & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' The Finally block still runs, so Cn is disposed even on this early return.
                Return False
            End Try

            ' verica las columnas del reporte
            SQL = "select COLUMN_NAME, DATA_TYPE from INFORMATION_SCHEMA.columns Where table_name ='" & sqlEscape(table_name) & "'"
            ' dtEnc is replaced by the column list of table_name. Only the first row it returns is
            ' used in the steps below.
            dtEnc = SqlHelper.ExecuteDatatable(SQL, CONFIG.CONN_STRING_BOOK)
            If Not dtEnc Is Nothing AndAlso dtEnc.Rows.Count > 0 Then
                ' Lo convierte en V_ para que asi pueda aceptar nombres numericos, como Char(6) para que soporte la redaccion de contratos 9999
                SQL = "ALTER TABLE " & table_name & " ADD V_" & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & " CHAR(6)"
                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
                SQL = "UPDATE " & table_name & " SET V_" & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & " = " & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & ""
                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
                SQL = "ALTER TABLE " & table_name & " DROP COLUMN " & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & " "
                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
                ' Lo inicializa
                SQL = "Update " & table_name & " SET V_" & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & " = '1' WHERE V_" & dtEnc.Rows(0)("COLUMN_NAME").ToString.Trim & " IS NULL"
                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
            End If

            ' Detecta las columnas del reporte
            SQL = "ALTER TABLE " & table_name & " ADD " & Book.sqlCamposENC & ""

            ' Dcmd is set only inside the inner Try, so reaching this line means it exists and is
            ' still bound to the open Cn.
            Dcmd.CommandText = SQL
            dtAdapter = New SqlClient.SqlDataAdapter(Dcmd)

            dtEnc.Clear()
            ' As before, Fill only executes the ALTER TABLE; dtEnc is cleared first and receives
            ' no rows.
            dtAdapter.Fill(dtEnc)

            ' verica la licencia
            Dim LicCode, LicSerial As String
            LicCode = CONFIG.LicenseCode
            LicSerial = CONFIG.LicenseSerial

            ' Or does not short-circuit, so every comparison is evaluated even when the first one
            ' matches. The extra columns are added only for these CONFIG values.
            If ((LicCode = 82202 And LicSerial = "250713TE") Or CONFIG.ProjectCode = 95230) Then
                ' Adds seven nvarchar columns, each name ending in _ plus table_name so it is
                ' specific to this report table.
                SQL = "ALTER TABLE " & table_name & " ADD PAS_WELRAVIA_" & table_name & " [nvarchar](50), PHONE_REPORT_" & table_name & " [nvarchar](20)," & _
                        " MAIL_REPORT_" & table_name & " [nvarchar](75), ADD_REPORT_" & table_name & " [nvarchar](150)," & _
                        " CH_CONTRAT_" & table_name & " [nvarchar](18), CH_INMUEBL_" & table_name & " [nvarchar](18)"
                SQL = SQL & ", CH_PROSPEC_" & table_name & " [nvarchar](18);"

                SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
            End If

            ' Actualiza el encabezado del Bloque escogido en cada reporte
            SQL = "UPDATE " & table_name & " SET CVE_BLOQ = " & CStr(Book.CVE_BLOQ) & ", BOOK_USER = '" & sqlEscape(gUsuario.Iniciales) & "'"
            SqlHelper.ExecuteNonQuery(SQL, CONFIG.CONN_STRING_BOOK)
            Return True
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            ' Cn is disposed on success, on the early Return False and after any caught error.
            If Cn IsNot Nothing Then Cn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' CONFIG.Read runs before the three copies, so they take the values present after reading. If
    ''' any step throws, the message is shown and the remaining assignments are skipped.
    ''' </summary>
    Public Sub inicializaConfig()
        Try
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.WelraviaConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            ' CONN_STRING_BOOK, the connection every book helper in this module uses, receives
            ' SystemConnectionString.
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the dialog's QueryResult or an empty string. The form is built before the Try, so
    ''' the Finally can dispose it even when it is never shown.
    ''' </summary>
    Public Function ModifyQuery(ByVal ReportQuery As String, ByVal ReportChain As String, ByVal dtReport As DataTable) As String
        Dim _frm As New frmRemplaceBooksinWS(ReportQuery, ReportChain, dtReport)
        Dim strQueryResult As String = String.Empty
        Try
            ' The dialog is shown only when the table has rows and the first row's ViewResult is a
            ' real Boolean equal to True. A DBNull fails the GetType check. AndAlso stops before
            ' Rows(0) on a Nothing or empty table. A missing ViewResult column throws into the
            ' Catch, and the result stays empty.
            Dim ViewResult As Boolean = dtReport IsNot Nothing AndAlso dtReport.Rows.Count > 0 AndAlso GetType(Boolean).Equals(dtReport.Rows(0)("ViewResult").GetType()) AndAlso dtReport.Rows(0)("ViewResult") = True
            If (ViewResult) Then
                _frm.ShowDialog()
                ' A cancelled selection or an empty QueryResult both leave strQueryResult as "".
                If (_frm.SeleccionOk AndAlso _frm.QueryResult <> String.Empty) Then
                    strQueryResult = _frm.QueryResult
                End If
            Else
                strQueryResult = String.Empty
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.TargetSite.Name & vbCrLf & ex.Message, "Error del Sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            _frm.Dispose()
        End Try
        Return strQueryResult
    End Function

    ''' <summary>
    ''' Inserta las passwords con llave
    ''' </summary>
    Public Sub insertTabPassBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        ' Inserts one row per DataTable row, tagged with bookCode and the current user's initials,
        ' then sets FOLIO_DISPONIBLE for the book.
        Dim sql As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD,TIT_ACCP,ULT_ANO,ULT_MES,CVE_PROY,CVE_ETAPA,TIP_BLQ,PRIMER_NOMBRE,PRECIO"
        Try
            ' An empty table does nothing. Each INSERT runs as its own call with no transaction,
            ' so the rows inserted before an error stay in the table. A Nothing table throws into
            ' the Catch.
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)

                    ' Every value is trimmed, escaped and sent as a quoted string, including
                    ' PRECIO and the year and month fields; only BOOK_CODE is sent unquoted.
                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & _
                            CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("TIT_ACCP").ToString.Trim) & "','" & _
                            sqlEscape(row("ULT_ANO").ToString.Trim) & "','" & sqlEscape(row("ULT_MES").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "','" & sqlEscape(row("CVE_ETAPA").ToString.Trim) & "','" & _
                            sqlEscape(row("TIP_BLQ").ToString.Trim) & "','" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "','" & sqlEscape(row("PRECIO").ToString.Trim) & "')"
                    SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
                Next
                ' The count covers every row of the book, including rows that were already there.
                ' For example, 3 rows with bookCode 7 give "UPDATE t SET FOLIO_DISPONIBLE = 3
                ' WHERE BOOK_CODE = 7".
                sql = "UPDATE " & tableName & " SET FOLIO_DISPONIBLE = " & CStr(dtTabPass.Rows.Count) & " WHERE BOOK_CODE = " & CStr(bookCode) & ""
                ' Actualiza los folios disponibles para pdf's
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

    ''' <summary>
    ''' Inserta las passwords llave puesta
    ''' </summary>
    Public Sub insertTabPuessBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        ' Same flow as insertTabPassBook, but with only four data columns.
        Dim sql As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD,PRIMER_NOMBRE,PRECIO,CVE_PROY"
        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)

                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & _
                            CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "','" & _
                            sqlEscape(row("PRECIO").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "')"
                    SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
                Next
                sql = "UPDATE " & tableName & " SET FOLIO_DISPONIBLE = " & CStr(dtTabPass.Rows.Count) & " WHERE BOOK_CODE = " & CStr(bookCode) & ""
                ' Actualiza los folios disponibles para pdf's
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

    ''' <summary>
    ''' Actualiza las passwords con llave
    ''' </summary>
    Public Sub updateTabPassBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        ' For each row it sends one batch that updates the row with the same PES_COD or inserts it
        ' if there is none, then blanks REP_CONTRAT_BOOK for the whole book. Unlike the insert
        ' helpers, it does not touch FOLIO_DISPONIBLE.
        Dim sql, sqlHystory As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD,TIT_ACCP,ULT_ANO,ULT_MES,CVE_PROY,CVE_ETAPA,TIP_BLQ,PRIMER_NOMBRE,PRECIO,NITPROP"
        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)

                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & _
                            CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("TIT_ACCP").ToString.Trim) & "','" & _
                            sqlEscape(row("ULT_ANO").ToString.Trim) & "','" & sqlEscape(row("ULT_MES").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "','" & sqlEscape(row("CVE_ETAPA").ToString.Trim) & "','" & _
                            sqlEscape(row("TIP_BLQ").ToString.Trim) & "','" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "','" & sqlEscape(row("PRECIO").ToString.Trim) & "','" & sqlEscape(row("NITPROP").ToString.Trim) & "')"
                    ' The EXISTS test and the UPDATE match on PES_COD alone, not BOOK_CODE, so an
                    ' existing row keeps its own BOOK_CODE. The closing REP_CONTRAT_BOOK update
                    ' runs again on every iteration.
                    sqlHystory = "IF EXISTS (SELECT 1 FROM " & tableName & " WHERE PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "') UPDATE " & tableName & " SET BOOK_USER_CODE = '" & sqlEscape(gUsuario.Iniciales) & _
                                 "', TIT_ACCP = '" & sqlEscape(row("TIT_ACCP").ToString.Trim) & "', ULT_ANO = '" & sqlEscape(row("ULT_ANO").ToString.Trim) & "', ULT_MES = '" & sqlEscape(row("ULT_MES").ToString.Trim) & _
                                 "', CVE_PROY = '" & sqlEscape(row("CVE_PROY").ToString.Trim) & "', CVE_ETAPA = '" & sqlEscape(row("CVE_ETAPA").ToString.Trim) & "', TIP_BLQ = '" & sqlEscape(row("TIP_BLQ").ToString.Trim) & _
                                 "', PRIMER_NOMBRE = '" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "', PRECIO = '" & sqlEscape(row("PRECIO").ToString.Trim) & "', NITPROP = '" & sqlEscape(row("NITPROP").ToString.Trim) & _
                                 "' WHERE PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "'; IF NOT EXISTS (SELECT 1 FROM " & tableName & " WHERE PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "') " & sql & _
                                 "; UPDATE " & tableName & " SET REP_CONTRAT_BOOK = ' ' WHERE BOOK_CODE = " & CStr(bookCode) & ""
                    SqlHelper.ExecuteNonQuery(sqlHystory, CONFIG.CONN_STRING_BOOK)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

    ''' <summary>
    ''' Actualiza las passwords llave puesta
    ''' </summary>
    Public Sub updateTabPuessBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        ' Upsert by PES_COD, with the same batch shape as updateTabPassBook but only four data
        ' columns.
        Dim sql, sqlHystory As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD,PRIMER_NOMBRE,PRECIO,CVE_PROY"
        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)

                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & _
                            CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "','" & _
                            sqlEscape(row("PRECIO").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "')"
                    ' The SET clause writes PES_COD to the same value it is matched on, so that
                    ' column does not change.
                    sqlHystory = "IF EXISTS (SELECT 1 FROM " & tableName & " WHERE PES_COD='" & sqlEscape(row("PES_COD").ToString.Trim) & "') UPDATE " & tableName & " SET BOOK_USER_CODE = '" & sqlEscape(gUsuario.Iniciales) & _
                                 "', PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "', PRIMER_NOMBRE = '" & sqlEscape(row("PRIMER_NOMBRE").ToString.Trim) & "', PRECIO = '" & sqlEscape(row("PRECIO").ToString.Trim) & _
                                 "', CVE_PROY = '" & sqlEscape(row("CVE_PROY").ToString.Trim) & "' WHERE PES_COD='" & sqlEscape(row("PES_COD").ToString.Trim) & _
                                 "'; IF NOT EXISTS (SELECT 1 FROM " & tableName & " WHERE PES_COD='" & sqlEscape(row("PES_COD").ToString.Trim) & "') " & sql & _
                                 "; UPDATE " & tableName & " SET REP_CONTRAT_BOOK = ' ' WHERE BOOK_CODE = " & CStr(bookCode) & ""
                    SqlHelper.ExecuteNonQuery(sqlHystory, CONFIG.CONN_STRING_BOOK)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes, for each DataTable row, every table row with its PES_COD. An empty table does
    ''' nothing.
    ''' </summary>
    Public Sub DeleteTabPassBook(ByVal dtTabPass As DataTable, ByVal tableName As String)
        Dim iReadrow, iBteachStep As Integer
        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Borra los contenidos del dtTabPass -------------'
                iBteachStep = dtTabPass.Rows.Count
                For iReadrow = 1 To iBteachStep
                    Dim sql As String
                    Dim row As DataRow = dtTabPass.Rows(iReadrow - 1)

                    ' No BOOK_CODE filter is applied, so matching rows of every book are removed.
                    sql = "DELETE FROM " & tableName & " WHERE PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "'"
                    SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Borrar PassBook")
        End Try
    End Sub

    '#################################################################################
    ' Basado en las passwords del passbook se crean los groupos 
    '#################################################################################

    Public Sub insertGroupsBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        ' Same insert-then-count flow as insertTabPassBook, with PESOS and TASA sent as quoted
        ' strings.
        Dim sql As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD,PESOS,TASA,CVE_PROY"

        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)
                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & _
                                sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("PESOS").ToString.Trim) & "','" & sqlEscape(row("TASA").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "')"
                    SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
                Next
                ' FOLIO_DISPONIBLE is set to the number of rows passed in, for every row carrying
                ' this BOOK_CODE.
                sql = "UPDATE " & tableName & " SET FOLIO_DISPONIBLE = " & CStr(dtTabPass.Rows.Count) & " WHERE BOOK_CODE = " & CStr(bookCode) & ""
                SqlHelper.ExecuteNonQuery(sql, CONFIG.CONN_STRING_BOOK)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

    ''' <summary>
    ''' Upsert by PES_COD with the same batch shape as updateTabPuessBook. Each batch ends by
    ''' blanking REP_CONTRAT_BOOK for the book.
    ''' </summary>
    Public Sub updateGroupsBook(ByVal dtTabPass As DataTable, ByVal tableName As String, ByVal bookCode As Integer)
        Dim sql, sqlHystory As String
        Dim row As DataRow
        Dim Readidx, ButeachStep As Integer
        Dim NumFields = "PES_COD, PESOS, TASA, CVE_PROY"
        Try
            If dtTabPass.Rows.Count > 0 Then
                ' ------------ Agrega los contenidos del dtTabPass -------------'
                ButeachStep = dtTabPass.Rows.Count
                For Readidx = 1 To ButeachStep
                    row = dtTabPass.Rows(Readidx - 1)
                    sql = "INSERT INTO " & tableName & "(BOOK_CODE,BOOK_USER_CODE," & NumFields & ") VALUES (" & CStr(bookCode) & ",'" & sqlEscape(gUsuario.Iniciales) & "','" & _
                                sqlEscape(row("PES_COD").ToString.Trim) & "','" & sqlEscape(row("PESOS").ToString.Trim) & "','" & sqlEscape(row("TASA").ToString.Trim) & "','" & sqlEscape(row("CVE_PROY").ToString.Trim) & "')"
                    ' The match ignores BOOK_CODE, so a PES_COD already stored under another book
                    ' is updated in place rather than inserted again.
                    sqlHystory = "IF EXISTS (SELECT 1 FROM " & tableName & " WHERE  PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "') UPDATE " & tableName & " SET BOOK_USER_CODE = '" & sqlEscape(gUsuario.Iniciales) & _
                                 "', PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "', PESOS = '" & sqlEscape(row("PESOS").ToString.Trim) & "', TASA = '" & sqlEscape(row("TASA").ToString.Trim) & _
                                 "', CVE_PROY = '" & sqlEscape(row("CVE_PROY").ToString.Trim) & "' WHERE  PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & _
                                 "'; IF NOT EXISTS (SELECT 1 FROM " & tableName & " WHERE  PES_COD = '" & sqlEscape(row("PES_COD").ToString.Trim) & "') " & sql & _
                                 "; UPDATE " & tableName & " SET REP_CONTRAT_BOOK = ' ' WHERE BOOK_CODE = " & CStr(bookCode) & ""
                    SqlHelper.ExecuteNonQuery(sqlHystory, CONFIG.CONN_STRING_BOOK)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error en: " & ex.Message, "Adicionar PassBook")
        End Try
    End Sub

End Module

End Namespace
