Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Front.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Front.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Core


Namespace eBOOK.DataLayer.DefaultBooks
''' <summary>
''' Reads and writes the rows of the worker book, whose physical header table name is looked up at
''' run time through CLS_MAESTRA or Functions.GetHeaderTableName, and builds several report and
''' search queries by composing SQL text. GetClient is the one row-to-object mapper, and both
''' GetTrabajador and FindBy pass their rows through it. Insert and Update turn a CLS_ClientInfo
''' into a list of column, value and type entries and hand that list to Functions.InsertinBook or
''' UpdateinBook. Every query method reads ConnectionString, which the constructor fills from the
''' global configuration only when one is present. Apart from the constructor, each method catches
''' any exception, writes a formatted message to the console, and throws a new Exception that
''' carries only that text.
''' </summary>
Public Class CLS_TrabajadorDAL

#Region "Public properies"
    Public Const BookName As String = "eTrabajador"

    ''' <summary>
    ''' Passed to every SQL helper call and to each CLS_MAESTRA instance created here. It stays
    ''' Nothing when the constructor finds no configured system connection string, so callers must
    ''' assign it before using any query method in that case.
    ''' </summary>
    Public Property ConnectionString As String
#End Region

#Region "Public methods"

    Sub New()
        ' The connection string is copied only when both the configuration object exists and its
        ' string is non-empty. Otherwise the property keeps its initial value and nothing is
        ' thrown at this point.
        If PROCNASA.GLOBAL.CONFIG IsNot Nothing AndAlso
           Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then
            Me.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
        End If
    End Sub


