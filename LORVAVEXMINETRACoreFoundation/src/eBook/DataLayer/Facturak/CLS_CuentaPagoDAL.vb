' Reads and writes a catalog of payment accounts, each of which links a key and description to an
' accounting account. Every catalog read first asks CLS_MAESTRA for the header table of the
' CuentaPago book, then queries that table. GetEntityObject passes the first matching row to
' GetEntityObjectFromDataRow to build a CLS_CuentaPagoInfo. Insert and Update send CLS_FieldValues
' lists to Functions.InsertinBook and UpdateinBook instead of writing SQL. GetCuentaByDescripcion
' works apart from the catalog: it reads a report view through a different data-access helper.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text


Namespace eBook.DataLayer.Facturak


    Public Class CLS_CuentaPagoDAL
        ''' <summary>
        ''' The methods below take their book name from ModEnums CuentaPago, not from this constant.
        ''' </summary>
        Public Const BookName As String = "RecepcionPagosCuenta"

        ''' <summary>
        ''' ConnectionString is set from the global config only when that config exists and is
        ''' non-empty. Otherwise callers must assign it.
        ''' </summary>
        Sub New()
            If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
                Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString As String

        ''' <summary>
        ''' Returns Nothing when the book has no header table or no row has the given Clave. A
        ''' Nothing Code is searched as an empty string.
        ''' </summary>
        Public Function GetEntityObject(Code As String) As EntityObjects.Facturak.CLS_CuentaPagoInfo
            Dim DT As DataTable, TableName As String
            Dim Result As EntityObjects.Facturak.CLS_CuentaPagoInfo = Nothing
            Dim MDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            TableName = MDAL.GetHeaderTableName(eBook.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim SQL As String = String.Format("SELECT * FROM {0} WHERE [{1}] = '{2}' ", TableName, ModEnums.Fields.Clave, If(Code, String.Empty).Replace("'", "''"))
                DT = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                If DT IsNot Nothing AndAlso DT.Rows.Count > 0 Then
                    Result = GetEntityObjectFromDataRow(DT.Rows(0))
                End If
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Text fields are trimmed, and the accounting account comes from the CuentaM column. Id is
        ''' assigned only when the column is not DBNull, so a NULL Id leaves the object's default.
        ''' </summary>
        Private Function GetEntityObjectFromDataRow(ByVal Row As DataRow) As EntityObjects.Facturak.CLS_CuentaPagoInfo
            Dim Result As EntityObjects.Facturak.CLS_CuentaPagoInfo = Nothing

            If Row IsNot Nothing Then
                Result = New EntityObjects.Facturak.CLS_CuentaPagoInfo
                With Result
                    .Clave = Row(ModEnums.Fields.Clave).ToString().Trim()
                    .CuentaContable = Row(eBook.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.Fields.CuentaM).ToString().Trim()
                    .Descripcion = Row(ModEnums.Fields.Descripcion).ToString().Trim()
                    If Not IsDBNull(Row(ModEnums.Fields.Id)) Then
                        .Id = CInt(Row(ModEnums.Fields.Id))
                    End If
                End With
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Result starts as False, so a missing header table also yields False. COUNT([Id]) skips
        ''' rows whose Id is NULL.
        ''' </summary>
        Public Function TieneRegistros() As Boolean
            Dim Result As Boolean

            Dim MDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableName As String = MDAL.GetHeaderTableName(eBook.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName)
            If Not String.IsNullOrEmpty(TableName) Then
                Dim SQL As String = String.Format("SELECT COUNT([Id]) FROM {0}", TableName)
                Dim Cant As Integer = CInt(SqlHelper.ExecuteScalar(SQL, ConnectionString))
                Result = Cant > 0
            End If

            Return Result
        End Function

        ''' <summary>
        ''' Returns the REPV01 value, aliased Cta, from the newest view row by descending Id whose
        ''' Concepto contains the text. When nothing matches or any exception occurs, the
        ''' empty-string fallback is returned.
        ''' </summary>
        Public Function GetCuentaByDescripcion(Descripcion As String)
            Try
                Dim sSQL As New StringBuilder, DT As DataTable
                sSQL.AppendLine(String.Format("SELECT TOP(1) [REPV01] AS [Cta] FROM [vwReportesPolizasGenericas]"))
                ' Quotes are doubled, but % and _ in the text still act as LIKE wildcards. An
                ' empty or Nothing text gives '%%', which matches every non-NULL Concepto.
                sSQL.AppendLine(String.Format("WHERE [Concepto] LIKE '%{0}%' ", If(Descripcion, String.Empty).Replace("'", "''")))
                sSQL.AppendLine(String.Format("ORDER BY [Id] DESC"))

                DT = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(sSQL.ToString(), ConnectionString)

                Dim Tiene As Boolean = DT IsNot Nothing And DT.Rows.Count > 0
                If Tiene Then
                    ' The raw cell value is returned, so a NULL REPV01 comes back as DBNull rather
                    ' than String.Empty.
                    Return DT.Rows(0)("Cta")
                End If
            Catch

            End Try

            Return String.Empty
        End Function

        ''' <summary>
        ''' Sends Clave, Descripcion and CuentaM with their field types, but no Id. Whatever
        ''' InsertinBook returns is passed back unchanged.
        ''' </summary>
        Public Function Insert(CuentaPagoInfo As eBook.EntityObjects.Facturak.CLS_CuentaPagoInfo) As Integer
            Dim Values As New List(Of CLS_FieldValues)

            With CuentaPagoInfo
                Values.Add(New CLS_FieldValues(ModEnums.Fields.Clave, .Clave, eBook.DataLayer.ModEnums.FieldType.Clave))
                Values.Add(New CLS_FieldValues(ModEnums.Fields.Descripcion, .Descripcion, eBook.DataLayer.ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(eBook.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.Fields.CuentaM, .CuentaContable, eBook.DataLayer.ModEnums.FieldType.Clave))
            End With

            Dim Result = Functions.InsertinBook(eBOOK.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName, Values, Nothing, ConnectionString)
            Return Result
        End Function

        ''' <summary>
        ''' Clave is left out, so an update never changes the key. The row to change is chosen by
        ''' CuentaPagoInfo.Id.
        ''' </summary>
        Public Function Update(CuentaPagoInfo As eBook.EntityObjects.Facturak.CLS_CuentaPagoInfo) As Integer
            Dim Values As New List(Of CLS_FieldValues)

            With CuentaPagoInfo
                Values.Add(New CLS_FieldValues(ModEnums.Fields.Descripcion, .Descripcion, eBook.DataLayer.ModEnums.FieldType.Texto))
                Values.Add(New CLS_FieldValues(eBook.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.Fields.CuentaM, .CuentaContable, eBook.DataLayer.ModEnums.FieldType.Clave))
            End With

            Dim Result = Functions.UpdateinBook(eBOOK.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName, Values, Nothing, CuentaPagoInfo.Id, ConnectionString)
            Return Result
        End Function

        ''' <summary>
        ''' Feeds a lookup grid with fixed aliases: IdentityField, Codigo, Descripcion and [Cuenta
        ''' Contable]. Unlike the other reads, a missing header table throws here instead of
        ''' returning an empty result.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim MDAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TableHeaderName As String = MDAL.GetHeaderTableName(eBOOK.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName)
            If Not String.IsNullOrEmpty(TableHeaderName) Then
                Dim SQL As String = String.Format("SELECT {0} AS [IdentityField], {1} AS [Codigo], {2} AS [Descripcion], {3} AS [Cuenta Contable] FROM {4}",
                                                  ModEnums.Fields.Id,
                                                  ModEnums.Fields.Clave,
                                                  ModEnums.Fields.Descripcion,
                                                  eBOOK.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.Fields.CuentaM,
                                                  TableHeaderName)

                Return SqlHelper.ExecuteDatatable(SQL, ConnectionString)
            Else
                Throw New Exception(String.Format("No se encuentra el libro de texto '{0}'.", eBOOK.EntityObjects.ModEnums.Catalogos.Facturak.CuentaPago.BookName))
            End If
        End Function

    End Class

End Namespace
