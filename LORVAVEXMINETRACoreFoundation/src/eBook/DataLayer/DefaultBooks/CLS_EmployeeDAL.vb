' Reads and writes employee records kept in the book named by BookName, whose physical header
' table is looked up at run time through CLS_MAESTRA.GetHeaderTableName instead of being
' hard-coded. The three lookup methods each build a SELECT on that table, run it through SqlHelper
' with the shared ConnectionString, and pass the first returned row to GetEmployee(DataRow), which
' is the single place where columns become CLS_EmployeeInfo properties. Insert and Update go the
' other way, turning the same properties into a list of column, value and type triples handed to
' InsertinBook or UpdateinBook. ConnectionString must be set, by the constructor or by the caller,
' before any method is called.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Windows.Forms


Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>
    ''' Holds no state besides ConnectionString, so one instance can serve repeated calls as long as
    ''' that string stays valid.
    ''' </summary>
    Public Class CLS_EmployeeDAL
        ''' <summary>
        ''' Logical book name used both to resolve the table name and as the target of InsertinBook
        ''' and UpdateinBook, so changing it redirects every read and write at once.
        ''' </summary>
        Public Const BookName As String = "eEmployee"
        ''' <summary>
        ''' Connection used for both the table-name lookup and the data queries; it stays Nothing if
        ''' the constructor finds no usable configuration.
        ''' </summary>
        Public Property ConnectionString As String

        Public Sub New()
            ' Copies the connection only when the global configuration exists and holds a
            ' non-empty string; otherwise the caller has to assign ConnectionString before using
            ' the class.
            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End Sub

        ''' <summary>
        ''' Looks up one employee by its NUM_DOC key and returns Nothing when no row matches.
        ''' </summary>
        Public Function GetEmployee(Id As Long) As CLS_EmployeeInfo
            Dim Employee As CLS_EmployeeInfo = Nothing
            Try
                Dim cData As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                ' An empty table name means the book is not installed; in that case no query runs
                ' and the method returns Nothing after the message box.
                Dim TableName As String = cData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' Id is a Long, so it is formatted as a bare number without quotes; for
                    ' example, Id 42 gives "SELECT * FROM <table> WHERE NUM_DOC = 42".
                    Dim SQL_DT As String = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1}", TableName, Id)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL_DT, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Only the first row is used if the query returns more than one.
                        Employee = GetEmployee(dt.Rows(0))
                    End If
                Else
                    MessageBox.Show(String.Format("El Libro '{0}', No se encuentra Instalado.", BookName))
                End If
            Catch ex As Exception
                ' Only ex.Message is carried into the new exception, so callers get a plain
                ' Exception whose text nests the inner message after this prefix.
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de Obtener la Información del Trabajador. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return Employee
        End Function
        ''' <summary>
        ''' Looks up one employee by the NUMERO_RFC column and returns Nothing when nothing matches
        ''' or the book is not installed.
        ''' </summary>
        Public Function GetEmployee(RFC As String) As CLS_EmployeeInfo
            Dim Employee As CLS_EmployeeInfo = Nothing
            Try
                Dim cData As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = cData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' Single quotes in the value are doubled before it is placed inside the quoted
                    ' literal, so RFC "AB'C" becomes 'AB''C' in the WHERE clause.
                    Dim SQL_DT As String = String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", TableName, "NUMERO_RFC", Replace(RFC, "'", "''"))
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL_DT, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        Employee = GetEmployee(dt.Rows(0))
                    End If
                Else
                    MessageBox.Show(String.Format("El Libro '{0}', No se encuentra Instalado.", BookName))
                End If
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de Obtener la Información del Trabajador. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return Employee
        End Function
        ''' <summary>
        ''' Same flow as the RFC lookup, but it matches the NUMERO_TRABAJADOR column against the
        ''' given text.
        ''' </summary>
        Public Function GetEmployeeByNumEmpleado(NumEmpleado As String) As CLS_EmployeeInfo
            Dim Employee As CLS_EmployeeInfo = Nothing
            Try
                Dim cData As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
                Dim TableName As String = cData.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(TableName) Then
                    ' The employee number is compared as quoted text, so "007" and "7" are
                    ' different keys here.
                    Dim SQL_DT As String = String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", TableName, "NUMERO_TRABAJADOR", Replace(NumEmpleado, "'", "''"))
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL_DT, Me.ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' When several rows share the number, the first row returned by the query
                        ' wins.
                        Employee = GetEmployee(dt.Rows(0))
                    End If
                Else
                    MessageBox.Show(String.Format("El Libro '{0}', No se encuentra Instalado.", BookName))
                End If
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de Obtener la Información del Trabajador. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return Employee
        End Function
        ''' <summary>
        ''' Maps one row of the employee table to a new CLS_EmployeeInfo. The row must contain every
        ''' column read below, or the indexer throws.
        ''' </summary>
        Public Function GetEmployee(Row As DataRow) As CLS_EmployeeInfo
            Dim Employee As CLS_EmployeeInfo = Nothing
            Try
                ' A Nothing row is thrown inside the Try and caught by the method's own Catch.
                ' Through GetEmployee(Id) the message therefore carries the prefix twice, once
                ' from each Catch.
                If Row IsNot Nothing Then
                    Employee = New CLS_EmployeeInfo
                    With Employee
                        ' NUM_DOC (the Id) is assigned with no DBNull check, so a row without it fails the
                        ' conversion instead of getting a default.
                        .Id = Row("NUM_DOC")
                        ' Columns handled with IsDBNull and an Else get an empty string or 0D when
                        ' null, so those properties are never left unset by this method.
                        If Not IsDBNull(Row("NUMERO_RFC")) Then .RFC = Row("NUMERO_RFC") Else .RFC = String.Empty
                        ' ToString on DBNull yields an empty string, so this column and the other
                        ' ToString.Trim ones also become "" when null. Unlike the IsDBNull
                        ' columns, they are trimmed.
                        .RazonSocial = Row("RAZON_SOCIAL").ToString.Trim
                        If Not IsDBNull(Row("NOMBRE")) Then .Nombre = Row("NOMBRE") Else .Nombre = String.Empty
                        .RFCEmpresa = Row("NUMERO_RFC_EMPRESA").ToString.Trim
                        .RegistroPatronal = Row("REGISTRO_PATRONAL").ToString.Trim
                        If Not IsDBNull(Row("NUMERO_CURP")) Then .Curp = Row("NUMERO_CURP") Else .Curp = String.Empty
                        If Not IsDBNull(Row("NUMERO_TRABAJADOR")) Then .NumEmpleado = Row("NUMERO_TRABAJADOR") Else .NumEmpleado = String.Empty
                        If Not IsDBNull(Row("NUMERO_SEG_SOCIAL")) Then .NumSeguridadSocial = Row("NUMERO_SEG_SOCIAL") Else .NumSeguridadSocial = String.Empty

                        If Not IsDBNull(Row("DEPARTAMENTO")) Then .Departamento = Row("DEPARTAMENTO") Else .Departamento = String.Empty
                        If Not IsDBNull(Row("PUESTO")) Then .Puesto = Row("PUESTO") Else .Puesto = String.Empty
                        If Not IsDBNull(Row("RIESGO_PUESTO")) Then .RiesgoPuesto = Row("RIESGO_PUESTO") Else .RiesgoPuesto = String.Empty
                        If Not IsDBNull(Row("TIPO_REGIMEN")) Then .TipoRegimen = Row("TIPO_REGIMEN") Else .TipoRegimen = String.Empty
                        If Not IsDBNull(Row("TIPO_CONTRATO")) Then .TipoContrato = Row("TIPO_CONTRATO") Else .TipoContrato = String.Empty
                        If Not IsDBNull(Row("TIPO_JORNADA")) Then .TipoJornada = Row("TIPO_JORNADA") Else .TipoJornada = String.Empty
                        If Not IsDBNull(Row("SINDICALIZADO")) Then .Sindicalizado = Row("SINDICALIZADO") Else .Sindicalizado = String.Empty
                        If Not IsDBNull(Row("ANTIGUEDAD")) Then .Antiguedad = Row("ANTIGUEDAD") Else .Antiguedad = String.Empty
                        ' With no Else branch, a null start date leaves FechaInicioRelLaboral at
                        ' whatever value a new CLS_EmployeeInfo starts with.
                        If Not IsDBNull(Row("FECHA_INICIO_REL_LAB")) Then .FechaInicioRelLaboral = Row("FECHA_INICIO_REL_LAB")
                        ' Both salary columns fall back to 0D when null, matching the Numero field
                        ' type used when writing them.
                        If Not IsDBNull(Row("SALARIO_BASE_COT_APOR")) Then .SalarioBaseCotApor = Row("SALARIO_BASE_COT_APOR") Else .SalarioBaseCotApor = 0D
                        If Not IsDBNull(Row("SALARIO_DIARIO_INTEGRADO")) Then .SalarioDiarioIntegrado = Row("SALARIO_DIARIO_INTEGRADO") Else .SalarioDiarioIntegrado = 0D
                        If Not IsDBNull(Row("PERIODICIDAD_PAGO")) Then .PeriodicidadPago = Row("PERIODICIDAD_PAGO") Else .PeriodicidadPago = String.Empty
                        ' Read through ToString.Trim like RAZON_SOCIAL, so surrounding spaces
                        ' stored in METODO_PAGO never reach the object.
                        .MetodoDePago = Row("METODO_PAGO").ToString.Trim
                        If Not IsDBNull(Row("BANCO")) Then .Banco = Row("BANCO") Else .Banco = String.Empty
                        If Not IsDBNull(Row("CUENTA_BANCARIA")) Then .CuentaBancaria = Row("CUENTA_BANCARIA") Else .CuentaBancaria = String.Empty
                        If Not IsDBNull(Row("CLAVE_ENT_FED")) Then .ClaveEntFed = Row("CLAVE_ENT_FED") Else .ClaveEntFed = String.Empty
                        If Not IsDBNull(Row("AGRUPADOR_SAT")) Then .AgrupadorSAT = Row("AGRUPADOR_SAT") Else .AgrupadorSAT = String.Empty
                        ' ESTATUS_EMPLEADO is written as 1 or 0 by Insert and Update; when it is
                        ' null the property keeps its default because there is no Else.
                        If Not IsDBNull(Row("ESTATUS_EMPLEADO")) Then .EstatusMigracionEspirit = Row("ESTATUS_EMPLEADO")
                        If Not IsDBNull(Row("CLAVE_EMPRESA")) Then .CLAVE_EMPRESA = Row("CLAVE_EMPRESA") Else .CLAVE_EMPRESA = String.Empty
                        If Not IsDBNull(Row("CLAVE_SUCURSAL")) Then .CLAVE_SUCURSAL = Row("CLAVE_SUCURSAL") Else .CLAVE_SUCURSAL = String.Empty
                        If Not IsDBNull(Row("CLAVE_DEPARTAMENTO")) Then .CLAVE_DEPARTAMENTO = Row("CLAVE_DEPARTAMENTO") Else .CLAVE_DEPARTAMENTO = String.Empty
                        If Not IsDBNull(Row("CLAVE_PUESTO")) Then .CLAVE_PUESTO = Row("CLAVE_PUESTO") Else .CLAVE_PUESTO = String.Empty
                        If Not IsDBNull(Row("CLAVE_CENTROC")) Then .CLAVE_CENTROC = Row("CLAVE_CENTROC") Else .CLAVE_CENTROC = String.Empty
                    End With
                Else
                    Throw New Exception("La fila de Datos no puede estar vacío.")
                End If
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de Obtener la Información del Trabajador. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return Employee
        End Function

        ''' <summary>
        ''' Writes a new employee row and returns the integer produced by InsertinBook. A Nothing
        ''' argument raises the wrapped "invalid information" exception.
        ''' </summary>
        Public Function Insert(Employee As CLS_EmployeeInfo) As Integer
            Dim id As Integer
            Try
                If Employee IsNot Nothing Then
                    ' Column names here must stay in step with the reads in GetEmployee(DataRow)
                    ' and the list in Update. A column added to only one of them will not
                    ' round-trip.
                    Dim ListFields As New List(Of CLS_FieldValues)
                    With Employee
                        ' NUM_DOC is not part of the list, so Insert never supplies the key
                        ' column.
                        ListFields.Add(New CLS_FieldValues("NUMERO_RFC", .RFC, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("RAZON_SOCIAL", .RazonSocial, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NOMBRE", .Nombre, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_RFC_EMPRESA", .RFCEmpresa, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("REGISTRO_PATRONAL", .RegistroPatronal, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_CURP", .Curp, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_TRABAJADOR", .NumEmpleado, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_SEG_SOCIAL", .NumSeguridadSocial, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("DEPARTAMENTO", .Departamento, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("PUESTO", .Puesto, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("RIESGO_PUESTO", .RiesgoPuesto, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_REGIMEN", .TipoRegimen, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_CONTRATO", .TipoContrato, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_JORNADA", .TipoJornada, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("SINDICALIZADO", .Sindicalizado, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("ANTIGUEDAD", .Antiguedad, ModEnums.FieldType.Texto))
                        ' Each entry pairs the column with a ModEnums.FieldType. Fecha and Numero
                        ' are used only for the date and the two salaries, and every other column
                        ' is sent as Texto.
                        ListFields.Add(New CLS_FieldValues("FECHA_INICIO_REL_LAB", .FechaInicioRelLaboral, ModEnums.FieldType.Fecha))
                        ListFields.Add(New CLS_FieldValues("SALARIO_BASE_COT_APOR", .SalarioBaseCotApor, ModEnums.FieldType.Numero))
                        ListFields.Add(New CLS_FieldValues("SALARIO_DIARIO_INTEGRADO", .SalarioDiarioIntegrado, ModEnums.FieldType.Numero))
                        ListFields.Add(New CLS_FieldValues("PERIODICIDAD_PAGO", .PeriodicidadPago, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("METODO_PAGO", .MetodoDePago, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("BANCO", .Banco, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CUENTA_BANCARIA", .CuentaBancaria, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_ENT_FED", .ClaveEntFed, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("AGRUPADOR_SAT", .AgrupadorSAT, ModEnums.FieldType.Texto))
                        ' The Boolean is mapped to 1 or 0 and tagged SiNo; True goes to the
                        ' database as 1.
                        ListFields.Add(New CLS_FieldValues("ESTATUS_EMPLEADO", IIf(.EstatusMigracionEspirit, 1, 0), ModEnums.FieldType.SiNo))
                        ListFields.Add(New CLS_FieldValues("CLAVE_EMPRESA", .CLAVE_EMPRESA, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_SUCURSAL", .CLAVE_SUCURSAL, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_DEPARTAMENTO", .CLAVE_DEPARTAMENTO, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_PUESTO", .CLAVE_PUESTO, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_CENTROC", .CLAVE_CENTROC, ModEnums.FieldType.Texto))
                    End With
                    ' The book name, not the resolved table name, is passed along, so the
                    ' book-to-table lookup is left to InsertinBook.
                    id = InsertinBook(BookName, ListFields, Nothing, ConnectionString)
                Else
                    Throw New Exception("La Información proporcionada es inválida.")
                End If
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de insertar un nuevo Autor. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return id
        End Function
        ''' <summary>
        ''' Rewrites every listed column of an existing row and returns the integer produced by
        ''' UpdateinBook.
        ''' </summary>
        Public Function Update(Employee As CLS_EmployeeInfo) As Integer
            Dim id As Integer
            Try
                If Employee IsNot Nothing Then
                    ' Employee_Old refers to the same object as Employee, so the row that gets
                    ' updated is the one whose key equals the Id on the object passed in.
                    Dim Employee_Old As CLS_EmployeeInfo = Employee
                    Dim ListFields As New List(Of CLS_FieldValues)
                    With Employee
                        ' The column list is identical to Insert's, so any property left blank on
                        ' the object overwrites the stored value rather than being skipped.
                        ListFields.Add(New CLS_FieldValues("NUMERO_RFC", .RFC, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("RAZON_SOCIAL", .RazonSocial, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NOMBRE", .Nombre, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_RFC_EMPRESA", .RFCEmpresa, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("REGISTRO_PATRONAL", .RegistroPatronal, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_CURP", .Curp, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_TRABAJADOR", .NumEmpleado, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("NUMERO_SEG_SOCIAL", .NumSeguridadSocial, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("DEPARTAMENTO", .Departamento, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("PUESTO", .Puesto, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("RIESGO_PUESTO", .RiesgoPuesto, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_REGIMEN", .TipoRegimen, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_CONTRATO", .TipoContrato, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("TIPO_JORNADA", .TipoJornada, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("SINDICALIZADO", .Sindicalizado, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("ANTIGUEDAD", .Antiguedad, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("FECHA_INICIO_REL_LAB", .FechaInicioRelLaboral, ModEnums.FieldType.Fecha))
                        ListFields.Add(New CLS_FieldValues("SALARIO_BASE_COT_APOR", .SalarioBaseCotApor, ModEnums.FieldType.Numero))
                        ListFields.Add(New CLS_FieldValues("SALARIO_DIARIO_INTEGRADO", .SalarioDiarioIntegrado, ModEnums.FieldType.Numero))
                        ListFields.Add(New CLS_FieldValues("PERIODICIDAD_PAGO", .PeriodicidadPago, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("METODO_PAGO", .MetodoDePago, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("BANCO", .Banco, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CUENTA_BANCARIA", .CuentaBancaria, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_ENT_FED", .ClaveEntFed, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("AGRUPADOR_SAT", .AgrupadorSAT, ModEnums.FieldType.Texto))
                        ' Converted the same way as in Insert so that GetEmployee reads back the
                        ' same flag.
                        ListFields.Add(New CLS_FieldValues("ESTATUS_EMPLEADO", IIf(.EstatusMigracionEspirit, 1, 0), ModEnums.FieldType.SiNo))
                        ListFields.Add(New CLS_FieldValues("CLAVE_EMPRESA", .CLAVE_EMPRESA, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_SUCURSAL", .CLAVE_SUCURSAL, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_DEPARTAMENTO", .CLAVE_DEPARTAMENTO, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_PUESTO", .CLAVE_PUESTO, ModEnums.FieldType.Texto))
                        ListFields.Add(New CLS_FieldValues("CLAVE_CENTROC", .CLAVE_CENTROC, ModEnums.FieldType.Texto))
                    End With
                    ' Employee_Old.Id is passed as the record key, so an Id taken from GetEmployee
                    ' targets the row that was read.
                    id = UpdateinBook(BookName, ListFields, Nothing, Employee_Old.Id, ConnectionString)
                Else
                    Throw New Exception("La Información proporcionada es inválida.")
                End If
            Catch ex As Exception
                Dim msgError As String = String.Format("Ocurrio un problema al tratar de Actualizar al Autor. Error: {0}", ex.Message)
                Console.WriteLine(msgError)
                Throw New Exception(msgError)
            End Try
            Return id
        End Function
        ''' <summary>
        ''' Reports whether any row of the employee table has the given NUMERO_RFC. Unlike the other
        ''' methods it has no Try, so database errors reach the caller unwrapped.
        ''' </summary>
        Public Function EmployeeExists(RFC As String) As Boolean
            Dim ret As Object
            Dim cData As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            Dim TableName As String = cData.GetHeaderTableName(BookName)
            ' The CASE collapses the count to 0 or 1, so two employees with the same RFC still
            ' yield 1. Quotes are doubled as in the RFC lookup.
            Dim SQL_CMD As String = String.Format("SELECT CASE WHEN count(*) = 0 THEN 0 ELSE 1 end as Val FROM {0} WHERE NUMERO_RFC = '{1}'", TableName, Replace(RFC, "'", "''"))
            ret = SqlHelper.ExecuteScalar(SQL_CMD, Me.ConnectionString)
            ' Nothing, DBNull or any non-numeric result counts as "not found"; only a numeric 1
            ' returns True.
            If ret IsNot Nothing AndAlso Not IsDBNull(ret) AndAlso IsNumeric(ret) AndAlso CInt(ret) = 1 Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
End Namespace