#Region "Trabajador"

    ''' <summary>
    ''' Get Trabajador container information
    ''' </summary>
    ''' <param name="Id">ClientId required</param>
    ''' <returns>Trabajador information</returns>
    ''' <remarks></remarks>
    Public Function GetTrabajador(ByVal Id As Long) As CLS_ClientInfo
        ' RetObject is never assigned. It is returned only on the path where the table name is
        ' empty and the message box has been shown, so the caller receives Nothing there instead
        ' of an exception.
        Dim RetObject As CLS_ClientInfo = Nothing

        Try

            Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' An empty table name means the worker book has no header table configured. This
            ' method treats that case as a UI notice rather than an error.
            Dim tableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
            If Not String.IsNullOrEmpty(tableName) Then

                ' The numeric Id is written directly into the text. For example, Id 42 gives
                ' "SELECT trabajador.* FROM <table> trabajador WHERE trabajador.Id = 42". Only the
                ' first returned row is mapped.
                Dim sql As String = String.Format("SELECT trabajador.* FROM {0} trabajador WHERE trabajador.Id = {1}", tableName, Id)
                Dim dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql, ConnectionString)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    ' The mapped object is returned from inside the Try, so any failure inside
                    ' GetClient is caught below and wrapped a second time, this time with
                    ' MsgCustomCode1.
                    Return GetClient(dt.Rows(0))
                Else
                    ' A missing row is raised here and immediately caught by the Catch below. The
                    ' caller therefore sees MsgCustomCode1 wrapped around MsgCode1, never Nothing.
                    Throw New Exception(SKT.MsgCode1)
                End If
            Else
                ' Shows a Windows Forms dialog from the data layer. This call blocks until the
                ' user closes it, and then execution falls through to return Nothing.
                MessageBox.Show(String.Format(SKT.MsgCustomCode2, ModBooks.eTrabajador))
            End If

        Catch ex As Exception
            ' The rethrown exception keeps only the formatted text. The original exception type
            ' and stack trace are not attached as an inner exception, so callers can only inspect
            ' the message.
            Dim msg As String = String.Format(SKT.MsgCustomCode1, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Get a Customer object from datarow
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClient(ByVal Row As DataRow) As CLS_ClientInfo
        ' Maps one result row to a new CLS_ClientInfo. Every column read below must exist in the
        ' row, or Row.Item throws and the error is rewrapped with MsgCustomCode7.
        Dim RetObject As CLS_ClientInfo = Nothing
        Try
            ' A Nothing row throws MsgCustomCode5, and the Catch below turns it into a
            ' MsgCustomCode7 message that embeds the first one.
            If Row IsNot Nothing Then

                Dim c As New CLS_ClientInfo
                With c
                    ' Text columns are read with ToString and Trim. A DBNull value becomes an
                    ' empty string through DBNull.ToString, and padding from fixed-width columns
                    ' is removed, so these properties are never Nothing after mapping.
                    .Calle = Row.Item(SKT.eCalle).ToString.Trim
                    .Clave = Row.Item(SKT.eClave).ToString.Trim
                    ' Non-text columns are assigned only when they are not DBNull, so a null
                    ' column leaves the property at whatever default CLS_ClientInfo gives it. The
                    ' assignment from Object relies on implicit conversion, so a stored value that
                    ' cannot convert to the property type throws.
                    If Not IsDBNull(Row.Item(SKT.eCodigoPostal)) Then
                        .CodigoPostal = Row.Item(SKT.eCodigoPostal)
                    End If
                    .Colonia = Row.Item(SKT.eColonia).ToString.Trim
                    If Not IsDBNull(Row.Item(SKT.eCoreBusinessId)) Then
                        .CoreBusinessId = Row.Item(SKT.eCoreBusinessId)
                    End If
                    .Email = Row.Item(SKT.eEmail).ToString.Trim
                    .Estado = Row.Item(SKT.eEstado).ToString.Trim
                    If Not IsDBNull(Row.Item(SKT.eExecutiveID)) Then
                        .ExecutiveId = Row.Item(SKT.eExecutiveID)
                    End If
                    If Not IsDBNull(Row.Item(SKT.eEmpresaPadre)) Then
                        .EmpresaPadre = Row.Item(SKT.eEmpresaPadre)
                    End If
                    If Not IsDBNull(Row.Item(SKT.eId)) Then
                        .Id = Row.Item(SKT.eId)
                    End If
                    If Not IsDBNull(Row.Item(SKT.eIdEstado)) Then
                        .IdEstado = Row.Item(SKT.eIdEstado)
                    End If
                    ' Only a stored value equal to 1 sets IsActive to True. Null, 0, 2 or any
                    ' other value leave the default. This matches Insert and Update, which store
                    ' True as 1 and False as 0.
                    If Not IsDBNull(Row.Item(SKT.eIsActive)) AndAlso Row.Item(SKT.eIsActive) = 1 Then
                        .IsActive = True
                    End If
                    .Localidad = Row.Item(SKT.eLocalidad).ToString.Trim
                    If Not IsDBNull(Row.Item(SKT.eMarketSegmentId)) Then
                        .MarketSegmentId = Row.Item(SKT.eMarketSegmentId)
                    End If
                    .Municipio = Row.Item(SKT.eMunicipio).ToString.Trim
                    .NoExterior = Row.Item(SKT.eNoExterior).ToString.Trim
                    .NoInterior = Row.Item(SKT.eNoInterior).ToString.Trim
                    .NombreComercial = Row.Item(SKT.eNombreComercial).ToString.Trim
                    .Pais = Row.Item(SKT.ePais).ToString.Trim
                    .RazonSocial = Row.Item(SKT.eRazonSocial).ToString.Trim
                    .Referencia = Row.Item(SKT.eReferencia).ToString.Trim
                    .RFC = Row.Item(SKT.eRFC).ToString.Trim
                    If Not IsDBNull(Row.Item(SKT.eRFCTipo)) Then
                        ' The stored integer converts to the RFCType property type. Insert and
                        ' Update write it back as an Integer, so the round trip keeps the same
                        ' number.
                        .RFCType = Row.Item(SKT.eRFCTipo)
                    End If
                    If Not IsDBNull(Row.Item(SKT.eStatusId)) Then
                        .StatusId = Row.Item(SKT.eStatusId)
                    End If
                    .Web = Row.Item(SKT.eWeb).ToString.Trim
                    .Observaciones = Row.Item(SKT.eObservaciones).ToString.Trim
                    If Not IsDBNull(Row.Item(SKT.eDiasCredito)) Then
                        .DiasCredito = Row.Item(SKT.eDiasCredito)
                    End If

                End With
                ' The object is published only after every column has been read, so a failure
                ' partway through never returns a half-filled object.
                RetObject = c
            Else
                Throw New Exception(SKT.MsgCustomCode5)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode7, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Insert a new Client
    ''' </summary>
    ''' <param name="Client">Client info</param>
    ''' <returns>Inserted Id</returns>
    ''' <remarks></remarks>
    Public Function Insert(ByVal Client As eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) As Integer
        ' Returns the Id produced by Functions.InsertinBook. The value stays 0 only if the helper
        ' itself returns 0, because every failure path throws.
        Dim NewId As Integer
        Try
            If Client IsNot Nothing Then
                ' Lists every mapped property except Id, which the insert does not supply. Each
                ' entry pairs an SKT column name with a value and with Texto or Numero, the same
                ' column set that GetClient reads back.
                Dim lst As New List(Of Common.DataLayer.CLS_FieldValues)
                With Client
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCalle, .Calle, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eClave, .Clave, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCodigoPostal, .CodigoPostal, ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eColonia, .Colonia, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCoreBusinessId, .CoreBusinessId, ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEmail, .Email, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEstado, .Estado, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eExecutiveID, .ExecutiveId, ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEmpresaPadre, .EmpresaPadre, ModEnums.FieldType.Numero))
                    ' IsActive is encoded as 1 or 0. GetClient and GetSimpleHelpTable both test
                    ' for exactly 1, so this encoding has to stay in step with them.
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eIsActive, IIf(.IsActive = True, 1, 0), ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eLocalidad, .Localidad, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eMarketSegmentId, .MarketSegmentId, ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eMunicipio, .Municipio, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNoExterior, .NoExterior, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNoInterior, .NoInterior, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNombreComercial, .NombreComercial, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.ePais, .Pais, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRazonSocial, .RazonSocial, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eReferencia, .Referencia, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRFC, .RFC, ModEnums.FieldType.Texto))
                    ' RFCType and IdEstado are cast to Integer so that they go to the book as
                    ' plain numbers rather than as their property types.
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRFCTipo, CType(.RFCType, Integer), ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eStatusId, .StatusId, ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eWeb, .Web, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eObservaciones, .Observaciones, ModEnums.FieldType.Texto))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eIdEstado, CType(.IdEstado, Integer), ModEnums.FieldType.Numero))
                    lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eDiasCredito, .DiasCredito, ModEnums.FieldType.Numero))

                End With

                ' The third argument is passed as Nothing. The table is chosen through
                ' ModBooks.eTrabajador inside the helper, not from a name resolved here.
                NewId = Functions.InsertinBook(ModBooks.eTrabajador, lst, Nothing, ConnectionString)
            Else
                ' A Nothing client throws MsgCode, which the Catch rewraps with MsgCustomCode9.
                Throw New Exception(SKT.MsgCode)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode9, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return NewId
    End Function

    ''' <summary>
    ''' Update a client
    ''' </summary>
    ''' <param name="Client">Client Info</param>
    ''' <returns>Affected rows</returns>
    ''' <remarks></remarks>
    Public Function Update(ByVal Client As eBOOK.EntityObjects.DefaultBooks.CLS_ClientInfo) As Integer
        ' Returns the affected-row count reported by Functions.UpdateinBook. As with Insert, every
        ' failure path throws instead of returning 0.
        Dim Affected As Integer
        Try
            If Client IsNot Nothing Then
                With Client
                    ' Builds the same entries as Insert, with the Id column added first. The row
                    ' to change is identified separately by .Id in the UpdateinBook call, so .Id
                    ' must hold the stored row's Id.
                    Dim lst As New List(Of Common.DataLayer.CLS_FieldValues)
                    With Client
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eId, .Id, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCalle, .Calle, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eClave, .Clave, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCodigoPostal, .CodigoPostal, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eColonia, .Colonia, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eCoreBusinessId, .CoreBusinessId, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEmail, .Email, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEstado, .Estado, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eExecutiveID, .ExecutiveId, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eEmpresaPadre, .EmpresaPadre, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eIsActive, IIf(.IsActive = True, 1, 0), ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eLocalidad, .Localidad, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eMarketSegmentId, .MarketSegmentId, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eMunicipio, .Municipio, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNoExterior, .NoExterior, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNoInterior, .NoInterior, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eNombreComercial, .NombreComercial, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.ePais, .Pais, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRazonSocial, .RazonSocial, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eReferencia, .Referencia, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRFC, .RFC, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eRFCTipo, CType(.RFCType, Integer), ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eStatusId, .StatusId, ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eWeb, .Web, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eObservaciones, .Observaciones, ModEnums.FieldType.Texto))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eIdEstado, CType(.IdEstado, Integer), ModEnums.FieldType.Numero))
                        lst.Add(New Common.DataLayer.CLS_FieldValues(SKT.eDiasCredito, .DiasCredito, ModEnums.FieldType.Numero))
                    End With

                    ' Inside the outer With block, .Id refers to Client.Id. An Id that matches no
                    ' row simply yields whatever count the helper reports, with no exception
                    ' raised here.
                    Affected = Functions.UpdateinBook(ModBooks.eTrabajador, lst, Nothing, .Id, ConnectionString)
                End With
            Else
                ' A Nothing client throws MsgCode, which is rewrapped with MsgCustomCode11.
                Throw New Exception(SKT.MsgCode)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode11, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return Affected
    End Function

    ''' <summary>
    ''' Find client by an object 
    ''' </summary>
    ''' <param name="Client">client with data to search</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindBy(ByVal Client As CLS_ClientInfo) As List(Of CLS_ClientInfo)
        ' Stays Nothing when no row matches. Callers get Nothing rather than an empty list for an
        ' empty result.
        Dim RetObject As List(Of CLS_ClientInfo) = Nothing
        Try

            If Client IsNot Nothing Then

                Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                Dim tableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
                If Not String.IsNullOrEmpty(tableName) Then

                    Dim sb As New Text.StringBuilder
                    ' Works as query by example. Each property that differs from a freshly
                    ' constructed CLS_ClientInfo becomes an equality filter, and properties left
                    ' at their defaults are ignored, so a search for a default value such as Id 0
                    ' cannot be expressed. The string comparisons call Trim on each property, so
                    ' every string property of Client must be non-Nothing or a
                    ' NullReferenceException is wrapped and rethrown.
                    Dim EmptyClient As New CLS_ClientInfo
                    With Client
                        ' The trimmed, upper-cased comparison only decides whether to filter. The
                        ' value put into the SQL is the original untrimmed text passed through
                        ' sqlEscape, so " abc" filters on " abc".
                        If Not .Calle.Trim.ToUpper = EmptyClient.Calle.Trim.ToUpper Then
                            ' " AND " is added only when earlier conditions exist. For example,
                            ' with Calle and Clave set, the text becomes "client.<calle> = 'X' AND
                            ' client.<clave> = 'Y'".
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eCalle, sqlEscape(.Calle))
                        End If
                        If Not .Clave.Trim.ToUpper = EmptyClient.Clave.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eClave, sqlEscape(.Clave))
                        End If
                        ' CodigoPostal is compared with =, then escaped and quoted like a string
                        ' in the SQL.
                        If Not .CodigoPostal = EmptyClient.CodigoPostal Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eCodigoPostal, sqlEscape(.CodigoPostal))
                        End If
                        If Not .Colonia.Trim.ToUpper = EmptyClient.Colonia.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eColonia, sqlEscape(.Colonia))
                        End If
                        If Not .EmpresaPadre = EmptyClient.EmpresaPadre Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            ' Numeric fields such as EmpresaPadre are written inside quotes
                            ' without escaping. The database has to convert the quoted text to the
                            ' column type.
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eEmpresaPadre, .EmpresaPadre)
                        End If
                        If Not .Estado.Trim.ToUpper = EmptyClient.Estado.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eEstado, sqlEscape(.Estado))
                        End If
                        If Not .Id = EmptyClient.Id Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            ' Id is the only condition written without quotes. Its column name is
                            ' concatenated into the format string instead of being passed as an
                            ' argument.
                            sb.AppendFormat("client." & SKT.eId & " = {0}", .Id)
                        End If
                        If Not .IdEstado = EmptyClient.IdEstado Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eIdEstado, .IdEstado)
                        End If
                        If Not .Localidad.Trim.ToUpper = EmptyClient.Localidad.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eLocalidad, sqlEscape(.Localidad))
                        End If
                        If Not .Municipio.Trim.ToUpper = EmptyClient.Municipio.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eMunicipio, sqlEscape(.Municipio))
                        End If
                        If Not .NoExterior.Trim.ToUpper = EmptyClient.NoExterior.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eNoExterior, sqlEscape(.NoExterior))
                        End If
                        If Not .NoInterior.Trim.ToUpper = EmptyClient.NoInterior.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eNoInterior, sqlEscape(.NoInterior))
                        End If
                        If Not .NombreComercial.Trim.ToUpper = EmptyClient.NombreComercial.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eNombreComercial, sqlEscape(.NombreComercial))
                        End If
                        If Not .Pais.Trim.ToUpper = EmptyClient.Pais.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.ePais, sqlEscape(.Pais))
                        End If
                        If Not .RazonSocial.Trim.ToUpper = EmptyClient.RazonSocial.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eRazonSocial, sqlEscape(.RazonSocial))
                        End If
                        If Not .Referencia.Trim.ToUpper = EmptyClient.Referencia.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eReferencia, sqlEscape(.Referencia))
                        End If
                        If Not .RFC.Trim.ToUpper = EmptyClient.RFC.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eRFC, sqlEscape(.RFC))
                        End If
                        ' RFCType is compared against the default enum value and formatted as it
                        ' stands into the quoted condition.
                        If Not .RFCType = EmptyClient.RFCType Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eRFCTipo, .RFCType)
                        End If
                        If Not .StatusId = EmptyClient.StatusId Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eStatusId, .StatusId)
                        End If
                        If Not .Web.Trim.ToUpper = EmptyClient.Web.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eWeb, sqlEscape(.Web))
                        End If
                        If Not .CoreBusinessId = EmptyClient.CoreBusinessId Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eCoreBusinessId, .CoreBusinessId)
                        End If
                        If Not .ExecutiveId = EmptyClient.ExecutiveId Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eExecutiveID, .ExecutiveId)
                        End If
                        If Not .MarketSegmentId = EmptyClient.MarketSegmentId Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eMarketSegmentId, .MarketSegmentId)
                        End If
                        If Not .Email.Trim.ToUpper = EmptyClient.Email.Trim.ToUpper Then
                            If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                            sb.AppendFormat("client.{0} = '{1}'", SKT.eEmail, sqlEscape(.Email))
                        End If
                    End With

                    ' The soft-delete condition is always added. A Client with every property at
                    ' its default therefore produces "WHERE client.CLS_deleted = 0" and returns
                    ' every non-deleted row.
                    If sb.ToString.Trim <> String.Empty Then sb.Append(" AND ")
                    sb.Append("client.CLS_deleted = 0")


                    ' Results are ordered by the commercial-name column, and the alias "client"
                    ' matches the one used in every condition above.
                    Dim sql As String = String.Format("SELECT client.* FROM {0} client WHERE {1} ORDER BY client.{2}", tableName, sb.ToString, SKT.eNombreComercial)
                    ' Uses SQLDisconectedSchema.ExecuteDatatable here, while GetTrabajador uses
                    ' PROCNASA.DataAccess.SqlHelper for a similar select.
                    Dim dt As DataTable = SQLDisconectedSchema.ExecuteDatatable(sql, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Dim lstRetObject As New List(Of CLS_ClientInfo)
                        For Each r As DataRow In dt.Rows
                            ' Rows with a null Id are skipped rather than mapped. The list can
                            ' therefore be shorter than dt.Rows, and it can even be empty yet
                            ' non-Nothing.
                            If Not IsDBNull(r.Item(SKT.eId)) Then
                                lstRetObject.Add(GetClient(r))
                            End If
                        Next
                        RetObject = lstRetObject
                    End If

                Else
                    ' Unlike GetTrabajador, a missing table name here throws instead of showing a
                    ' dialog. The error reaches the caller wrapped in MsgCustomCode10.
                    Throw New Exception(String.Format(SKT.MsgCustomCode2, ModBooks.eTrabajador))
                End If

            Else
                'Throw exception
                Throw New Exception(SKT.MsgCustomCode12)
            End If

        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode10, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function


#End Region

#Region "GetHelper"

    ''' <summary>
    ''' Returns the Id, RFC and commercial-name columns for lookup lists. For example, the query
    ''' reads "SELECT &lt;id&gt;, &lt;rfc&gt;, &lt;nombre&gt; FROM &lt;table&gt; WHERE &lt;id&gt;
    ''' &gt; 0 AND &lt;activo&gt; = 1". It has no CLS_deleted filter, so inactive rows are excluded
    ''' but deleted rows are not.
    ''' </summary>
    Public Function GetSimpleHelpTable() As DataTable
        Dim RetObject As DataTable = Nothing
        Try
            Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim tableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
            If Not String.IsNullOrEmpty(tableName) Then

                Dim sql As New Text.StringBuilder
                sql.Append(String.Format("SELECT {0}, {1}", SKT.eId, SKT.eRFC))
                sql.Append(String.Format(", {0} FROM {1}", SKT.eNombreComercial, tableName))
                ' The test for IsActive = 1 relies on the 1/0 encoding that Insert and Update
                ' write.
                sql.Append(String.Format(" WHERE {0} > 0 AND {1} = 1", SKT.eId, SKT.eIsActive))
                RetObject = SQLDisconectedSchema.ExecuteDatatable(sql.ToString, ConnectionString)
            Else
                ' A missing table name throws MsgCustomCode2, which is rewrapped with
                ' MsgCustomCode15.
                Throw New Exception(String.Format(SKT.MsgCustomCode2, ModBooks.eTrabajador))
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode15, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Obtiene clases por clave
    ''' </summary>
    ''' <param name="clave">clave</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetClientsByClave(ByVal clave As String) As DataTable
        Dim RetObject As DataTable = Nothing
        Try
            ' Names a fixed table and literal column names rather than resolving the book's header
            ' table or using the SKT column constants. Unlike GetSimpleHelpTable, it filters out
            ' soft-deleted rows.
            Dim sql As String = "SELECT Id, RFC, NombreComercial FROM BE_TRABAJADOR WHERE CLS_deleted=0"
            ' A Nothing clave is treated as an empty string, so the match becomes Clave = ''. The
            ' match is exact, not a prefix match.
            sql &= " AND Clave = '" & sqlEscape(If(clave, String.Empty)) & "'"
            RetObject = SQLDisconectedSchema.ExecuteDatatable(sql, ConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener lista de clientes por clave. Detalle: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Rewrites the parent link of several workers at once. Each row supplies the new parent value
    ''' in its SKT.eTrabajadorId column and the target row's Id in its SKT.eTrabajadorKey column.
    ''' For example, values 7 and 12 give "UPDATE &lt;table&gt; SET &lt;EmpresaPadre&gt; = 7 WHERE
    ''' &lt;Id&gt; = 12;".
    ''' </summary>
    Public Function UpdateTrabajadorTree(ByVal Rows() As DataRow) As Boolean
        Dim RetObject As Boolean
        Try
            ' A Nothing array throws, while an empty array skips the database entirely and still
            ' returns True.
            If Rows IsNot Nothing Then

                If Rows.Length > 0 Then

                    Dim sb As New Text.StringBuilder
                    Dim childField As String = SKT.eEmpresaPadre
                    For Each row As DataRow In Rows
                        ' Both row values are written unquoted, so they must be numeric. A DBNull
                        ' formats as empty text, which leaves "SET x = " in the statement, and the
                        ' whole batch then fails at the database.
                        sb.Append(String.Format("UPDATE {0} SET {1} = {2}", Functions.GetHeaderTableName(ModBooks.eTrabajador), childField, row(SKT.eTrabajadorId)))
                        sb.Append(String.Format(" WHERE {0} = {1};", SKT.eId, row(SKT.eTrabajadorKey)))
                    Next

                    ' All statements, separated by semicolons, go to the database in a single
                    ' ExecuteNonQuery call, so the number of rows sent sets the size of the batch.
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sb.ToString, ConnectionString)

                End If

                ' Every path that does not throw returns True. A failure is reported only through
                ' the rewrapped exception, never as False.
                RetObject = True
            Else
                Throw New Exception("No arbol que actualizar!")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al intentar actualizar el arbol de trabajadores. Detalle: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Get simple search table
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSimpleSearchTable(ByVal ComercialName As String, ByVal RFC As String,
                                         ByVal Code As String, ByVal CoreBusinessId As Integer,
                                         ByVal ExecutiveId As Integer, ByVal MarketSegmentId As Integer, ByVal StatusId As Integer,
                                         ByVal ContactName As String, ByVal CountryId As Integer, ByVal StateId As Integer,
                                         ByVal Phone As String, ByVal CampainId As Integer) As DataTable
        ' Combines optional filters with AND. String parameters apply when non-empty, and Integer
        ' parameters apply when greater than 0, so passing 0 or an empty string disables a filter.
        ' For example, ComercialName "Ana" with every other parameter empty or 0 gives
        ' "Trabajador.<nombre> LIKE 'Ana%' AND trabajador.<id> > 0 ORDER BY ...".
        Dim RetObject As DataTable = Nothing
        Try
            Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TrabajadorTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
            Dim CampainTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajadorCampain)
            Dim TransaccionesTableName As String = DAL.GetHeaderTableName(ModBooks.eVentasTransaccion)
            Dim ApuntesTableName As String = DAL.GetHeaderTableName(ModBooks.eApunte)
            Dim ArbolTrabajadorTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajadorTree)
            Dim ContactoTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador_Contacto)
            Dim EmpresaTableName As String = DAL.GetHeaderTableName(ModBooks.eEmpresa)
            Dim RSVCentroConsumoTableName As String = DAL.GetHeaderTableName(ModBooks.eRSV_CentroConsumo)
            Dim PuntoVentaTableName As String = DAL.GetHeaderTableName(ModBooks.ePuntoVenta)

            ' Only five of the resolved names are tested. ArbolTrabajador, Contacto, Empresa and
            ' PuntoVenta are placed into the joins and subqueries as returned.
            If Not String.IsNullOrEmpty(TrabajadorTableName) AndAlso
                Not String.IsNullOrEmpty(CampainTableName) AndAlso
                Not String.IsNullOrEmpty(TransaccionesTableName) AndAlso
                Not String.IsNullOrEmpty(ApuntesTableName) AndAlso
                Not String.IsNullOrEmpty(RSVCentroConsumoTableName) Then

                Dim sb As New Text.StringBuilder

                If Not String.IsNullOrEmpty(ComercialName) Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    ' Name and RFC are prefix matches through LIKE 'value%'. Their input is
                    ' escaped with ModFunciones.sqlEscape, but % or _ typed by the user still act
                    ' as LIKE wildcards.
                    sb.AppendFormat("Trabajador.{0} LIKE '{1}%'", SKT.eNombreComercial, ModFunciones.sqlEscape(ComercialName))
                End If

                If Not String.IsNullOrEmpty(RFC) Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0} LIKE '{1}%'", SKT.eRFC, ModFunciones.sqlEscape(RFC))
                End If

                If Not String.IsNullOrEmpty(Code) Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    ' Code is an exact match. Numeric filters such as CoreBusinessId are compared
                    ' as quoted text.
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eClave, ModFunciones.sqlEscape(Code))
                End If

                If CoreBusinessId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eCoreBusinessId, CoreBusinessId)
                End If

                If ExecutiveId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eExecutiveID, ExecutiveId)
                End If

                If MarketSegmentId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eMarketSegmentId, MarketSegmentId)
                End If

                If StatusId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eStatusId, StatusId)
                End If

                ' A contact name selects workers whose Id appears in the campaign table with a
                ' Valor that starts with the given text. It works as a subquery, not as a join, so
                ' the worker rows are not duplicated.
                If Not String.IsNullOrEmpty(ContactName) Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.Append(String.Format(" trabajador.{0} in ", SKT.eId))
                    sb.Append(String.Format(" (SELECT DISTINCT {0} FROM {1} WHERE ", SKT.eTrabajadorId, CampainTableName))
                    sb.Append(String.Format(" {0} LIKE '{1}%') ", SKT.eValor, sqlEscape(ContactName), SKT.eId))
                End If

                If CountryId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eCountryId, CountryId)
                End If

                If StateId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.AppendFormat("Trabajador.{0}='{1}'", SKT.eIdEstado, StateId)
                End If

                If Not String.IsNullOrEmpty(Phone) Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    ' The phone filter is a prefix match on the phones column and is escaped with
                    ' PROCNASA.Funciones.sqlEscape.
                    sb.AppendFormat("Trabajador.{0} LIKE '{1}%'", SKT.eTelefonos, PROCNASA.Funciones.sqlEscape(Phone))
                End If

                ' The campaign filter keeps workers whose Id appears in the point-of-sale table
                ' for that campaign Id.
                If CampainId > 0 Then
                    If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                    sb.Append(String.Format(" trabajador.{0} in (SELECT DISTINCT {1} FROM {2} ", SKT.eId, SKT.eTrabajadorId, PuntoVentaTableName))
                    sb.Append(String.Format(" WHERE {0}={1}) ", SKT.eCampainId, CampainId, SKT.eId))
                End If

                ' The Id > 0 test and the ORDER BY clause are placed at the end of the condition
                ' text. For that reason the WHERE text must be the last part appended to the
                ' select at the end, or anything added after it would follow the ORDER BY.
                If Not String.IsNullOrEmpty(sb.ToString.Trim) Then sb.Append(" AND ")
                sb.Append(String.Format(" trabajador.{0} > 0 ORDER BY Trabajador.{1}", SKT.eId, SKT.eNombreComercial))

                ' The select list takes State.NameField and Country.NameField as they are given.
                ' Those expressions are resolved against the State and Country aliases joined
                ' below.
                Dim selectSql As New Text.StringBuilder
                selectSql.Append(String.Format("SELECT Trabajador.{0}, Trabajador.{1} ", SKT.eId, SKT.eClave))
                selectSql.Append(String.Format(", Trabajador.{0} ", SKT.eNombreComercial))
                selectSql.Append(String.Format(", Trabajador.{0}, Trabajador.{1} ", SKT.eRFC, SKT.eNombreSecundario))
                selectSql.Append(String.Format(", {0} ", State.NameField))
                selectSql.Append(String.Format(", {0} ", Country.NameField))
                ' Valor is selected twice, the second time under the alias Contacto, so the result
                ' carries both column names.
                selectSql.Append(String.Format(", Trabajador.{0}", SKT.eValor))
                selectSql.Append(String.Format(", Trabajador.{0} AS Contacto", SKT.eValor))
                selectSql.Append(String.Format(" FROM {0} as trabajador", TrabajadorTableName))
                ' The lookups use LEFT JOINs so that workers without a matching row are kept, with
                ' nulls in the joined columns. A join key that matches several rows repeats the
                ' worker in the result.
                selectSql.Append(String.Format(" LEFT JOIN {0} CoreBusiness on Trabajador.{1}=CoreBusiness.Id ", TransaccionesTableName, SKT.eCoreBusinessId))
                selectSql.Append(String.Format(" LEFT JOIN {0} Executive on Trabajador.{1}=Executive.Id ", ApuntesTableName, SKT.eExecutiveID))
                selectSql.Append(String.Format(" LEFT JOIN {0} MarketSegment on Trabajador.{1}=MarketSegment.{2} ", ArbolTrabajadorTableName, SKT.eMarketSegmentId, SKT.eId))
                selectSql.Append(String.Format(" LEFT JOIN {0} Status on Trabajador.{1}=Status.{2} ", ContactoTableName, SKT.eStatusId, SKT.eId))
                selectSql.Append(String.Format(" LEFT JOIN {0} Country on Trabajador.{1}=Country.Id ", EmpresaTableName, SKT.eCountryId))
                selectSql.Append(String.Format(" LEFT JOIN {0} State on Trabajador.{1}=State.Id ", RSVCentroConsumoTableName, SKT.eIdEstado))
                selectSql.Append(String.Format(" WHERE {0}", sb.ToString))

                RetObject = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(selectSql.ToString, ConnectionString)
            Else
                ' Raised when any of the five tested table names is empty. The caller receives it
                ' wrapped in MsgCustomCode17.
                Throw New Exception(SKT.MsgCustomCode19)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode17, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Produces a production report as two result sets joined with UNION ALL. The first sums
    ''' VentaSinIva per worker inside the date range, linked to its group through a shared Clave.
    ''' The second adds one zero-total row for each pairing of a group with a worker that shares its
    ''' Clave. Ordering by cadena keeps the rows of each group together.
    ''' </summary>
    Public Function GetTrabajadorTreeProduction(ByVal HotelId As Integer, ByVal InitialDate As Date, ByVal FinalDate As Date) As DataTable
        Dim RetObject As DataTable = Nothing
        Try
            Dim sql As New System.Text.StringBuilder
            ' The group table's book comes from the general configuration's FR240010BookId rather
            ' than from ModBooks.
            Dim localconfig As CLS_GeneralConfigInfo = CLS_GeneralConfigDAL.GetEntityObject
            Dim sb As New System.Text.StringBuilder
            ' The hotel filter text is built once and reused in both halves of the union. HotelId
            ' 0 or less disables it.
            If HotelId > 0 Then
                sb.Append(String.Format(" AND trabajador." & SKT.eHotelId & " = {0}", HotelId))
            End If
            ' The date range is half-open and compares dates without their time part. With
            ' InitialDate D1 and FinalDate D2, rows match when fecha >= D1 and fecha < D2 plus one
            ' day, so transactions at any time on D2 are included.
            Dim dateFilter As String = String.Format(" AND transaccion." & SKT.eFecha & " >= '{0}' AND transaccion." & SKT.eFecha & " < '{1}'",
                                    Format(InitialDate, "yyyy-MM-dd"), Format(FinalDate.AddDays(1), "yyyy-MM-dd"))

            Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim TrabajadorTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
            Dim EmpresaGroupTableName As String = DAL.GetHeaderTableName(localconfig.FR240010BookId)
            Dim TransaccionesTableName As String = DAL.GetHeaderTableName(ModBooks.eVentasTransaccion)

            sql.AppendLine("SELECT produccion.* FROM")
            sql.AppendLine(" (")
            sql.AppendLine(" SELECT")
            ' MIN of the worker Id is needed because the grouping uses EmpresaPadre, Clave and
            ' name rather than Id. Workers that share all three values collapse into one row
            ' carrying the lowest Id.
            sql.AppendLine(String.Format(" empresa.Id AS cadena, MIN(trabajador.{0}) AS TrabajadorId, trabajador.{1} AS EmpresaPadre, trabajador.{2} as CoreId,", SKT.eId, SKT.eEmpresaPadre, SKT.eClave))
            sql.AppendLine(String.Format(" trabajador.{0} as hotel, Sum(transaccion.VentaSinIva) AS Total", SKT.eNombreComercial))
            sql.AppendLine(String.Format(" FROM {0} AS trabajador", TrabajadorTableName))
            sql.AppendLine(String.Format(" INNER JOIN {0} as empresa ON (trabajador.{1} = empresa.{1})", EmpresaGroupTableName, SKT.eClave))
            ' Transactions link to a worker through their hotel column matching the worker's Id. A
            ' worker with no transactions in range gets no row in this half.
            sql.AppendLine(String.Format(" INNER JOIN {0} as transaccion ON (transaccion.{1} = trabajador.Id)", TransaccionesTableName, SKT.eHotelId))
            sql.AppendLine(String.Format(" WHERE trabajador.CLS_deleted = 0{0}{1}", sb.ToString, dateFilter))
            sql.AppendLine(String.Format(" GROUP BY empresa.Id, trabajador.{0}, trabajador.{1}, trabajador.{2}", SKT.eEmpresaPadre, SKT.eClave, SKT.eNombreComercial))
            sql.AppendLine(" UNION ALL")
            sql.AppendLine(" SELECT")
            ' Constant zeros line the columns up with the first half. This half has no date
            ' filter, so these rows appear even for periods without sales.
            sql.AppendLine(" empresa.Id AS cadena, 0 AS TrabajadorId, 0 AS EmpresaPadre, empresa.Clave AS CoreId, empresa.NombreComercial AS hotel, 0 AS Total")
            sql.AppendLine(String.Format(" FROM {0} AS empresa", EmpresaGroupTableName))
            sql.AppendLine(String.Format(" INNER JOIN {0} AS trabajador ON (trabajador.{1} = empresa.{1})", TrabajadorTableName, SKT.eClave))
            sql.AppendLine(String.Format(" WHERE empresa.CLS_deleted = 0{0}", sb.ToString))
            sql.AppendLine(" ) AS produccion")
            sql.AppendLine(" ORDER BY produccion.cadena")

            RetObject = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode20, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Lists active workers with a positive Id, ordered by name, together with the state name. When
    ''' the Empresa table name is empty, it returns Nothing without throwing.
    ''' </summary>
    Public Function GetSimpleTreeReport() As DataTable
        Dim RetObject As DataTable = Nothing
        Try


            Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim EmpresaGroupTableName As String = DAL.GetHeaderTableName(ModBooks.eEmpresa)
            If Not String.IsNullOrEmpty(EmpresaGroupTableName) Then

                Dim sql As New System.Text.StringBuilder
                sql.AppendLine(String.Format("SELECT trabajador.{0} AS TrabajadorId,", SKT.eId))
                sql.AppendLine(String.Format(" trabajador.{0} AS {0},", SKT.eEmpresaPadre))
                sql.AppendLine(String.Format(" trabajador.{0},", SKT.eClave))
                sql.AppendLine(String.Format(" trabajador.{0},", SKT.eNombreComercial))
                sql.AppendLine(String.Format(" trabajador.{0},", SKT.eTelefonos))
                sql.AppendLine(String.Format(" trabajador.{0},", SKT.eRFC))
                sql.AppendLine(String.Format(" trabajador.{0},", SKT.eNombreSecundario))
                sql.AppendLine(String.Format(" State.{0}", State.NameField))

                ' The worker, state and tree table names come from Functions.GetHeaderTableName.
                ' Only the Empresa name goes through the CLS_MAESTRA instance and is checked for
                ' being empty.
                sql.AppendLine(String.Format(" FROM {0} as trabajador", Functions.GetHeaderTableName(ModBooks.eTrabajador)))

                ' The joins are LEFT JOINs, so no worker is dropped for lacking a match. A key
                ' that matches several rows in a joined table does repeat the worker.
                sql.AppendLine(String.Format(" LEFT JOIN {0} as traktree ON (trabajador.{1} = traktree.{2})",
                                             EmpresaGroupTableName, SKT.eExecutiveID, SKT.eEmpresaID))
                sql.AppendLine(String.Format(" LEFT JOIN {0} as State ON (trabajador.{1} = State.{2})",
                                             Functions.GetHeaderTableName(ModBooks.eState), SKT.eCoreBusinessId, SKT.eId))

                sql.AppendLine(String.Format(" LEFT JOIN {0} as traktrabajador ON (trabajador.{1} = traktrabajador.{2})",
                                             Functions.GetHeaderTableName(ModBooks.eTrabajadorTree), SKT.eIdEstado, SKT.eId))

                sql.AppendLine(String.Format(" WHERE trabajador.{0} > 0 AND trabajador.{1} = 1 ORDER BY trabajador.{2}", SKT.eId, SKT.eIsActive, SKT.eNombreComercial))

                RetObject = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)

            End If
        Catch ex As Exception
            Dim msg As String = String.Format(SKT.MsgCustomCode21, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function

    ''' <summary>
    ''' Passes four guards in order before running the query: StatCode1 must be non-empty, the
    ''' configuration Id must be positive, the configured worker and Empresa table names must be
    ''' non-empty, and StatCode1 must resolve to a positive estIndex. Each failure throws its own
    ''' message, which the Catch then rewraps.
    ''' </summary>
    Public Function GetStatisticReport(ByVal CloseDate As Date, ByVal HotelId As Integer, ByVal StatCode1 As String, ByVal StatCode2 As String) As DataTable
        Dim RetObject As DataTable = Nothing
        Try

            If Not String.IsNullOrEmpty(StatCode1) Then
                ' The worker, Empresa and estadistica books are taken from configuration ids
                ' rather than from ModBooks constants.
                Dim localconfig As CLS_GeneralConfigInfo = CLS_GeneralConfigDAL.GetEntityObject
                If localconfig.Id > 0 Then

                    Dim DAL As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
                    Dim TrabajadorTableName As String = DAL.GetHeaderTableName(localconfig.TabConfBookId)
                    Dim EmpresaTableName As String = DAL.GetHeaderTableName(localconfig.FR240010BookId)
                    Dim TabEstTableName As String = DAL.GetHeaderTableName(localconfig.Tab_EstBookId)
                    Dim HistorialTableName As String = DAL.GetHeaderTableName(ModBooks.eHistorial)
                    Dim IndicadoresTableName As String = DAL.GetHeaderTableName(ModBooks.eTrabajador)
                    Dim TransacionesTableName As String = DAL.GetHeaderTableName(ModBooks.eVentasTransaccion)

                    If Not String.IsNullOrEmpty(TrabajadorTableName) AndAlso
                       Not String.IsNullOrEmpty(EmpresaTableName) Then

                        ' Starting at 0 means that an empty StatCode2 leaves the second statistic
                        ' absent, because 0 fails the positive test below.
                        Dim _idstat2 As Object = 0
                        ' Validate is an stat column
                        Dim _sql As String = String.Format("SELECT estIndex FROM {0} WHERE " & SKT.eClave & "='{1}' AND " & SKT.eHotelId & "={2}", TrabajadorTableName, sqlEscape(StatCode1), HotelId)
                        Dim _idstat1 As Object = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(_sql, ConnectionString)
                        ' Validate is an stat column
                        If Not String.IsNullOrEmpty(StatCode2) Then
                            _sql = String.Format("SELECT estIndex FROM {0} WHERE " & SKT.eClave & "='{1}' AND " & SKT.eHotelId & "={2}", TrabajadorTableName, sqlEscape(StatCode2), HotelId)
                            _idstat2 = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(_sql, ConnectionString)
                        End If

                        If _idstat1 IsNot Nothing AndAlso
                           IsNumeric(_idstat1) AndAlso
                           CInt(_idstat1) > 0 Then

                            ' The index becomes a column name. For example, an estIndex of 3 gives
                            ' "estadistica3", and _stataccess then becomes "<Empresa
                            ' table>.estadistica3".
                            Dim _statId1 As String = String.Format("estadistica{0}", _idstat1)
                            Dim _statId2 As String = String.Empty
                            If _idstat2 IsNot Nothing AndAlso
                               IsNumeric(_idstat2) AndAlso
                               CInt(_idstat2) > 0 Then
                                _statId2 = String.Format("estadistica{0}", _idstat2)
                            End If

                            Dim _stataccess As String = String.Format("{0}.{1}", EmpresaTableName, _statId1)

                            Dim _GroupBy As String = String.Empty

                            Dim sbGroupBy As New System.Text.StringBuilder(String.Format(" {0},", _stataccess))
                            Dim sbColumnLabel As New System.Text.StringBuilder(String.Format("{0}.{1}", EmpresaTableName, _statId1))

                            If Not String.IsNullOrEmpty(_statId2) Then
                                _GroupBy = String.Format("{0}.{1}", EmpresaTableName, _statId2)

                                sbGroupBy.Append(String.Format(" {0},", _GroupBy))
                                sbColumnLabel.Append(String.Format(" + ' ' + {0}.{1}", EmpresaTableName, _statId2))
                            End If

                            Dim sql As New System.Text.StringBuilder

                            ' Each row carries 1/0 period flags relative to CloseDate. A row dated
                            ' on CloseDate gets DIA 1, MES 1, ANIO 1, ACUMULADO 1 and ANTERIOR 0.
                            ' An earlier row in the same month gets DIA 0, MES 1, ANIO 1,
                            ' ACUMULADO 1 and ANTERIOR 1.
                            sql.AppendLine(String.Format("SELECT {0}.Clave AS IDCORE, {1}.Valor AS VALOR,", TabEstTableName, HistorialTableName))
                            sql.AppendLine(String.Format(" {0}.VentaSinIva AS VENTA,", TransacionesTableName))
                            sql.AppendLine(String.Format(" CASE WHEN {0}.Fecha = '{1}' THEN 1 ELSE 0 END AS DIA,", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" CASE WHEN MONTH({0}.Fecha) = MONTH('{1}') AND YEAR({0}.Fecha) = YEAR('{1}') THEN 1 ELSE 0 END AS MES,", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" CASE WHEN YEAR({0}.Fecha) = YEAR('{1}') THEN 1 ELSE 0 END AS ANIO,", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" CASE WHEN {0}.Fecha <= '{1}' THEN 1 ELSE 0 END AS ACUMULADO,", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" CASE WHEN {0}.Fecha < '{1}' THEN 1 ELSE 0 END AS ANTERIOR,", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" {0}.Clave AS HOTELCORE,", EmpresaTableName))
                            sql.AppendLine(String.Format(" {0}.NombreComercial AS HOTEL,", EmpresaTableName))
                            sql.AppendLine(String.Format(" {0}.NumHab AS NUM_HABS,", EmpresaTableName))
                            sql.AppendLine(String.Format(" {0}.IdCadenaHotelera AS CADENA,", EmpresaTableName))
                            sql.AppendLine(String.Format(" {0}.Id AS IDHOTEL,", EmpresaTableName))
                            sql.AppendLine(String.Format(" {0}.Fecha AS FECHA FROM {0}", EmpresaTableName))
                            sql.AppendLine(String.Format(" INNER JOIN {0}", TabEstTableName))
                            ' The statistics table is joined where its Clave equals the chosen
                            ' statistic column and its hotel equals HotelId. Rows whose statistic
                            ' value has no entry are therefore dropped.
                            sql.AppendLine(String.Format(" ON {0}.Clave = {1} AND {0}.IdHotel = {2}", TabEstTableName, _stataccess, HotelId))
                            sql.AppendLine(String.Format(" INNER JOIN {0}", HistorialTableName))
                            sql.AppendLine(String.Format(" ON {1}.IdHotel = {0}.Id", EmpresaTableName, HistorialTableName))
                            ' Tables are referenced by their full names, not by aliases. Each
                            ' resolved name must be distinct, or the qualified column references
                            ' become ambiguous.
                            sql.AppendLine(String.Format(" LEFT JOIN {0} ON {0}.Id =", IndicadoresTableName))
                            sql.AppendLine(String.Format(" {0}.IdHotel", TabEstTableName))
                            sql.AppendLine(String.Format(" INNER JOIN {0}", TransacionesTableName))
                            sql.AppendLine(String.Format(" ON {0}.IdHotel =", TransacionesTableName))
                            sql.AppendLine(String.Format(" {0}.Id", IndicadoresTableName))
                            ' "1 = 1" lets every following condition start with AND.
                            sql.AppendLine(" WHERE 1 = 1")
                            ' Rows are limited to dates up to CloseDate for the one hotel. Because
                            ' of this limit, the ACUMULADO flag is 1 on every returned row.
                            sql.AppendLine(String.Format(" AND {0}.Fecha <= '{1}'", EmpresaTableName, Format(CloseDate, "yyyy-MM-dd")))
                            sql.AppendLine(String.Format(" AND {0}.Id = {1}", EmpresaTableName, HotelId))
                            ' The ordering groups rows by statistic key, then by transaction Id,
                            ' then by history Id, so rows for the same key come out together.
                            sql.AppendLine(String.Format(" ORDER BY {0}.Clave, {1}.Id, {2}.Id", TabEstTableName, TransacionesTableName, HistorialTableName))

                            RetObject = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sql.ToString, ConnectionString)
                        Else
                            ' Raised when the first statistic code has no positive index. A
                            ' missing second code never raises an error; it only omits the second
                            ' statistic.
                            Throw New Exception("Error! No identificador de estadistica válido")
                        End If
                    Else
                        Throw New Exception("Error! No se encontraron las tablas de estadisticas")
                    End If
                Else
                    Throw New Exception("Error! No identificador de alojamientos válido")
                End If
            Else
                Throw New Exception("Error! No hay codigo ID estadistica 1 asignado.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error al obtener el reporte de estadisticas. Detalle:{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return RetObject
    End Function


#End Region

#End Region

End Class
End Namespace
