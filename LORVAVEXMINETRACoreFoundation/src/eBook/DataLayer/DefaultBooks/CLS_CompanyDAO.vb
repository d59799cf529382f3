' Reads, inserts and updates company address and contact data in the table that GetHeaderTableName
' resolves for the BookName key. GetEntityObject runs a SELECT on that table and passes the first
' row to the private mapper, which turns columns into a CLS_CompanyInfo. Insert and Update build
' the same 18 column/value/type entries and pass them, with BookName, to InsertinBook or
' UpdateinBook. GetDocumentNumber gives the next ID_EMPRESAS value. The only shared state is the
' BookName constant, and each method writes its error to the console before throwing it.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data.SqlClient
Imports Oracle.ManagedDataAccess.Client
Imports Oracle.ManagedDataAccess.Types
Imports Oracle.ManagedDataAccess

Namespace eBOOK.DataLayer.DefaultBooks

Public Class CLS_CompanyDAO
    ''' <summary>
    ''' Key that every method passes on, either to resolve the physical table name or to name the
    ''' target book for insert and update.
    ''' </summary>
    Public Const BookName As String = "eFact_CompanyInfo"

#Region "Funciones Locales"
    ''' <summary>
    ''' Maps one row to a CLS_CompanyInfo by fixed column names; a missing column raises an error,
    ''' which is rethrown with the Spanish prefix.
    ''' </summary>
    Private Function GetEntityObjectFromDataRow(dr As DataRow) As CLS_CompanyInfo
        Dim CompanyInfo As CLS_CompanyInfo
        Dim PersonInfo As CLS_CompanyInfo

        Try
            ' A null row gives Nothing rather than an empty object, so callers must check for
            ' Nothing.
            If dr Is Nothing Then
                Return Nothing
            End If
            PersonInfo = New CLS_CompanyInfo
            With PersonInfo
                ' DBNull.ToString returns an empty string, so null text columns become "" and
                ' never Nothing.
                .Calle = dr("CALLE").ToString().Trim
                .CodigoPostal = dr("CODIGO_POSTAL").ToString().Trim
                .Colonia = dr("COLONIA").ToString().Trim
                .Correo = dr("CORREO_ELECTRONICO").ToString().Trim
                .Estado = dr("ESTADO").ToString().Trim
                .Fax = dr("FAX").ToString().Trim

                ' Id is set only when ID_EMPRESAS is not null; otherwise it keeps whatever default
                ' CLS_CompanyInfo gives it.
                If Not IsDBNull(dr("ID_EMPRESAS")) Then
                    .Id = dr("ID_EMPRESAS")
                End If

                .Localidad = dr("LOCALIDAD").ToString().Trim
                .Municipio = dr("MUNICIPIO").ToString().Trim
                .NoExterior = dr("NO_EXTERIOR").ToString().Trim
                .NoInterior = dr("NO_INTERIOR").ToString().Trim
                .NombreComercial = dr("NOMBRE_COMERCIAL").ToString().Trim
                .Pais = dr("PAIS").ToString().Trim

                .RazonSocial = dr("RAZON_SOCIAL").ToString().Trim
                .Referencia = dr("REFERENCIA").ToString().Trim
                .RFC = dr("RFC_").ToString().Trim
                .Telefono1 = dr("TELEFONO1").ToString().Trim
                .Telefono2 = dr("TELEFONO2").ToString().Trim
                .Web = dr("WEB").ToString().Trim

            End With

            CompanyInfo = PersonInfo
        Catch ex As Exception
            ' The new exception carries only the message text of the original, with a prefix
            ' added.
            Dim msg As String = String.Format("Error Obteniendo el Objeto de Información de la Persona: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return CompanyInfo
    End Function

#End Region

    ''' <summary>
    ''' Returns Nothing when the table name is empty or the table has no rows, so both cases look
    ''' the same to the caller.
    ''' </summary>
    Public Function GetEntityObject() As CLS_CompanyInfo
        Dim result As CLS_CompanyInfo = Nothing
        Dim dt As DataTable

        Try

            Dim TableName = GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(TableName) Then
                Dim strSQL As String
                ' The name is placed straight into the SQL text, so it must be a valid table
                ' identifier.
                strSQL = String.Format("SELECT * FROM {0} ", TableName)
                dt = SqlHelper.ExecuteDatatable(strSQL, CONFIG.SystemConnectionString)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    ' Only the first row is used; the query has no ORDER BY, so with several rows
                    ' the one chosen depends on the database.
                    result = GetEntityObjectFromDataRow(dt.Rows(0))
                Else
                    Return Nothing
                End If
            End If

        Catch ex As Exception
            Dim strerr As String = "Error al Obtener Informacion de migración: " & ex.Message
            Console.WriteLine(strerr)
            Throw New Exception(strerr)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns whatever InsertinBook returns. ID_EMPRESAS is not among the fields, so the key is
    ''' not taken from CompanyInfo.Id.
    ''' </summary>
    Public Function Insert(CompanyInfo As CLS_CompanyInfo) As Integer
        Dim result As Integer
        Try
            ' This throw is caught below and wrapped, so the caller sees "Error Insertando Objeto
            ' de Información de Persona: Error, Objeto de Información de Persona No Puede Ser
            ' Nulo".
            If CompanyInfo Is Nothing Then
                Throw New Exception("Error, Objeto de Información de Persona No Puede Ser Nulo")
            End If
            Dim DataFields As New List(Of CLS_FieldValues)
            With CompanyInfo

                DataFields.Add(New CLS_FieldValues("CALLE", .Calle, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("COLONIA", .Colonia, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("FAX", .Fax, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("LOCALIDAD", .Localidad, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("MUNICIPIO", .Municipio, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NO_EXTERIOR", .NoExterior, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NO_INTERIOR", .NoInterior, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NOMBRE_COMERCIAL", .NombreComercial, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("RAZON_SOCIAL", .RazonSocial, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("REFERENCIA", .Referencia, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("RFC_", .RFC, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("TELEFONO1", .Telefono1, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("TELEFONO2", .Telefono2, ModEnums.FieldType.Texto))
                ' CODIGO_POSTAL is the only field marked Numero; all the other fields are sent as
                ' Texto.
                DataFields.Add(New CLS_FieldValues("CODIGO_POSTAL", .CodigoPostal, ModEnums.FieldType.Numero))
                DataFields.Add(New CLS_FieldValues("ESTADO", .Estado, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("CORREO_ELECTRONICO", .Correo, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("PAIS", .Pais, ModEnums.FieldType.Texto))

                DataFields.Add(New CLS_FieldValues("WEB", .Web, ModEnums.FieldType.Texto))

            End With

            ' The third argument is passed as Nothing, and the call's result becomes this method's
            ' result.
            result = InsertinBook(BookName, DataFields, Nothing)

        Catch ex As Exception
            Dim msg As String = "Error Insertando Objeto de Información de Persona: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Sends the same field list as Insert, using the object's Id to identify the row; a change to
    ''' the columns must be made in both lists.
    ''' </summary>
    Public Function Update(CompanyInfo As CLS_CompanyInfo) As Integer
        Dim result As Integer

        Try
            If CompanyInfo Is Nothing Then
                Throw New Exception("Error, Objeto de Información de Persona No Puede Ser Nulo")
            End If
            Dim DataFields As New List(Of CLS_FieldValues)
            With CompanyInfo

                DataFields.Add(New CLS_FieldValues("CALLE", .Calle, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("COLONIA", .Colonia, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("FAX", .Fax, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("LOCALIDAD", .Localidad, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("MUNICIPIO", .Municipio, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NO_EXTERIOR", .NoExterior, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NO_INTERIOR", .NoInterior, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("NOMBRE_COMERCIAL", .NombreComercial, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("RAZON_SOCIAL", .RazonSocial, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("REFERENCIA", .Referencia, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("RFC_", .RFC, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("TELEFONO1", .Telefono1, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("TELEFONO2", .Telefono2, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("CODIGO_POSTAL", .CodigoPostal, ModEnums.FieldType.Numero))
                DataFields.Add(New CLS_FieldValues("ESTADO", .Estado, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("CORREO_ELECTRONICO", .Correo, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("PAIS", .Pais, ModEnums.FieldType.Texto))
                DataFields.Add(New CLS_FieldValues("WEB", .Web, ModEnums.FieldType.Texto))


                ' Returning from inside With leaves the method right away, so the result comes
                ' straight from UpdateinBook.
                Return UpdateinBook(BookName, DataFields, Nothing, .Id)
            End With

        Catch ex As Exception
            Dim msg As String = "Error Actualizando Objeto de Información de Persona: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

        Return result
    End Function

    Public Function GetDocumentNumber() As Integer
        Dim result As Integer
        Try

            Dim TableName = GetHeaderTableName(BookName)

            If Not String.IsNullOrEmpty(TableName) Then
                Dim strSQL As String
                ' NVL turns an empty table's NULL maximum into 0, so an empty table gives 1; if
                ' the largest ID_EMPRESAS is 7, the result is 8.
                strSQL = String.Format("SELECT NVL(MAX(ID_EMPRESAS),0)+1 FROM {0} ", TableName)
                ' CInt converts the scalar the query returns into the Integer result.
                result = CInt(SqlHelper.ExecuteScalar(strSQL, CONFIG.SystemConnectionString))
            Else
                ' Unlike GetEntityObject, an empty table name is treated as an error here, not as
                ' an empty result.
                Throw New Exception(String.Format("Número de Tabla del Libro ""{0}"" No Puede Estar Vacía", BookName))
            End If

        Catch ex As Exception
            ' The exception is logged and thrown again, not wrapped, so callers get the original
            ' exception type and message.
            Console.WriteLine("Error al Obtener Número de Documento: " & ex.Message)
            Throw ex
        End Try

        Return result
    End Function

End Class
End Namespace
