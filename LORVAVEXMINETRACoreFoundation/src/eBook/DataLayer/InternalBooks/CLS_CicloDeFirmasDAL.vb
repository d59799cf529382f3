' Reads and writes signature-cycle records kept in a book, one row per cycle, whose header table
' is looked up by name when the object is built. The constructor takes the connection string from
' the global configuration and resolves that table name once. The read, delete and help methods
' then build SQL text against that table and run it through SqlHelper. Inserts and updates instead
' pass a list of field, value and type triples to the book-level InsertinBook and UpdateinBook
' routines, keyed by the book name. GetEntityObject(Row) is the one mapping from a result row to a
' CLS_CicloDeFirmasInfo, shared by the lookups by Clave and by Id.
Imports System.Data.Common
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBook.DataLayer.InternalBooks


    ''' <summary>
    ''' DAL OBJECT - TIENE UN REGISTRO POR CADA NOMBRE DE CICLO
    ''' </summary>
    Public Class CLS_CicloDeFirmasDAL

#Region "CONSTANTES"

        ''' <summary>
        ''' Logical book name, used both to resolve the physical header table and as the key for
        ''' InsertinBook and UpdateinBook.
        ''' </summary>
        Public Const BookName As String = "iCicloDeFirmas"
        ''' <summary>
        ''' Book name of the procedures catalogue that the process help methods query.
        ''' </summary>
        Public Const BookName2 As String = "ProceduresDb"
        ''' <summary>
        ''' Physical header table for BookName. It is set only by the constructor, and only when the
        ''' global configuration supplies a connection string; otherwise it stays empty and every
        ''' query that embeds it is built with an empty table name.
        ''' </summary>
        Private hTableName As String = String.Empty

#End Region

#Region "Propiedades"

        Public Property ConnectionString As String

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Connection string and table name both come from the global configuration here. If the
        ''' configuration is missing or its connection string is empty, neither is set; a caller can
        ''' still assign ConnectionString, but hTableName cannot be set afterwards.
        ''' </summary>
        Public Sub New()
            If Not PROCNASA.GLOBAL.CONFIG Is Nothing AndAlso Not String.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) Then

                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                Dim MaestraDal As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                hTableName = MaestraDal.GetHeaderTableName(BookName)

            End If
        End Sub

#End Region

