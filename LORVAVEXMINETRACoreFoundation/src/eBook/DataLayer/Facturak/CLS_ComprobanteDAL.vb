' Looks up invoice records in tbFortComprobante by UUID, and fetches invoice operations by book
' and id. The match column is not fixed: it is read at each call from the
' CampoConfiguracionComprobante value of the tbFortConfiguracionMaestra rows keyed
' 'ConfiguracionMaster'. One SELECT is built for each configured column, and the SELECTs are
' joined with UNION. GetFolioxUUID returns only the Clave of the first result row, while
' GetComprobanteByUUID returns that whole row. GetDocumentosRelacionTable instead gets its table
' name from CLS_MAESTRA. All queries use ConnectionString, so it must be filled before any call.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.Text

Namespace eBook.DataLayer.Facturak

    Public Class CLS_ComprobanteDAL

        ''' <summary>
        ''' ConnectionString is copied from the global config only when that config exists and holds
        ''' a non-empty string. Otherwise it stays Nothing until a caller sets it.
        ''' </summary>
        Sub New()
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString As String

        ''' <summary>
        ''' Returns Nothing when no config row names a column or when no invoice matches. With
        ''' configured columns UUID and UUIDRel, the query is "SELECT Clave FROM tbFortComprobante
        ''' WHERE UUID = 'x' UNION SELECT Clave ... WHERE UUIDRel = 'x'".
        ''' </summary>
        Public Function GetFolioxUUID(UUID As String) As String
            Dim Result As String = Nothing
            Dim sResult As String
            Try
                ' This exception is caught by the Catch below and rethrown with the message
                ' prefix, like any other failure here.
                If String.IsNullOrEmpty(UUID) Then Throw New Exception("No se recibió el parámetro UUID, para hacer la consulta del Folio del comprobante relacionado.")
                Dim ConfigPagosDT As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM tbFortConfiguracionMaestra WHERE Clave = 'ConfiguracionMaster' ", ConnectionString), tConfigComprobante As DataTable
                Dim sSQL As New StringBuilder
                If ConfigPagosDT IsNot Nothing AndAlso ConfigPagosDT.Rows.Count > 0 Then
                    For Each dr As DataRow In ConfigPagosDT.Rows
                        ' Config rows with a blank column name add no SELECT.
                        If Not String.IsNullOrEmpty(dr("CampoConfiguracionComprobante").ToString()) Then
                            ' UNION is written only when a SELECT is already present, so the first
                            ' SELECT has no leading separator.
                            If Not String.IsNullOrEmpty(sSQL.ToString().Trim()) Then
                                sSQL.AppendLine(" UNION")
                            End If
                            ' Placeholders are out of order: {0} is Clave, {1} is the configured
                            ' column, {2} is the table and {3} is the UUID. Single quotes are
                            ' doubled, so o'x becomes 'o''x'.
                            sSQL.AppendLine(String.Format("SELECT {0} FROM {2} WHERE {1} = '{3}'", New String() {"Clave", dr("CampoConfiguracionComprobante").ToString().Trim(), "tbFortComprobante", UUID.Replace("'", "''")}))
                        End If
                    Next
                End If
                ' When no SELECT was built, the database is not queried and the result stays
                ' Nothing.
                If Not String.IsNullOrEmpty(sSQL.ToString().Trim()) Then
                    tConfigComprobante = SqlHelper.ExecuteDatatable(sSQL.ToString(), ConnectionString, 600)
                    If tConfigComprobante IsNot Nothing AndAlso tConfigComprobante.Rows.Count > 0 Then
                        ' UNION removes duplicate rows, and without ORDER BY the row order is not
                        ' defined, so "first" can be any match.
                        Result = tConfigComprobante.Rows(0)("Clave").ToString().Trim()
                    End If
                End If
            Catch ex As Exception
                ' The original message is kept inside a new Exception, after it is written to the
                ' console.
                sResult = String.Format("Error al obtener las cuentas contables del concepto: {0}", ex.Message)
                Console.WriteLine(sResult)
                Throw New Exception(sResult)
            End Try

            Return Result
        End Function

        ''' <summary>
        ''' Same column-driven UNION lookup as GetFolioxUUID, but it returns the full row. SELECT *
        ''' works with UNION because every branch reads the same table.
        ''' </summary>
        Public Function GetComprobanteByUUID(UUID As String) As DataRow
            Dim Result As DataRow = Nothing
            Dim sResult As String
            Try
                If String.IsNullOrEmpty(UUID) Then Throw New Exception("No se recibió el parámetro UUID, para hacer la consulta del Folio del comprobante relacionado.")
                Dim ConfigPagosDT As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM tbFortConfiguracionMaestra WHERE Clave = 'ConfiguracionMaster' ", ConnectionString), tConfigComprobante As DataTable
                Dim sSQL As New StringBuilder
                If ConfigPagosDT IsNot Nothing AndAlso ConfigPagosDT.Rows.Count > 0 Then
                    For Each dr As DataRow In ConfigPagosDT.Rows
                        If Not String.IsNullOrEmpty(dr("CampoConfiguracionComprobante").ToString()) Then
                            If Not String.IsNullOrEmpty(sSQL.ToString().Trim()) Then
                                sSQL.AppendLine(" UNION")
                            End If
                            sSQL.AppendLine(String.Format("SELECT * FROM tbFortComprobante WHERE {0} = '{1}'", dr("CampoConfiguracionComprobante").ToString().Trim(), UUID.Replace("'", "''")))
                        End If
                    Next
                End If
                If Not String.IsNullOrEmpty(sSQL.ToString().Trim()) Then
                    tConfigComprobante = SqlHelper.ExecuteDatatable(sSQL.ToString(), ConnectionString, 600)
                    If tConfigComprobante IsNot Nothing AndAlso tConfigComprobante.Rows.Count > 0 Then
                        ' The returned row still belongs to the DataTable filled here.
                        Result = tConfigComprobante.Rows(0)
                    End If
                End If
            Catch ex As Exception
                sResult = String.Format("Error al obtener las cuentas contables del concepto: {0}", ex.Message)
                Console.WriteLine(sResult)
                Throw New Exception(sResult)
            End Try

            Return Result
        End Function

        Public Function GetDocumentosRelacionTable(OperationBookId As Integer, OperationId As Integer) As DataTable
            Try
                Dim dalMaestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' The header table is resolved on every call from the Comprobante book name.
                Dim TableName As String = dalMaestra.GetHeaderTableName(eBook.EntityObjects.ModEnums.Catalogos.Facturak.Comprobante.BookName)
                ' Both ids are integers formatted straight into the SQL. The table name is
                ' inserted unbracketed.
                Dim SQL As String = String.Format("SELECT * FROM {0} WHERE BookId = {1} AND [Id] = {2}", TableName, OperationBookId.ToString(), OperationId.ToString())
                Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Function
    End Class

End Namespace
