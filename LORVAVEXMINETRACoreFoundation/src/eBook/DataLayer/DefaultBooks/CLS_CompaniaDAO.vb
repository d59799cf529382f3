' Reads and writes the company information record through the book layer, using the connection
' string inherited from CLS_BaseDataObject. For reads, the physical table name is resolved through
' CLS_MAESTRA, all of its rows are selected, and the first row is mapped into a CLS_CompaniaInfo.
' Writes send the same thirteen text columns to Functions.InsertinBook or Functions.UpdateinBook.
' GetCompaniaInfo stores NUM_DOC as Id, and Update later passes that Id as the key of the row to
' change, so a record read here can be written back with its key intact.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess


Namespace eBook.DataLayer.DefaultBooks

    Public Class CLS_CompaniaDAO
        Inherits CLS_BaseDataObject


#Region "Members"

        Public Const m_BookNamePrefix As String = "eFact_CompanyInfo"
#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns Nothing when the table is missing or empty. When several rows exist, only the
        ''' first row returned is mapped, and because the select has no ORDER BY, which row comes
        ''' first is not fixed.
        ''' </summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Try
                Dim _Table As DataTable = Me.GetCompaniaInfoAsTable
                Dim _RowExists As Boolean = (_Table IsNot Nothing AndAlso _Table.Rows.Count > 0)


                Dim _Output As CLS_CompaniaInfo = Nothing
                If _RowExists Then
                    Dim _DataRow As DataRow = _Table.Rows(0)

                    _Output = New CLS_CompaniaInfo()

                    ' CInt throws when NUM_DOC is DBNull; the Catch below then wraps that error in
                    ' its own message.
                    _Output.Id = CInt(_DataRow("NUM_DOC"))
                    ' ToString on a DBNull value gives an empty string, so null text columns
                    ' become "" rather than Nothing.
                    _Output.Rfc = _DataRow("Rfc").ToString
                    _Output.RazonSocial = _DataRow("RazonSocial").ToString


                    _Output.DomicilioFical.Calle = _DataRow("Calle").ToString
                    _Output.DomicilioFical.noExterior = _DataRow("noExterior").ToString
                    _Output.DomicilioFical.noInterior = _DataRow("noInterior").ToString
                    _Output.DomicilioFical.Colonia = _DataRow("Colonia").ToString
                    _Output.DomicilioFical.Localidad = _DataRow("Localidad").ToString
                    _Output.DomicilioFical.Municipio = _DataRow("Municipio").ToString
                    _Output.DomicilioFical.Estado = _DataRow("Estado").ToString
                    _Output.DomicilioFical.Pais = _DataRow("Pais").ToString
                    _Output.DomicilioFical.CodigoPostal = _DataRow("CodigoPostal").ToString
                    _Output.DomicilioFical.Referencia = _DataRow("Referencia").ToString
                    _Output.Telefono = _DataRow("Telefono").ToString


                End If

                Return _Output
            Catch ex As Exception
                ' Any failure, including a missing column name in the row, surfaces with this
                ' message text plus the original message.
                Throw New Exception(String.Format("Error al obtener los datos de la Empresa. Mensaje: {0}", ex.Message))
            End Try
        End Function

        Public Function GetCompaniaInfoAsTable() As DataTable
            Try
                Dim _Maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                ' The physical table name is looked up on every call instead of being cached, and
                ' it is placed into the SQL text without quoting.
                Dim _CompaniaTable As String = _Maestra.GetHeaderTableName(ModEnums.V_CompaniaInfoTableName)
                Dim _Sqlcmd As String = String.Format("SELECT * FROM {0}", _CompaniaTable)
                Dim _Table As DataTable = SqlHelper.ExecuteDatatable(_Sqlcmd, ConnectionString)
                Return _Table
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function GetCompaniaTableSchema() As DataTable
            ' The schema is requested by the logical table name, and no connection string is
            ' passed from this class.
            Dim _Schema As DataTable = Functions.getTableSchema(ModEnums.V_CompaniaInfoTableName)
            Return _Schema
        End Function
        ''' <summary>
        ''' Returns the highest NUM_DOC, or 0 otherwise. For example, an empty table makes MAX
        ''' return DBNull, IsNumeric fails, and the result is 0. A maximum of 7 gives 7, and a
        ''' maximum of 0 or below gives 0.
        ''' </summary>
        Public Function GetDocumentNumber() As Integer
            Dim _Maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Dim _CompaniaTable As String = _Maestra.GetHeaderTableName(ModEnums.V_CompaniaInfoTableName)
            Dim SqlCmd As String = String.Format("SELECT MAX(NUM_DOC) FROM {0}", _CompaniaTable)
            Dim value As Object = SqlHelper.ExecuteScalar(SqlCmd, ConnectionString)
            If value IsNot Nothing AndAlso IsNumeric(value) AndAlso CType(value, Integer) > 0 Then Return CType(value, Integer)
            Return 0
        End Function

        ''' <summary>
        ''' No NUM_DOC value is sent, so the key is left to InsertinBook and the database. The
        ''' return value is whatever InsertinBook reports.
        ''' </summary>
        Public Function Insert(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
            Try
                Dim _Values As New List(Of CLS_FieldValues)


                With CompaniaInfo

                    ' Column names must match those read in GetCompaniaInfo, or a later read will
                    ' fail. Every value is sent as text.
                    _Values.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("RazonSocial", .RazonSocial, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Calle", .DomicilioFical.Calle, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("noExterior", .DomicilioFical.noExterior, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("noInterior", .DomicilioFical.noInterior, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Colonia", .DomicilioFical.Colonia, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Localidad", .DomicilioFical.Localidad, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Municipio", .DomicilioFical.Municipio, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Estado", .DomicilioFical.Estado, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Pais", .DomicilioFical.Pais, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("CodigoPostal", .DomicilioFical.CodigoPostal, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Referencia", .DomicilioFical.Referencia, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Telefono", .Telefono, ModEnums.FieldType.Texto))
                End With

                Dim _Response As Integer = Functions.InsertinBook(ModEnums.V_CompaniaInfoTableName, _Values, Nothing)

                Return _Response
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Sends the same thirteen columns as Insert and identifies the target row by
        ''' CompaniaInfo.Id, which is normally the NUM_DOC loaded by GetCompaniaInfo.
        ''' </summary>
        Public Function Update(ByVal CompaniaInfo As CLS_CompaniaInfo) As Integer
            Try
                Dim _Values As New List(Of CLS_FieldValues)


                With CompaniaInfo

                    _Values.Add(New CLS_FieldValues("Rfc", .Rfc, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("RazonSocial", .RazonSocial, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Calle", .DomicilioFical.Calle, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("noExterior", .DomicilioFical.noExterior, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("noInterior", .DomicilioFical.noInterior, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Colonia", .DomicilioFical.Colonia, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Localidad", .DomicilioFical.Localidad, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Municipio", .DomicilioFical.Municipio, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Estado", .DomicilioFical.Estado, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Pais", .DomicilioFical.Pais, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("CodigoPostal", .DomicilioFical.CodigoPostal, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Referencia", .DomicilioFical.Referencia, ModEnums.FieldType.Texto))
                    _Values.Add(New CLS_FieldValues("Telefono", .Telefono, ModEnums.FieldType.Texto))
                End With


                ' The Integer Id is widened to Long for the key argument, so an Id of 3 is passed
                ' as 3L.
                Dim _Response As Integer = Functions.UpdateinBook(ModEnums.V_CompaniaInfoTableName, _Values, Nothing, CLng(CompaniaInfo.Id))

                Return _Response
            Catch ex As Exception
                Throw ex
            End Try
        End Function

#End Region

    End Class

End Namespace