#Region "METODOS DE ACCESO POR ID"

        ''' <summary>
        ''' Maps one result row to an entity; a Nothing row yields a new, unfilled entity rather
        ''' than Nothing. Every column named here must exist in the row, because the DataRow indexer
        ''' throws for an unknown column.
        ''' </summary>
        Public Function GetEntityObject(Row As DataRow) As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
            Dim Info As New EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
            If Not Row Is Nothing Then
                With Info
                    ' Nullable columns are copied only when not DBNull, so the entity keeps its
                    ' own default for them.
                    If Not IsDBNull(Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id)) Then
                        .Id = Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id)
                    End If

                    ' Text columns skip the DBNull check because DBNull.ToString() returns an
                    ' empty string, so a null Clave, Descripcion or Nombre becomes empty after
                    ' Trim.
                    .Clave = Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave).ToString().Trim()

                    If Not IsDBNull(Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.BookId)) Then
                        .BookId = Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.BookId)
                    End If

                    .Descripcion = Row(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Descripcion).ToString().Trim()
                    .Nombre = Row("NOMBRE").ToString().Trim()

                    If Not IsDBNull(Row("TIPODECICLO")) Then
                        .TipodeCiclo = Row("TIPODECICLO")
                    End If

                    If Not IsDBNull(Row("PERMITIRCANCELAR")) Then
                        .PermitirCancelar = Row("PERMITIRCANCELAR")
                    End If

                    If Not IsDBNull(Row("PERMITIRDESCARTAR")) Then
                        .PermitirDescartar = Row("PERMITIRDESCARTAR")
                    End If

                    If Not IsDBNull(Row("PROCESOTERMINALCICLO")) Then
                        .ProcesoTerminalCiclo = Row("PROCESOTERMINALCICLO")
                    End If

                    If Not IsDBNull(Row("USESCHEDULE")) Then
                        .UseSchedule = Row("USESCHEDULE")
                    End If

                    If Not IsDBNull(Row("SCHEDULEID")) Then
                        .ScheduleId = Row("SCHEDULEID")
                    End If

                    If Not IsDBNull(Row("ACTIVARFIRMALOTE")) Then
                        .ActivarFirmaLote = Row("ACTIVARFIRMALOTE")
                    End If

                    If Not IsDBNull(Row("AUTOFINALIZAPROCESO")) Then
                        .AutoFinalizaProceso = Row("AUTOFINALIZAPROCESO")
                    End If

                    If Not IsDBNull(Row("REPORTELOTES")) Then
                        .ReporteLotes = Row("REPORTELOTES")
                    End If

                    If Not IsDBNull(Row("ACTIVADEVOLUCION")) Then
                        .ActivaDevolucion = Row("ACTIVADEVOLUCION")
                    End If

                    If Not IsDBNull(Row("REPORTEDEVOLUCION")) Then
                        .ReporteDevolucion = Row("REPORTEDEVOLUCION")
                    End If

                    If Not IsDBNull(Row("CAMPOSVALIDACIONSUSTITUCION")) Then
                        .CamposValidacionSustitucion = Row("CAMPOSVALIDACIONSUSTITUCION")
                    End If

                End With
            End If
            Return Info
        End Function

        ''' <summary>
        ''' Returns every cycle row as a raw DataTable sorted by Clave, without mapping the rows to
        ''' entities.
        ''' </summary>
        Public Function GetEntityObject() As DataTable
            Dim Query As String = String.Format("SELECT * FROM {0} ORDER BY Clave ASC", hTableName)
            Return SqlHelper.ExecuteDatatable(Query, ConnectionString)
        End Function

        ''' <summary>
        ''' Looks up a cycle by its key and maps only the first matching row; returns Nothing when
        ''' no row matches.
        ''' </summary>
        Public Function GetEntityObject(ByVal Clave As String) As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
            Dim Info As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo = Nothing

            ' A Nothing key is treated as empty, and single quotes are doubled so the value stays
            ' inside the SQL literal; for example O'Neil becomes 'O''Neil'.
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE {1} = '{2}'", hTableName, EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave, If(Clave, String.Empty).Replace("'", "''"))
            Dim DT As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then Info = GetEntityObject(DT.Rows(0))
            Return Info
        End Function

        ''' <summary>
        ''' Id is an Integer, so formatting it straight into the WHERE clause yields a plain number
        ''' literal; returns Nothing when no row has that Id.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE " & EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id & " = {1}", hTableName, Id)
            Dim DT As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Dim Info As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo = Nothing
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then Info = GetEntityObject(DT.Rows(0))

            Return Info
        End Function

        ''' <summary>
        ''' Insert leaves Id out of the field list, while Update adds it. The result is whatever
        ''' InsertinBook returns, and a Nothing entity returns the Integer default of 0 because the
        ''' function ends without a Return.
        ''' </summary>
        Public Function Insert(ByVal CicloDeFirmasInfo As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo) As Integer
            If Not CicloDeFirmasInfo Is Nothing Then
                With CicloDeFirmasInfo
                    Dim Parametros As New List(Of CLS_FieldValues)
                    ' Each entry pairs a column name and the entity value with a FieldType (Clave,
                    ' Numero, Texto or SiNo) that tells the book routine what kind of value it is.
                    ' The column names must match the ones read back in GetEntityObject(Row).
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave, .Clave, FieldType.Clave))
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.BookId, .BookId, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Descripcion, .Descripcion, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues("NOMBRE", .Nombre, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues("TIPODECICLO", .TipodeCiclo, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues("PERMITIRCANCELAR", .PermitirCancelar, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("PERMITIRDESCARTAR", .PermitirDescartar, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("PROCESOTERMINALCICLO", .ProcesoTerminalCiclo, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("USESCHEDULE", .UseSchedule, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("SCHEDULEID", .ScheduleId, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("ACTIVARFIRMALOTE", .ActivarFirmaLote, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("AUTOFINALIZAPROCESO", .AutoFinalizaProceso, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("REPORTELOTES", .ReporteLotes, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("ACTIVADEVOLUCION", .ActivaDevolucion, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("REPORTEDEVOLUCION", .ReporteDevolucion, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("CAMPOSVALIDACIONSUSTITUCION", .CamposValidacionSustitucion, FieldType.Texto))

                    Return InsertinBook(BookName, Parametros, Nothing, ConnectionString)
                End With
            End If
        End Function

        ''' <summary>
        ''' Uses the same field list as Insert plus Id, and the row to change is chosen by .Id
        ''' passed separately to UpdateinBook; a Nothing entity returns 0.
        ''' </summary>
        Public Function Update(ByVal CicloDeFirmasInfo As EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo) As Integer
            If Not CicloDeFirmasInfo Is Nothing Then
                With CicloDeFirmasInfo
                    Dim Parametros As New List(Of CLS_FieldValues)
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave, .Clave, FieldType.Clave))
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.BookId, .BookId, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Descripcion, .Descripcion, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues(EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id, .Id, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("NOMBRE", .Nombre, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues("TIPODECICLO", .TipodeCiclo, FieldType.Texto))
                    Parametros.Add(New CLS_FieldValues("PERMITIRCANCELAR", .PermitirCancelar, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("PERMITIRDESCARTAR", .PermitirDescartar, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("PROCESOTERMINALCICLO", .ProcesoTerminalCiclo, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("USESCHEDULE", .UseSchedule, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("SCHEDULEID", .ScheduleId, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("ACTIVARFIRMALOTE", .ActivarFirmaLote, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("AUTOFINALIZAPROCESO", .AutoFinalizaProceso, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("REPORTELOTES", .ReporteLotes, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("ACTIVADEVOLUCION", .ActivaDevolucion, FieldType.SiNo))
                    Parametros.Add(New CLS_FieldValues("REPORTEDEVOLUCION", .ReporteDevolucion, FieldType.Numero))
                    Parametros.Add(New CLS_FieldValues("CAMPOSVALIDACIONSUSTITUCION", .CamposValidacionSustitucion, FieldType.Texto))

                    Return UpdateinBook(BookName, Parametros, Nothing, .Id, ConnectionString)
                End With
            End If
        End Function

        ''' <summary>
        ''' Deletes the row with this Id and returns whatever ExecuteNonQuery returns.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Dim Query As String = String.Format("DELETE FROM {0} WHERE " & EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id & " = {1}", hTableName, Id)
            Return SqlHelper.ExecuteNonQuery(Query, ConnectionString)
        End Function

        ''' <summary>
        ''' Returns the raw rows whose BookId equals the given value, with no ORDER BY.
        ''' </summary>
        Public Function getEntityObjectByBookId(ByVal BookId As Integer) As DataTable
            Dim Query As String = String.Format("SELECT * FROM {0} WHERE {1}= {2}", hTableName, EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.BookId, BookId)
            Return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
        End Function

