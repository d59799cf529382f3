' Reads and writes the records that describe accounting systems, each tying a key and a name to
' the identifiers of related books, catalogs and reports. The constructor resolves the connection
' string and the header table name once, and the query methods build their SQL from that shared
' table name. Each lookup overload runs a query through SqlHelper and hands each resulting row to
' the private row-mapping overload, which fills a CLS_AccountingSystemInfo column by column.
' Insert and Update instead send a field list to Functions under BookName, so one constant links
' reads and writes to the same book. Every method with a Try block handles errors the same way: it
' writes the message to the console and throws a new Exception carrying that message.
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>
    ''' Keeps no cache of records, so each call runs a fresh query against the database with the
    ''' table name and connection string resolved when the instance was created.
    ''' </summary>
    Public Class CLS_AccountingSystemDAL
        ''' <summary>
        ''' Book key handed to CLS_MAESTRA to find the header table and to Functions when inserting
        ''' or updating, so changing it moves both the read side and the write side to another book.
        ''' </summary>
        Public Const BookName As String = "eAccountingSystem"
        ''' <summary>
        ''' Set from the global configuration in the constructor and replaceable afterwards; every
        ''' method except Delete reads it at the moment of the call.
        ''' </summary>
        Public Property ConnectionString As String
        ''' <summary>
        ''' Starts empty and is filled only by the constructor; when the configuration is missing it
        ''' stays empty, Delete and GetSimpleHelpTable then skip their query, and the other query
        ''' methods still build SQL with it.
        ''' </summary>
        Dim TableName As String = String.Empty
        Public Sub New()
            ' Both tests are needed because CONFIG may be Nothing and the connection string may be
            ' empty; in either case the instance is left with no connection string and an empty
            ' table name instead of failing here.
            If LORVAVEX.EVRERA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                Dim Maestra As New CLS_MAESTRA
                ' The table name is not written into this class but taken from whatever
                ' CLS_MAESTRA returns for BookName, so every SQL statement below follows that
                ' value.
                TableName = Maestra.GetHeaderTableName(BookName)
            End If
        End Sub

        ''' <summary>Builds the entity object from a record of the accounting systems table
        ''' </summary>
        Private Function GetEntityObjects(ByVal dr As DataRow) As CLS_AccountingSystemInfo
            ' Maps one row to a new entity, and a Nothing row gives Nothing. Each column is tested
            ' with IsDBNull before conversion, so a NULL leaves the property at its default
            ' instead of failing in CInt or CStr. Every named column must exist in the row,
            ' because the DataRow indexer throws for an unknown column name, and that error is
            ' rethrown below.
            Try
                Dim oCLS_AccountingSystemInfo As CLS_AccountingSystemInfo = Nothing
                If dr IsNot Nothing Then
                    Dim oCLS_AccountingSystemInfo_temp As New CLS_AccountingSystemInfo
                    With oCLS_AccountingSystemInfo_temp
                        ' CVE_ENC is the key that the Id overload and Delete filter on, and its
                        ' value is what Update passes as the record key.
                        If Not IsDBNull(dr("CVE_ENC")) Then
                            .Id = CInt(dr("CVE_ENC"))
                        End If

                        If Not IsDBNull(dr("CLAVE")) Then
                            .Clave = CStr(dr("CLAVE"))
                        End If

                        If Not IsDBNull(dr("esNOMBRE")) Then
                            .Nombre = CStr(dr("esNOMBRE"))
                        End If

                        If Not IsDBNull(dr("esDESCRIPCION")) Then
                            .Descripcion = CStr(dr("esDESCRIPCION"))
                        End If

                        ' Column and property names differ here: id_book_generico fills
                        ' IdBookPolizas, and further down id_book_generico_origen fills
                        ' IdCapturaContable and id_book_cta_depto fills BookRelacionCuentaDepto;
                        ' Insert and Update map these back under the same column names.
                        If Not IsDBNull(dr("id_book_generico")) Then
                            .IdBookPolizas = CInt(dr("id_book_generico"))
                        End If

                        If Not IsDBNull(dr("id_book_saldos")) Then
                            .IdBookSaldos = CInt(dr("id_book_saldos"))
                        End If

                        If Not IsDBNull(dr("id_book_presupuestos")) Then
                            .IdBookPresupuestos = CInt(dr("id_book_presupuestos"))
                        End If

                        If Not IsDBNull(dr("id_book_generico_origen")) Then
                            .IdCapturaContable = CInt(dr("id_book_generico_origen"))
                        End If

                        If Not IsDBNull(dr("id_catalogo_cuentas")) Then
                            .IdCatalogoCuentas = CInt(dr("id_catalogo_cuentas"))
                        End If

                        If Not IsDBNull(dr("id_catalogo_deptos")) Then
                            .IdCatalogoDeptos = CInt(dr("id_catalogo_deptos"))
                        End If

                        If Not IsDBNull(dr("id_balanza_comprobacion")) Then
                            .IdBalanzaComprobacion = CInt(dr("id_balanza_comprobacion"))
                        End If

                        If Not IsDBNull(dr("id_polizas_por_fecha")) Then
                            .IdPolizasPorFecha = CInt(dr("id_polizas_por_fecha"))
                        End If

                        If Not IsDBNull(dr("id_polizas_por_fecha_resumen")) Then
                            .IdPolizasXFechaResumen = CInt(dr("id_polizas_por_fecha_resumen"))
                        End If

                        If Not IsDBNull(dr("id_aux_mensual")) Then
                            .IdAuxMensual = CInt(dr("id_aux_mensual"))
                        End If

                        If Not IsDBNull(dr("id_aux_anual")) Then
                            .IdAuxAnual = CInt(dr("id_aux_anual"))
                        End If

                        If Not IsDBNull(dr("id_book_cta_depto")) Then
                            .BookRelacionCuentaDepto = CInt(dr("id_book_cta_depto"))
                        End If

                        If Not IsDBNull(dr("id_balanza_comprobacion_anual")) Then
                            .IdBalanzaComprobacionAnual = CInt(dr("id_balanza_comprobacion_anual"))
                        End If

                        ' From here to the end of the mapping the values are read with CStr rather
                        ' than CInt, so these properties hold text; a stored number becomes its
                        ' string form, for example 12 becomes "12".
                        If Not IsDBNull(dr("id_auxiliar_mensual_depto")) Then
                            .IdAuxiliarMensualDepto = CStr(dr("id_auxiliar_mensual_depto"))
                        End If

                        If Not IsDBNull(dr("id_auxiliar_mensual_depto_nivel")) Then
                            .IdAuxiliarMensualDeptoNivel = CStr(dr("id_auxiliar_mensual_depto_nivel"))
                        End If

                        If Not IsDBNull(dr("id_auxiliar_anual_depto")) Then
                            .IdAuxiliarAnualDepto = CStr(dr("id_auxiliar_anual_depto"))
                        End If

                        If Not IsDBNull(dr("id_auxiliar_anual_depto_nivel")) Then
                            .IdAuxiliarAnualDeptoNivel = CStr(dr("id_auxiliar_anual_depto_nivel"))
                        End If

                        If Not IsDBNull(dr("id_polizas_por_fecha_resumen_depto")) Then
                            .IdPolizasXFechaResumenDepto = CStr(dr("id_polizas_por_fecha_resumen_depto"))
                        End If

                        If Not IsDBNull(dr("id_estado_resultados")) Then
                            .IdEstadoResultados = CStr(dr("id_estado_resultados"))
                        End If

                        If Not IsDBNull(dr("id_estado_resultados_depto")) Then
                            .IdEstadoResultadosxDepto = CStr(dr("id_estado_resultados_depto"))
                        End If

                        If Not IsDBNull(dr("id_balance_general")) Then
                            .IdBalanceGeneral = CStr(dr("id_balance_general"))
                        End If

                        ' Both flags are read as strings here, and Insert and Update write them
                        ' back tagged as Texto.
                        If Not IsDBNull(dr("esEmpresaConsolidadora")) Then
                            .EsEmpresaConsolidadora = CStr(dr("esEmpresaConsolidadora"))
                        End If

                        If Not IsDBNull(dr("lBloquearEditarPolizas")) Then
                            .lBloquearEditarPolizas = CStr(dr("lBloquearEditarPolizas"))
                        End If

                    End With
                    ' The temporary object is assigned only after every column has been read, so
                    ' the result is either a fully mapped entity or an exception, never a
                    ' half-filled object.
                    oCLS_AccountingSystemInfo = oCLS_AccountingSystemInfo_temp
                End If
                Return oCLS_AccountingSystemInfo
            Catch ex As Exception
                ' Whatever type of exception was raised, the caller receives a plain Exception
                ' with the same message.
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>Gets from the accounting systems table the record with id equals Id
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_AccountingSystemInfo
            Try
                Dim oCLS_AccountingSystemInfo As CLS_AccountingSystemInfo = Nothing
                ' An Id of zero or below returns Nothing without querying; for Id 7 the SQL reads
                ' "select * from" the table name followed by "where CVE_ENC=7".
                If Id > 0 Then
                    Dim sql As String = String.Format("select * from {0} where CVE_ENC={1}", TableName, Id)
                    Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    ' A missing record gives Nothing rather than an exception; when rows come
                    ' back, only the first one is mapped.
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        oCLS_AccountingSystemInfo = GetEntityObjects(dt.Rows(0))
                    End If
                End If
                Return oCLS_AccountingSystemInfo
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>Gets from the accounting systems table the record with Clave equals clave
        ''' </summary>
        Public Function GetEntityObjects(Clave As String) As CLS_AccountingSystemInfo
            Try
                Dim oCLS_AccountingSystemInfo As CLS_AccountingSystemInfo = Nothing
                ' A Nothing or empty key returns Nothing without running a query.
                If Not String.IsNullOrEmpty(Clave) Then
                    ' Single quotes in the key are doubled before it goes into the quoted literal,
                    ' so a key typed as AB'C is sent as 'AB''C' and stays one string value.
                    Dim sql As String = String.Format("select * from {0} where CLAVE='{1}'", TableName, Clave.Replace("'", "''"))
                    Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' If several rows share the key, only the first row returned is mapped.
                        oCLS_AccountingSystemInfo = GetEntityObjects(dt.Rows(0))
                    End If
                End If
                Return oCLS_AccountingSystemInfo
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>Gets from the accounting systems table all the entity records </summary>
        Public Function GetEntityObjects() As System.Collections.Generic.List(Of CLS_AccountingSystemInfo)
            Try
                ' The result stays Nothing unless at least one row is read, so callers get Nothing
                ' rather than an empty list when the table has no records and must test for
                ' Nothing before iterating.
                Dim list As System.Collections.Generic.List(Of CLS_AccountingSystemInfo) = Nothing
                Dim List_temp As New System.Collections.Generic.List(Of CLS_AccountingSystemInfo)
                ' An empty table name passes this test; only a Nothing value skips the query.
                If TableName IsNot Nothing Then
                    Dim sql As String = String.Format("select * from {0}", TableName)
                    Dim dt As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Rows are mapped in the order the query returns them; the statement has
                        ' no ORDER BY, so that order is left to the database.
                        For Each dr As DataRow In dt.Rows
                            List_temp.Add(GetEntityObjects(dr))
                        Next
                        list = List_temp
                    End If
                End If
                Return list
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>
        ''' Builds the field list for a new record and passes it with BookName to
        ''' Functions.InsertinBook, returning that result unchanged. CVE_ENC is not in the list.
        ''' With a Nothing argument no insert is attempted and the function returns 0, the default
        ''' value of Integer.
        ''' </summary>
        Public Function Insert(AccountingSystemInfo As CLS_AccountingSystemInfo) As Integer
            Try
                If AccountingSystemInfo IsNot Nothing Then
                    Dim oCLS_AccountingSystemInfo As CLS_AccountingSystemInfo = AccountingSystemInfo
                    ' This list must stay in step with the one in Update; each entry pairs a
                    ' column name with the entity value and tags it as Texto or Numero.
                    Dim Fields As New List(Of CLS_FieldValues)
                    Fields.Add(New CLS_FieldValues("CLAVE", oCLS_AccountingSystemInfo.Clave, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("esDESCRIPCION", oCLS_AccountingSystemInfo.Descripcion, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("id_book_generico", oCLS_AccountingSystemInfo.IdBookPolizas, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_saldos", oCLS_AccountingSystemInfo.IdBookSaldos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_presupuestos", oCLS_AccountingSystemInfo.IdBookPresupuestos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_generico_origen", oCLS_AccountingSystemInfo.IdCapturaContable, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_catalogo_cuentas", oCLS_AccountingSystemInfo.IdCatalogoCuentas, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_catalogo_deptos", oCLS_AccountingSystemInfo.IdCatalogoDeptos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("esNOMBRE", oCLS_AccountingSystemInfo.Nombre, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("id_balanza_comprobacion", oCLS_AccountingSystemInfo.IdBalanzaComprobacion, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha", oCLS_AccountingSystemInfo.IdPolizasPorFecha, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha_resumen", oCLS_AccountingSystemInfo.IdPolizasXFechaResumen, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_aux_anual", oCLS_AccountingSystemInfo.IdAuxAnual, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_aux_mensual", oCLS_AccountingSystemInfo.IdAuxMensual, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_cta_depto", oCLS_AccountingSystemInfo.BookRelacionCuentaDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_balanza_comprobacion_anual", oCLS_AccountingSystemInfo.IdBalanzaComprobacionAnual, FieldType.Numero))
                    ' These entries are tagged Numero although the row mapping reads the same
                    ' columns with CStr, so the properties hold strings that go out under a
                    ' numeric tag.
                    Fields.Add(New CLS_FieldValues("id_auxiliar_mensual_depto", oCLS_AccountingSystemInfo.IdAuxiliarMensualDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_mensual_depto_nivel", oCLS_AccountingSystemInfo.IdAuxiliarMensualDeptoNivel, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_anual_depto", oCLS_AccountingSystemInfo.IdAuxiliarAnualDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_anual_depto_nivel", oCLS_AccountingSystemInfo.IdAuxiliarAnualDeptoNivel, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha_resumen_depto", oCLS_AccountingSystemInfo.IdPolizasXFechaResumenDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_estado_resultados", oCLS_AccountingSystemInfo.IdEstadoResultados, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_estado_resultados_depto", oCLS_AccountingSystemInfo.IdEstadoResultadosxDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_balance_general", oCLS_AccountingSystemInfo.IdBalanceGeneral, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("esEmpresaConsolidadora", oCLS_AccountingSystemInfo.EsEmpresaConsolidadora, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("lBloquearEditarPolizas", oCLS_AccountingSystemInfo.lBloquearEditarPolizas, FieldType.Texto))
                    ' InsertinBook receives BookName rather than the TableName field, so this call
                    ' does not use the table name the constructor resolved.
                    Return Functions.InsertinBook(BookName, Fields, Nothing, Me.ConnectionString)
                End If
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>
        ''' Sends the same field list as Insert, keyed by the entity Id, and returns the Integer
        ''' from Functions.UpdateinBook. Every mapped column is included, not only the ones that
        ''' changed. A Nothing argument skips the update and returns 0, the default value of
        ''' Integer.
        ''' </summary>
        Public Function Update(AccountingSystemInfo As CLS_AccountingSystemInfo) As Integer
            Try
                If AccountingSystemInfo IsNot Nothing Then
                    Dim oCLS_AccountingSystemInfo As CLS_AccountingSystemInfo = AccountingSystemInfo
                    Dim Fields As New List(Of CLS_FieldValues)
                    ' Column order and Texto or Numero tags match Insert entry for entry, so a
                    ' column added to one list belongs in the other and in the row mapping as
                    ' well.
                    Fields.Add(New CLS_FieldValues("CLAVE", oCLS_AccountingSystemInfo.Clave, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("esDESCRIPCION", oCLS_AccountingSystemInfo.Descripcion, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("id_book_generico", oCLS_AccountingSystemInfo.IdBookPolizas, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_saldos", oCLS_AccountingSystemInfo.IdBookSaldos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_presupuestos", oCLS_AccountingSystemInfo.IdBookPresupuestos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_generico_origen", oCLS_AccountingSystemInfo.IdCapturaContable, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_catalogo_cuentas", oCLS_AccountingSystemInfo.IdCatalogoCuentas, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_catalogo_deptos", oCLS_AccountingSystemInfo.IdCatalogoDeptos, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("esNOMBRE", oCLS_AccountingSystemInfo.Nombre, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("id_balanza_comprobacion", oCLS_AccountingSystemInfo.IdBalanzaComprobacion, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha", oCLS_AccountingSystemInfo.IdPolizasPorFecha, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha_resumen", oCLS_AccountingSystemInfo.IdPolizasXFechaResumen, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_aux_anual", oCLS_AccountingSystemInfo.IdAuxAnual, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_aux_mensual", oCLS_AccountingSystemInfo.IdAuxMensual, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_book_cta_depto", oCLS_AccountingSystemInfo.BookRelacionCuentaDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_balanza_comprobacion_anual", oCLS_AccountingSystemInfo.IdBalanzaComprobacionAnual, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_mensual_depto", oCLS_AccountingSystemInfo.IdAuxiliarMensualDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_mensual_depto_nivel", oCLS_AccountingSystemInfo.IdAuxiliarMensualDeptoNivel, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_anual_depto", oCLS_AccountingSystemInfo.IdAuxiliarAnualDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_auxiliar_anual_depto_nivel", oCLS_AccountingSystemInfo.IdAuxiliarAnualDeptoNivel, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_polizas_por_fecha_resumen_depto", oCLS_AccountingSystemInfo.IdPolizasXFechaResumenDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_estado_resultados", oCLS_AccountingSystemInfo.IdEstadoResultados, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_estado_resultados_depto", oCLS_AccountingSystemInfo.IdEstadoResultadosxDepto, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("id_balance_general", oCLS_AccountingSystemInfo.IdBalanceGeneral, FieldType.Numero))
                    Fields.Add(New CLS_FieldValues("esEmpresaConsolidadora", oCLS_AccountingSystemInfo.EsEmpresaConsolidadora, FieldType.Texto))
                    Fields.Add(New CLS_FieldValues("lBloquearEditarPolizas", oCLS_AccountingSystemInfo.lBloquearEditarPolizas, FieldType.Texto))

                    ' CLng widens the Integer Id to the Long key passed to UpdateinBook; no check
                    ' is made here, so an Id of 0 is sent as it is.
                    Return Functions.UpdateinBook(BookName, Fields, Nothing, CLng(oCLS_AccountingSystemInfo.Id), Me.ConnectionString)
                End If
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>
        ''' Deletes by CVE_ENC and returns whatever ExecuteNonQuery reports. With an empty table
        ''' name no statement runs and the result is 0, the default value of Integer. Unlike the Id
        ''' lookup, the Id is not range-checked.
        ''' </summary>
        Public Function Delete(Id As Integer) As Integer
            Try
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim sql As String = String.Format("delete from {0} where CVE_ENC={1}", TableName, Id)
                    ' The connection string comes from the global configuration at call time
                    ' rather than from the ConnectionString property, so a value assigned to that
                    ' property is not used for deletes.
                    Dim ra As Integer = SqlHelper.ExecuteNonQuery(sql, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                    Return ra
                End If
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>
        ''' Returns a two-column table, CLAVE and esNOMBRE, holding every record, without mapping
        ''' rows to entities; the result is Nothing when the table name is empty.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Try
                Dim dt As DataTable = Nothing
                If Not String.IsNullOrEmpty(TableName) Then
                    Dim sql As String = String.Format("select CLAVE,esNOMBRE from {0}", TableName)
                    Dim datadt As DataTable = SqlHelper.ExecuteDatatable(sql, Me.ConnectionString)
                    dt = datadt
                End If
                Return dt
            Catch ex As Exception
                Dim stmerror As String = ex.Message
                Console.WriteLine(stmerror)
                Throw New Exception(stmerror)
            End Try
        End Function

        ''' <summary>
        ''' Reports whether a record with the given key exists. Errors here are not caught, so they
        ''' reach the caller with their original type.
        ''' </summary>
        Public Function VerifyCodeField(Code As String) As Boolean
            ' A Nothing code becomes an empty string so Replace has a value to work on, and quotes
            ' are doubled as in the key lookup, so AB'C is sent as 'AB''C'.
            Dim sql As String = String.Format("select CLAVE from {0} where CLAVE='{1}'", TableName, If(Code, String.Empty).Replace("'", "''"))
            Dim dato As String = CStr(SqlHelper.ExecuteScalar(sql, Me.ConnectionString))
            ' An absent or blank scalar result counts as not found, which also covers a Nothing
            ' code, since the query then looks for an empty key.
            If Not String.IsNullOrWhiteSpace(dato) Then
                ' Both sides are upper-cased before comparing, so a code "ab1" against a stored
                ' "AB1" gives 0 and True; any other difference makes the method return False.
                Dim result As Integer = String.Compare(Code.ToUpper(), dato.ToUpper())
                If result = 0 Then
                    Return True
                End If
            End If
            Return False
        End Function
    End Class
End Namespace
