Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.Funciones
Imports LORVAVEX.EVRERA

Namespace eBOOK.DataLayer.DefaultBooks

    ''' <summary>
    ''' Data-access class for poliza detail lines of one book. It reads balances and lookups with
    ''' single scalar or table queries, and it writes lines by building INSERT and UPDATE text that
    ''' runs inside one transaction. The book's header table is chosen when the object is
    ''' constructed.
    ''' </summary>
    Public Class CLS_PolizaDAL

        ''' <summary>
        ''' Default book name. Every constructor assigns it first, so it stays in place when no book
        ''' lookup replaces it.
        ''' </summary>
        Public Const ePolizaBookName As String = "ePoliza"
        ''' <summary>
        ''' Default header table. Insert, Update and ActualizaPolizasExistentes write to
        ''' HeaderTableName, so this is their target unless a book lookup overrides it.
        ''' </summary>
        Public Const ePolizaHeaderTableName As String = "ePoliza"

        ''' <summary>
        ''' Builds the object for a book known by its numeric id. The defaults are set first, and a
        ''' lookup runs only for a positive id. An id of zero or less keeps the default "ePoliza"
        ''' name and table.
        ''' </summary>
        Public Sub New(ByVal pIdBookPolizas As Integer)
            Me.BookName = CLS_PolizaDAL.ePolizaBookName
            Me.HeaderTableName = CLS_PolizaDAL.ePolizaHeaderTableName
            Me.IdBookPolizas = pIdBookPolizas
            ' The connection string is copied from the global configuration only when that
            ' configuration exists and holds a non-empty value. Otherwise ConnectionString stays
            ' Nothing until a caller sets it.
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso _
                    Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If

            ' The lookup uses the connection string resolved just above, so the configuration
            ' check must run before this point. The book's Name and HeaderTableName then replace
            ' the defaults.
            If (IdBookPolizas > 0) Then
                Dim ConfBloq As New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
                Dim _Book As CLS_BookInfo = ConfBloq.GetBook(IdBookPolizas)
                Me.BookName = _Book.Name
                Me.HeaderTableName = _Book.HeaderTableName
            End If
        End Sub

        ''' <summary>
        ''' Builds the object for a book known by its name. BookName always becomes the given name
        ''' when that name is non-empty. The id and table come from the lookup only when a book is
        ''' found.
        ''' </summary>
        Public Sub New(ByVal PolizasBookName As String)
            Me.BookName = CLS_PolizaDAL.ePolizaBookName
            Me.HeaderTableName = CLS_PolizaDAL.ePolizaHeaderTableName
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso _
                    Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
            ' A Nothing or empty name skips the lookup entirely. The object then keeps the default
            ' name, the default table and IdBookPolizas = 0.
            If Not String.IsNullOrEmpty(PolizasBookName) Then
                Dim ConfBloq As New CLS_Conf_Bloq() With {.ConnectionString = ConnectionString}
                If PolizasBookName.IndexOf("ePoliza") > -1 Then
                    PolizasBookName = String.Format("{0}", PolizasBookName)
                End If
                ' The lookup may return Nothing. In that case IdBookPolizas stays 0 and
                ' HeaderTableName keeps the default, while BookName still holds the unmatched
                ' name.
                Dim BookInfo As CLS_BookInfo = ConfBloq.GetBook(PolizasBookName)
                Me.BookName = PolizasBookName
                If (BookInfo IsNot Nothing) Then
                    Me.IdBookPolizas = BookInfo.Id
                    Me.HeaderTableName = BookInfo.HeaderTableName
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parameterless form that uses the default book and table with no lookup. IdBookPolizas
        ''' stays 0, which is the value Insert then writes for the book.
        ''' </summary>
        Public Sub New()
            Me.BookName = CLS_PolizaDAL.ePolizaBookName
            Me.HeaderTableName = CLS_PolizaDAL.ePolizaHeaderTableName
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso _
                    Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Used by every query method, and passed to the book-lookup and folio helpers. It must be
        ''' set before any call that reaches the database.
        ''' </summary>
        Public Property ConnectionString As String
        ''' <summary>
        ''' Written as a quoted value into each INSERT that Insert builds. It is set from the
        ''' constructor argument or from the book lookup.
        ''' </summary>
        Public Property IdBookPolizas As Integer
        Public Property BookName As String
        ''' <summary>
        ''' Table name placed directly into the INSERT and UPDATE text and into the idGuardata reset
        ''' statements.
        ''' </summary>
        Public Property HeaderTableName As String

        ''' <summary>
        ''' Returns the summed absolute balance for one client account and reference. Nothing
        ''' arguments are treated as empty strings, and single quotes are doubled before being
        ''' placed in the literal.
        ''' </summary>
        Public Function GetSaldoFactura(ByVal CveCtaCliente As String, ByVal NumeroReferencia As String) As Decimal
            Dim Result As Decimal
            ' ABS is applied before SUM, so credit and debit balances add up instead of
            ' cancelling. For example, rows of -40 and 60 give 100, not 20.
            Dim sql As String = String.Format(
                "SELECT SUM(ABS(eBbalance_sp)) saldo FROM Saldo WHERE ctaClie='{0}' AND refer='{1}'",
                            If(CveCtaCliente, String.Empty).Replace("'", "''"), If(NumeroReferencia, String.Empty).Replace("'", "''"))
            Dim SaldoTmp As Object = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
            ' A Nothing or non-numeric scalar leaves Result at its default of 0. The caller
            ' therefore cannot tell "no balance" apart from a real zero.
            If (SaldoTmp IsNot Nothing) Then
                If IsNumeric(SaldoTmp) Then
                    Result = CDec(SaldoTmp)
                End If
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Returns the polizaN of a poliza other than PolizaAIgnorar whose detail row in eB_umacs
        ''' carries the given UUID. Both inputs are quote-doubled, and Nothing becomes an empty
        ''' string.
        ''' </summary>
        Public Function GetPolizaDelUUID(ByVal PolizaAIgnorar As String, _
                                        ByVal UUID As String) As String
            Dim Result As String
            ' The join links each header polizaN to the detail polliz column. The <> filter
            ' excludes the poliza being edited, so a match means the UUID appears under another
            ' poliza. Only the first row's value comes back from the scalar call.
            Dim sql As String = String.Format("SELECT eB_umas.polizaN FROM eB_umas INNER JOIN eB_umacs on eB_umas.polizaN=eB_umacs.polliz WHERE eB_umas.polizaN<>'{0}' AND eB_umacs.UUID_SYS08='{1}'", If(PolizaAIgnorar, String.Empty).Replace("'", "''"), If(UUID, String.Empty).Replace("'", "''"))
            Result = SqlHelper.ExecuteScalar(sql, Me.ConnectionString)
            Return Result
        End Function

        ''' <summary>
        ''' Returns the raw DataTable result, typed as Object, for rows of the named table in one
        ''' process year and month that belong to an XML group (idGrupoXMLs &gt; 0).
        ''' </summary>
        Public Function getPolizasInvert(tableName As String, anio As Integer, mes As Integer)
            Dim Result As Object
            ' WITH(NOLOCK) lets the read proceed without waiting on locks held by other writers,
            ' so it can see rows from uncommitted transactions. The table name is placed as given,
            ' while year and month are formatted as plain integers.
            Dim sql As String = String.Format("select * from {0} with(nolock) where idGrupoXMLs>0 AND anoProcesoSiinactiva={1} AND mesProcesoSiinactiva={2} ", tableName, anio, mes)
            Result = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
            Return Result
        End Function

        ''' <summary>
        ''' Saves a set of lines as one poliza on its own connection. Folio assignment, the reset of
        ''' existing lines and the inserts and updates all share one serializable transaction. The
        ''' method returns the new folio, or an empty string when the lines already had one.
        ''' </summary>
        Public Function Save(ByVal DetalleDePoliza As List(Of CLS_PolizaInfo),
                             Optional ByVal PolizasExistentes As List(Of CLS_PolizaInfo) = Nothing) As String
            Dim Result As String = String.Empty
            Using Conn As New SqlConnection(Me.ConnectionString)
                Dim Comm As New SqlCommand
                Conn.Open()
                ' Serializable isolation holds range locks until commit. This keeps the folio
                ' read-or-create and the following writes consistent with other concurrent saves.
                Dim Trans As SqlTransaction = Conn.BeginTransaction(IsolationLevel.Serializable)
                Try
                    ' Folio generation runs only when no line has a positive FolioPoliza. A single
                    ' line with a folio skips it for the whole set. A Nothing or empty list also
                    ' reaches this branch and fails at DetalleDePoliza(0), which rolls back
                    ' through the Catch.
                    Dim RegUsoFolio As Boolean = Not RegistrosTienenFolioPoliza(DetalleDePoliza)
                    If RegUsoFolio Then
                        Dim MatriculaDal As New DataLayer.InternalBooks.CLS_MatriculaDal

                        MatriculaDal.ConnectionString = ConnectionString
                        Dim sqlFolios As String = "{0}{2}{1}"
                        ' The folio key is formatted in the order IdCapturaContable, month,
                        ' two-digit year. For example, IdCapturaContable 15, MesProceso 3 and an
                        ' AnioProceso ending in 24 give "150324". IdCapturaContable 0 drops the
                        ' prefix and gives "0324". AnioProceso.ToString.Substring(2) assumes the
                        ' year has at least two digits.
                        Dim script As String = String.Format(sqlFolios, IIf(DetalleDePoliza(0).IdCapturaContable > 0, DetalleDePoliza(0).IdCapturaContable, String.Empty), DetalleDePoliza(0).AnioProceso.ToString.Substring(2), IIf(DetalleDePoliza(0).MesProceso < 10, "0" & DetalleDePoliza(0).MesProceso.ToString, DetalleDePoliza(0).MesProceso.ToString()))
                        ' The folio script runs on the same connection and transaction. A rollback
                        ' therefore also undoes any folio it created.
                        Using OrmComm As New SqlCommand(MatriculaDal.GetOrCreateFolioScript(script), Conn, Trans)
                            Result = OrmComm.ExecuteScalar()
                        End Using
                        ' Every line receives the same folio before Insert or Update serialize
                        ' them, so all rows of this poliza share one FolioPoliza.
                        For Each PolizaDetalleInfoDef As CLS_PolizaInfo In DetalleDePoliza
                            PolizaDetalleInfoDef.FolioPoliza = Result
                        Next
                    End If
                    ' The idGuardata reset for previously linked lines runs inside the transaction
                    ' and before the new rows are written. ActualizaPolizasExistentes returns an
                    ' empty string for an empty list, which the Count test avoids sending.
                    If PolizasExistentes IsNot Nothing AndAlso PolizasExistentes.Count > 0 Then
                        Using Comm1 As New SqlCommand(ActualizaPolizasExistentes(PolizasExistentes), Conn, Trans)
                            Comm1.ExecuteScalar()
                        End Using
                    End If

                    ' All statements are batched into one text and sent in a single command. The
                    ' counter i numbers only new rows.
                    Dim sb As New System.Text.StringBuilder
                    Dim i As Integer = 1

                    ' When validation returns False, no statements are appended. Validation can
                    ' also throw, and that exception is rolled back by the Catch below.
                    If PolizaEsValida(DetalleDePoliza) Then
                        For Each PolizaDetalleInfoDef As CLS_PolizaInfo In DetalleDePoliza
                            ' Id = 0 marks a new row. New rows get consecutive movement numbers
                            ' starting at 1, and existing rows keep theirs. For lines with Ids 0,
                            ' 9 and 0, the two inserts get NumMovto 1 and 2.
                            If PolizaDetalleInfoDef.Id = 0 Then
                                sb.AppendLine(Insert(PolizaDetalleInfoDef, i))
                                i += 1
                            Else
                                sb.AppendLine(Update(PolizaDetalleInfoDef))
                            End If
                        Next
                    End If

                    Comm.Transaction = Trans
                    Comm.CommandText = CommandType.Text
                    Comm.CommandText = sb.ToString()
                    Comm.Connection = Conn
                    Comm.ExecuteNonQuery()
                    ' The commit happens only after the folio, the reset and the batch have all
                    ' succeeded, so the poliza is written completely or not at all.
                    Trans.Commit()
                Catch ex As Exception
                    ' On any failure the whole transaction is rolled back. The new exception keeps
                    ' only the original message, behind a fixed prefix.
                    Trans.Rollback()
                    Throw New Exception(String.Format("Error al guardar el detalle de la poliza" & vbCrLf & "{0}", ex.Message))
                Finally
                    ' The transaction is disposed before the connection closes. The Using block
                    ' then disposes the connection.
                    Trans.Dispose()
                    Conn.Close()
                End Try
            End Using

            Return Result
        End Function

        ''' <summary>
        ''' Saves the lines through a caller-owned transaction wrapper. Unlike the other overload,
        ''' validation runs first, no existing lines are reset, and the commit is left to the
        ''' caller.
        ''' </summary>
        Public Function Save(ByVal DetalleDePoliza As List(Of CLS_PolizaInfo), Transaction As CLS_SqlCommandWithTransaction) As String
            Dim Result As String = String.Empty
            Try
                ' An invalid set raises the exception below. That exception is caught by this
                ' method's own Catch, which rolls back the caller's transaction and wraps the
                ' message a second time.
                If PolizaEsValida(DetalleDePoliza) Then
                    ' This uses the same rule as the other overload: any line with a positive
                    ' FolioPoliza means no new folio is requested.
                    Dim RegUsoFolio As Boolean = Not RegistrosTienenFolioPoliza(DetalleDePoliza)
                    If RegUsoFolio Then
                        Dim MatriculaDal As New DataLayer.InternalBooks.CLS_MatriculaDal

                        MatriculaDal.ConnectionString = ConnectionString
                        Dim sqlFolios As String = "{0}{2}{1}"
                        ' The folio key is built exactly as in the connection-based overload:
                        ' capture id, zero-padded month, and the last two digits of the year.
                        Dim script As String = String.Format(sqlFolios, IIf(DetalleDePoliza(0).IdCapturaContable > 0, DetalleDePoliza(0).IdCapturaContable, String.Empty), DetalleDePoliza(0).AnioProceso.ToString.Substring(2), IIf(DetalleDePoliza(0).MesProceso < 10, "0" & DetalleDePoliza(0).MesProceso.ToString, DetalleDePoliza(0).MesProceso.ToString()))
                        ' The folio script runs through the shared transaction, so it commits or
                        ' rolls back together with whatever else the caller has done on it.
                        Result = Transaction.ExecuteScalar(MatriculaDal.GetOrCreateFolioScript(script))
                        For Each PolizaDetalleInfoDef As CLS_PolizaInfo In DetalleDePoliza
                            PolizaDetalleInfoDef.FolioPoliza = Result
                        Next
                    End If

                    Dim sb As New System.Text.StringBuilder
                    Dim i As Integer = 1

                    ' Lines with Id = 0 become INSERTs numbered from 1, and every other line
                    ' becomes an UPDATE keyed by its Id.
                    For Each PolizaDetalleInfoDef As CLS_PolizaInfo In DetalleDePoliza

                        If PolizaDetalleInfoDef.Id = 0 Then
                            sb.AppendLine(Insert(PolizaDetalleInfoDef, i))
                            i += 1
                        Else
                            sb.AppendLine(Update(PolizaDetalleInfoDef))
                        End If
                    Next
                    ' The whole batch is sent in one call. Its result is ignored, and Result keeps
                    ' the folio or stays empty.
                    Transaction.ExecuteScalar(sb.ToString)
                Else
                    Throw New Exception("La poliza no es valida.")
                End If

            Catch ex As Exception
                ' The rollback acts on the caller's transaction, so the caller's earlier work in
                ' it is undone as well.
                Transaction.RollBackTransaction()
                Throw New Exception(String.Format("Error al guardar el detalle de la poliza" & vbCrLf & "{0}", ex.Message))
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Builds the INSERT text for one line. NumeroDemovimiento is the movement number that Save
        ''' assigns to new rows, and it is written into the NumMovto position.
        ''' </summary>
        Public Function Insert(ByVal PolizaDetalleInfo As CLS_PolizaInfo,
                               ByVal NumeroDemovimiento As Integer) As String

            ' The column list is assembled from the literal names in the format calls below. Their
            ' order must match the value pieces built in sbValues.
            Dim sb As String = String.Empty

            sb += String.Format("{0}{1}{2}{3}", {"idCapturaContable", "PeriodoProceso", "MesSinfExport", "Modifico"})
            sb += String.Format("{0}{1}{2})", "IdProcesoImportacion", "Paridad", "CopaConceptoServicio")

            sb += String.Format("{0}{1}{2}{3}{4}",
                                {"CveEmpresa", "CveBusqueda1", "CveBusqueda2", "Estatus", "CveCtaContable"})

            sb += String.Format("{0}{1}{2}{3}{4}",
                                {"CveDepartamento", "SerieReferencia", "EstatusDet",
                                 "TipoMovimiento", "CveFlujo"})

            sb += String.Format("{0}{1}{2}{3}",
                                {"rfcXML", "versPoliza", "Moneda", "DescripCuenta"})

            sb += String.Format("{0}{1}{2}{3}{4}",
                                {"ReferenciaMovto", "ReferPoliza", "UUIDxml",
                                 "FechaPoliza", "FechaMovto"})

            sb += String.Format("{0}{1}{2}{3}{4}",
                                {"FechaDocumento", "FolioPoliza", "NumPoliza",
                                 "IdCapturaContable", "NumMovto"})

            sb += String.Format("{0}{1}{2}{3}{4}",
                                {"Cargo", "Credito", "NumReferencia",
                                 "MesProceso", "AnioProceso"})

            sb += String.Format("{0}{1}{2}{3}{4}",
                               {"MesSinfExport", "INV_TipoDoc", "INV_NoDoc", "INV_IdSupplier",
                                 "idGuardata"})

            sb += String.Format("{0}{1}{2}{3}{4}))",
                               {"MontoXML", "idGrupoXMLs", "idProcesoImportacion",
                                 "Paridad", "CopaConceptoServicio"})

            Dim sbValues As String = String.Empty

            ' The leading values are IdBookPolizas in quotes, the literal 7, and the current
            ' user's initials taken from the global user object.
            sbValues += String.Format("{0}{1}{0},{0}{2}{0},{0}'{3}')",
                {"'", IdBookPolizas, "7", PROCNASA.GLOBAL.gUsuario.Iniciales})

            sbValues += String.Format("{0}{1}{2})", "0", "0", "'")

            ' Each text field is written as a quoted, escaped literal, or as the word null when
            ' the property is Nothing.
            sbValues += String.Format("{0}{1}{2}{3}{4}",
                {IIf(PolizaDetalleInfo.CveEmpresa IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveEmpresa)), "null"),
                IIf(PolizaDetalleInfo.CveBusqueda1 IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveBusqueda1)), "null"),
                IIf(PolizaDetalleInfo.CveBusqueda2 IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveBusqueda2)), "null"),
                IIf(PolizaDetalleInfo.Estatus IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.Estatus)), "null"),
                IIf(PolizaDetalleInfo.CveCtaContable IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveCtaContable)), "null")})

            sbValues += String.Format("{0}{1}{2}{3}{4}",
               {IIf(PolizaDetalleInfo.CveDepartamento IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveDepartamento)), "null"),
               IIf(PolizaDetalleInfo.SerieReferencia IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.SerieReferencia)), "null"),
               IIf(PolizaDetalleInfo.EstatusDet IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.EstatusDet)), "null"),
               IIf(PolizaDetalleInfo.TipoMovimiento IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.TipoMovimiento)), "null"),
               IIf(PolizaDetalleInfo.CveFlujo IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveFlujo)), "null")})

            sbValues += String.Format("{0}{1}{2}{3}",
                {IIf(PolizaDetalleInfo.RFCxml IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.RFCxml)), "null"),
               IIf(PolizaDetalleInfo.versPoliza IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.versPoliza)), "null"),
               IIf(PolizaDetalleInfo.Moneda IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.Moneda)), "null"),
               IIf(PolizaDetalleInfo.DescripCuenta IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.DescripCuenta)), "null")})

            ' A date equal to Date.MinValue is treated as unset and written as null. Any other
            ' date is written as 'yyyyMMdd HH:mm:ss', a form SQL Server reads regardless of the
            ' language setting.
            sbValues += String.Format("{0}{1}{2}{3}{4}",
                {IIf(PolizaDetalleInfo.ReferenciaMovto IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.ReferenciaMovto)), "null"),
                   IIf(PolizaDetalleInfo.ReferPoliza IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.ReferPoliza)), "null"),
                   IIf(PolizaDetalleInfo.UUIDxml IsNot Nothing,
                             String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.UUIDxml)), "null"),
                   IIf(PolizaDetalleInfo.FechaPoliza <> Date.MinValue,
                             String.Format("'{0}'", PolizaDetalleInfo.FechaPoliza.ToString("yyyyMMdd HH:mm:ss")), "null"),
                   IIf(PolizaDetalleInfo.FechaMovto <> Date.MinValue,
                             String.Format("'{0}'", PolizaDetalleInfo.FechaMovto.ToString("yyyyMMdd HH:mm:ss")), "null")})

            ' Numeric fields are written unquoted. NumeroDemovimiento always fills the NumMovto
            ' position.
            sbValues += String.Format("{0}{1}{2}{3}{4}",
                {IIf(PolizaDetalleInfo.FechaDocumento <> Date.MinValue,
                              String.Format("'{0}'", PolizaDetalleInfo.FechaDocumento.ToString("yyyyMMdd HH:mm:ss")), "null"),
                              IIf(PolizaDetalleInfo.FolioPoliza.ToString IsNot Nothing,
                              PolizaDetalleInfo.FolioPoliza, "null"),
                              IIf(PolizaDetalleInfo.NumPoliza IsNot Nothing,
                              PolizaDetalleInfo.NumPoliza, "null"),
                              IIf(PolizaDetalleInfo.IdCapturaContable.ToString IsNot Nothing,
                              PolizaDetalleInfo.IdCapturaContable, "null"),
                              NumeroDemovimiento})

            ' Cargo and Credito go in unquoted. NumReferencia is the only text field in this
            ' group, and it is quoted and escaped.
            sbValues += String.Format("{0}{1}{2}{3}{4}",
                {IIf(PolizaDetalleInfo.Cargo.ToString IsNot Nothing,
                              PolizaDetalleInfo.Cargo, "null"),
                              IIf(PolizaDetalleInfo.Credito.ToString IsNot Nothing,
                              PolizaDetalleInfo.Credito, "null"),
                              IIf(PolizaDetalleInfo.NumReferencia IsNot Nothing,
                              String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.NumReferencia)), "null"),
                             IIf(PolizaDetalleInfo.MesProceso.ToString IsNot Nothing,
                              PolizaDetalleInfo.MesProceso, "null"),
                             IIf(PolizaDetalleInfo.AnioProceso.ToString IsNot Nothing,
                              PolizaDetalleInfo.AnioProceso, "null")})

            sbValues += String.Format("{0}{1}{2}{3}{4}",
                 {IIf(PolizaDetalleInfo.MesSinfExport.ToString IsNot Nothing,
                              PolizaDetalleInfo.MesSinfExport, "null"),
                             IIf(PolizaDetalleInfo.INV_TipoDoc.ToString IsNot Nothing,
                              PolizaDetalleInfo.INV_TipoDoc, "null"),
                             IIf(PolizaDetalleInfo.INV_NoDoc.ToString IsNot Nothing,
                              PolizaDetalleInfo.INV_NoDoc, "null"),
                             IIf(PolizaDetalleInfo.INV_IdSupplier.ToString IsNot Nothing,
                              PolizaDetalleInfo.INV_IdSupplier, "null"),
                             IIf(PolizaDetalleInfo.IdGuardata.ToString IsNot Nothing,
                              PolizaDetalleInfo.IdGuardata, "null")})

            ' Paridad and CopaConceptoServicio use the short-circuiting If operator. ToString is
            ' therefore called only when they are not Nothing, and null is written otherwise.
            sbValues += String.Format("{0},{1},{2},{3},{4}))",
                    {IIf(PolizaDetalleInfo.MontoXML.ToString IsNot Nothing,
                              PolizaDetalleInfo.MontoXML, "null"),
                             IIf(PolizaDetalleInfo.IdGrupoXMLs.ToString IsNot Nothing,
                              PolizaDetalleInfo.IdGrupoXMLs, "null"),
                             IIf(PolizaDetalleInfo.IdProcesoImportacion.ToString IsNot Nothing,
                              PolizaDetalleInfo.IdProcesoImportacion, "null"),
                             If(PolizaDetalleInfo.Paridad IsNot Nothing,
                              PolizaDetalleInfo.Paridad.ToString, "null"),
                             If(PolizaDetalleInfo.CopaConceptoServicio IsNot Nothing,
                              PolizaDetalleInfo.CopaConceptoServicio.ToString, "null")})

            ' IdBookPolizas is passed as a fourth argument, but the format string only uses
            ' positions 0 to 2.
            Dim sqlUpdate As String = String.Format("INSERT INTO {0} ({1}) VALUES ({2})",
                                                    Me.HeaderTableName, sb, sbValues, Me.IdBookPolizas)
            Return sqlUpdate
        End Function

        ''' <summary>
        ''' Builds an UPDATE that rewrites every mapped column of one existing row, matched by its
        ''' Id. The result is only text, which Save runs inside its transaction.
        ''' </summary>
        Public Function Update(ByVal PolizaDetalleInfo As CLS_PolizaInfo) As String
            Dim sb As String = String.Empty

            ' Each update also stamps bookId with the literal 7 and Modifico with the current
            ' user's initials.
            sb += String.Format("{0}={1},{2}='{3}',", {"bookId", "7", "Modifico", PROCNASA.GLOBAL.gUsuario.Iniciales})

            ' Text fields follow the same rule as in Insert: a quoted, escaped literal, or null
            ' when the property is Nothing.
            sb += String.Format("{0}={1},{2}={3},",
                {"CveEmpresa", IIf(PolizaDetalleInfo.CveEmpresa IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveEmpresa)), "null"),
                "CveBusqueda1", IIf(PolizaDetalleInfo.CveBusqueda1 IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveBusqueda1)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"CveBusqueda2", IIf(PolizaDetalleInfo.CveBusqueda2 IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveBusqueda2)), "null"),
                "Estatus", IIf(PolizaDetalleInfo.Estatus IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.Estatus)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"CveCtaContable", IIf(PolizaDetalleInfo.CveCtaContable IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveCtaContable)), "null"),
                "CveDepartamento", IIf(PolizaDetalleInfo.CveDepartamento IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveDepartamento)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"SerieReferencia", IIf(PolizaDetalleInfo.SerieReferencia IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.SerieReferencia)), "null"),
                "EstatusDet", IIf(PolizaDetalleInfo.EstatusDet IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.EstatusDet)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"TipoMovimiento", IIf(PolizaDetalleInfo.TipoMovimiento IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.TipoMovimiento)), "null"),
                "CveFlujo", IIf(PolizaDetalleInfo.CveFlujo IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.CveFlujo)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"rfcXML", IIf(PolizaDetalleInfo.RFCxml IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.RFCxml)), "null"),
                "versPoliza", IIf(PolizaDetalleInfo.versPoliza IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.versPoliza)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"Moneda", IIf(PolizaDetalleInfo.Moneda IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.Moneda)), "null"),
                "DescripCuenta", IIf(PolizaDetalleInfo.DescripCuenta IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.DescripCuenta)), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"ReferenciaMovto", IIf(PolizaDetalleInfo.ReferenciaMovto IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.ReferenciaMovto)), "null"),
                "ReferPoliza", IIf(PolizaDetalleInfo.ReferPoliza IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.ReferPoliza)), "null")})

            ' Dates equal to Date.MinValue become null, as in Insert, so an unset date clears the
            ' stored value instead of keeping it.
            sb += String.Format("{0}={1},{2}={3},",
                {"UUIDxml", IIf(PolizaDetalleInfo.UUIDxml IsNot Nothing,
                String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.UUIDxml)), "null"),
                 "FechaPoliza", IIf(PolizaDetalleInfo.FechaPoliza <> Date.MinValue,
                String.Format("'{0}'", PolizaDetalleInfo.FechaPoliza.ToString("yyyyMMdd HH:mm:ss")), "null")})

            sb += String.Format("{0}={1}, {2}={3},",
                {"FechaMovto", IIf(PolizaDetalleInfo.FechaMovto <> Date.MinValue,
                        String.Format("'{0}'", PolizaDetalleInfo.FechaMovto.ToString("yyyyMMdd HH:mm:ss")), "null"),
                "FechaDocumento", IIf(PolizaDetalleInfo.FechaDocumento <> Date.MinValue,
                String.Format("'{0}'", PolizaDetalleInfo.FechaDocumento.ToString("yyyyMMdd HH:mm:ss")), "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"FolioPoliza", IIf(PolizaDetalleInfo.FolioPoliza.ToString IsNot Nothing,
                        PolizaDetalleInfo.FolioPoliza, "null"),
                "NumPoliza", IIf(PolizaDetalleInfo.NumPoliza.ToString IsNot Nothing,
                PolizaDetalleInfo.NumPoliza, "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"IdCapturaContable", IIf(PolizaDetalleInfo.IdCapturaContable.ToString IsNot Nothing,
                                    PolizaDetalleInfo.IdCapturaContable, "null"),
                    "Cargo", IIf(PolizaDetalleInfo.Cargo.ToString IsNot Nothing,
                                             PolizaDetalleInfo.Cargo, "null")})

            sb += String.Format("{0}={1},{2}={3}, ",
                {"Credito", IIf(PolizaDetalleInfo.Credito.ToString IsNot Nothing,
                                          PolizaDetalleInfo.Credito, "null"),
                  "NumReferencia", IIf(PolizaDetalleInfo.NumReferencia IsNot Nothing,
                                          String.Format("'{0}'", sqlEscape(PolizaDetalleInfo.NumReferencia)), "null")})

            sb += String.Format("{0}={1}, {2}={3},",
                {"MesProceso", IIf(PolizaDetalleInfo.MesProceso.ToString IsNot Nothing,
                                          PolizaDetalleInfo.MesProceso, "null"),
                 "AnioProceso", IIf(PolizaDetalleInfo.AnioProceso.ToString IsNot Nothing,
                                          PolizaDetalleInfo.AnioProceso, "null")})

            sb += String.Format("{0}={1},{2}={3},",
                {"MesSinfExport", IIf(PolizaDetalleInfo.MesSinfExport.ToString IsNot Nothing,
                                          PolizaDetalleInfo.MesSinfExport, "null"),
                "INV_TipoDoc", IIf(PolizaDetalleInfo.INV_TipoDoc.ToString IsNot Nothing,
                                          PolizaDetalleInfo.INV_TipoDoc, "null")})

            sb += String.Format("{0}={1},{2}={3},",
             {"INV_NoDoc", IIf(PolizaDetalleInfo.INV_NoDoc.ToString IsNot Nothing,
                                          PolizaDetalleInfo.INV_NoDoc, "null"),
              "INV_IdSupplier", IIf(PolizaDetalleInfo.INV_IdSupplier.ToString IsNot Nothing,
                                          PolizaDetalleInfo.INV_IdSupplier, "null")})

            sb += String.Format("{0}={1},{2}={3},",
             {"idGuardata", IIf(PolizaDetalleInfo.IdGuardata.ToString IsNot Nothing,
                                          PolizaDetalleInfo.IdGuardata, "null"),
              "MontoXML", IIf(PolizaDetalleInfo.MontoXML.ToString IsNot Nothing,
                                          PolizaDetalleInfo.MontoXML, "null")})

            sb += String.Format("{0}={1},{2}={3},",
             {"idGrupoXMLs", IIf(PolizaDetalleInfo.IdGrupoXMLs.ToString IsNot Nothing,
                                          PolizaDetalleInfo.IdGrupoXMLs, "null"),
              "idProcesoImportacion", IIf(PolizaDetalleInfo.IdProcesoImportacion.ToString IsNot Nothing,
                                          PolizaDetalleInfo.IdProcesoImportacion, "null")})

            ' The last two assignments have no trailing comma, so SET ends cleanly before the
            ' WHERE clause.
            sb += String.Format("{0}={1},", "Paridad",
                                IIf(PolizaDetalleInfo.Paridad IsNot Nothing,
                                    PolizaDetalleInfo.Paridad, "null"))
            sb += String.Format("{0}={1}", "CopaConceptoServicio",
                                IIf(PolizaDetalleInfo.CopaConceptoServicio IsNot Nothing,
                                    PolizaDetalleInfo.CopaConceptoServicio, "null"))

            ' Only the row with this Id is changed. An Id with no matching row updates nothing and
            ' raises no error.
            Dim sqlUpdate As String = String.Format("UPDATE {0} SET {1} WHERE id={2}",
                                               Me.HeaderTableName, sb, PolizaDetalleInfo.Id)
            Return sqlUpdate
        End Function

        ''' <summary>
        ''' Returns statements that clear idGuardata on each listed row of HeaderTableName, selected
        ''' by Id. An empty list yields an empty string.
        ''' </summary>
        Public Function ActualizaPolizasExistentes(ByVal ListaPolizaInvert As List(Of CLS_PolizaInfo)) As String
            Dim Result As String = String.Empty
            For Each item As CLS_PolizaInfo In ListaPolizaInvert
                Result += String.Format("update {0} set idGuardata=NULL where id={1}", HeaderTableName, item.Id)
            Next
            Return Result
        End Function

        ''' <summary>
        ''' Checks a set of lines before saving. It throws for an empty set, a negative amount, a
        ''' line with no amount, or a conflicting folio. It returns False when the totals differ by
        ''' more than 2 or when a department check counts a line.
        ''' </summary>
        Function PolizaEsValida(ByVal DetalleDePoliza As List(Of CLS_PolizaInfo)) As Boolean
            Dim SumaCargos As Double = 0
            Dim SumaCreditos As Double = 0
            Dim CveDeptoValidoNotNull As Integer = 0
            ' A Nothing or empty list throws instead of returning False. Both Save overloads
            ' therefore see an exception for it.
            If DetalleDePoliza IsNot Nothing AndAlso DetalleDePoliza.Count > 0 Then
                'Verifico que los foliospoliza esten vacios o sean los mismos
                Dim FolioPoliza As Integer = DetalleDePoliza(0).FolioPoliza
                ' The folio of the first line is the reference value that every later line is
                ' compared against.
                For Each Polizai As CLS_PolizaInfo In DetalleDePoliza
                    With Polizai
                        SumaCargos += .Cargo
                        SumaCreditos += .Credito
                        ' Negative amounts throw immediately. The exception names the line's
                        ' account so the caller can show which line failed.
                        If CBool(.Cargo < 0) Then
                            Throw New Exception(String.Format("El Cargo no puede ser negativo." & vbCrLf & "Cuenta:{0}", .CveCtaContable))
                        End If
                        If CBool(.Credito < 0) Then
                            Throw New Exception(String.Format("El Credito no puede ser negativo." & vbCrLf & "Cuenta:{0}", .CveCtaContable))
                        End If
                        ' Each line must carry a positive amount on at least one side. A line with
                        ' Cargo 0 and Credito 0 throws.
                        If CBool(.Cargo + .Credito <= 0) Then
                            Throw New Exception(String.Format("Un Cargo y Credito No pueden ser 0." & vbCrLf & "Cuenta:{0}", .CveCtaContable))
                        End If

                        ' The outer test requires CveDepartamento to be Nothing. VB compares a
                        ' Nothing string as empty, and empty differs from "0", so the inner test
                        ' always holds. Any line without a department is therefore counted, which
                        ' makes the method return False.
                        If (CBool(Polizai.CveDepartamento Is Nothing AndAlso
                                (Polizai.CveDepartamento <> "0" OrElse
                                Polizai.CveDepartamento <> ""))) Then
                            CveDeptoValidoNotNull += 1
                        End If
                        ' A later line with a positive folio different from the first line's folio
                        ' throws. For example, folios 5 and 6 throw. If the first line has folio 0
                        ' and a later line has 5, this also throws, because 0 differs from 5.
                        If CBool(CBool(.FolioPoliza > 0) AndAlso (FolioPoliza <> .FolioPoliza)) Then
                            Throw New Exception(String.Format("El Folio de P{0} pertenece a la poliza de P{1}", FolioPoliza, .FolioPoliza))
                        End If
                    End With
                Next
            Else
                Throw New Exception("No hay informacion contable para generar la poliza.")
            End If

            ' Up to 2 units of difference between the total charges and credits is tolerated. For
            ' example, totals of 100 and 101.5 pass (difference 1.5), while 100 and 103 fail.
            If (Math.Abs(SumaCargos - SumaCreditos) <= 2 AndAlso CveDeptoValidoNotNull = 0) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns True as soon as any line has a positive FolioPoliza. A Nothing or empty list
        ''' returns False.
        ''' </summary>
        Function RegistrosTienenFolioPoliza(ByVal PolizaInfo As List(Of CLS_PolizaInfo)) As Boolean
            If PolizaInfo IsNot Nothing AndAlso PolizaInfo.Count > 0 Then
                For Each Polizi As CLS_PolizaInfo In PolizaInfo
                    If CBool(Polizi.FolioPoliza > 0) Then
                        Return True
                    End If
                Next
            End If
            ' Save reads False as "a folio must be generated" for the whole set.
            Return False
        End Function

    End Class
End Namespace