#End Region

#Region "Support Tables"

        ''' <summary>
        ''' Builds an Id, Clave and NOMBRE list sorted by Clave for lookup help; returns Nothing
        ''' when the table name cannot be resolved.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Dim Table As DataTable = Nothing
            Dim DAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            DAL.ConnectionString = ConnectionString
            ' This local hTableName shadows the field and is resolved again through the
            ' namespace-level GetHeaderTableName, so the result does not depend on what the
            ' constructor found.
            Dim hTableName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(hTableName) Then
                Dim Query As String = String.Format("SELECT {0},{1},{2} FROM {3} ORDER BY {1}", EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id, EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Clave, "NOMBRE", hTableName)
                Table = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            End If
            Return Table
        End Function

        ''' <summary>
        ''' Lists Id, Name and Description from the ProceduresDb book, sorted by Name, for process
        ''' help.
        ''' </summary>
        Public Function GetProcessHelpTable() As DataTable
            Dim Table As DataTable = Nothing
            Dim DAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            DAL.ConnectionString = ConnectionString
            Dim ProcessBookName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_CicloDeFirmasDAL.BookName2)
            ' The guard tests the cycle table resolved in the constructor, not ProcessBookName, so
            ' the query runs only when that table was found; otherwise Nothing is returned.
            If Not String.IsNullOrEmpty(hTableName) Then 'en este obeto utilizo el nombre del maestro 
                Dim Query As String = String.Format("SELECT {0},{1},{2} FROM {3} ORDER BY {1}", EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id, EntityObjects.InternalBooks.CLS_ProceduresDbInfo.DataBaseFieldNames.Name, EntityObjects.InternalBooks.CLS_ProceduresDbInfo.DataBaseFieldNames.Description, ProcessBookName)
                Table = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            End If
            Return Table
        End Function

        ''' <summary>
        ''' Lists procedures whose PROCESOTERMINALCICLO equals CicloId. Any failure is swallowed and
        ''' yields Nothing, including a missing global configuration while the table name is
        ''' resolved.
        ''' </summary>
        Public Function GetProcessHelpById(ByVal CicloId As Integer) As DataTable
            Dim Table As DataTable = Nothing
            Try
                Dim ProcessBookName As String = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.GetHeaderTableName(CLS_CicloDeFirmasDAL.BookName2, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                ' Only placeholders 0, 1, 2, 3, 5 and 6 appear in the format string, so the query
                ' reads from the process table and filters on PROCESOTERMINALCICLO; for CicloId 7
                ' the clause ends with where PROCESOTERMINALCICLO = 7.
                Dim Query As String = String.Format("SELECT {0},{1},{2} FROM {5}  where {3} = {6}", EntityObjects.InternalBooks.CLS_CicloDeFirmasInfo.FieldName.Id, EntityObjects.InternalBooks.CLS_ProceduresDbInfo.DataBaseFieldNames.Name, EntityObjects.InternalBooks.CLS_ProceduresDbInfo.DataBaseFieldNames.Description, "PROCESOTERMINALCICLO", hTableName, ProcessBookName, CicloId)
                Table = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(Query, ConnectionString)
            Catch
            End Try

            Return Table
        End Function

        ''' <summary>
        ''' Runs the given SQL text as it stands and converts the scalar result to Integer. On any
        ''' exception the error is discarded and the function returns 0, the Integer default, so a 0
        ''' result cannot tell a failure from a real zero.
        ''' </summary>
        Public Function ExecuteProcedureTerminalCF(ByVal query As String) As Integer
            Try
                Dim Resultado As Integer = PROCNASA.DataAccess.SqlHelper.ExecuteScalar(query, ConnectionString)
                Return Resultado
            Catch ex As Exception
            End Try
        End Function

#End Region

    End Class

End Namespace
