Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace eBOOK.DataLayer

    Partial Public Class CLS_Conf_ReportesDAL
        Inherits CLS_BaseConf_ReportesDAL

        ''' <summary>
        ''' Contiene el prefijo dedicado a colocar en el 
        ''' inicio de un procedimiento almacendo
        ''' </summary>
        Public Const SPBaseName As String = "usp_RPT_"

        ''' <summary>
        ''' Duplica las comillas simples para usar el valor dentro de una cadena SQL
        ''' </summary>
        Private Shared Function SqlLiteral(Value As String) As String
            ' Doubles each single quote so the value can sit inside a quoted SQL literal, and
            ' turns Nothing into an empty string. For example, O'Neil becomes O''Neil. The caller
            ' still has to add the surrounding quotes.
            Return If(Value, String.Empty).Replace("'", "''")
        End Function

        ''' <summary>
        ''' Delimita un nombre de objeto para usarlo como identificador dentro de una cadena SQL
        ''' </summary>
        Private Shared Function SqlIdentifier(Value As String) As String
            ' Wraps the name in square brackets and doubles any closing bracket inside it, so the
            ' result can be used as a SQL Server identifier. For example, a]b becomes [a]]b].
            Return "[" & If(Value, String.Empty).Replace("]", "]]") & "]"
        End Function

        ''' <summary>
        ''' Valida el reporte que se desea crear
        ''' </summary>
        ''' <param name="ReportInfo"></param>
        ''' <returns>True si esta todo 
        ''' correcto para crearlo, a false cuando 
        ''' no lo esta</returns>
        Private Function ValidateInsert(ReportInfo As CLS_ReportInfo) As Boolean
            ' Either throws with a user-facing message or returns True, so callers never see a
            ' False result.
            Dim SqlFindSameName As String
            Dim TotalFindSameName As Integer
            'Primero validar que el nombre cumpla los requerimientos
            Dim blnValidName As Boolean
            ' blnValidName is True when the trimmed name is empty, and in that case the insert is
            ' refused before any query runs.
            blnValidName = ReportInfo.Name.Trim = String.Empty
            If blnValidName Then
                Throw New Exception("Se requiere que ingrese el nombre del reporte")
            End If

            'Validar que no existan dos iguales
            SqlFindSameName = String.Format("SELECT COUNT(*) FROM CNF_REPORTES WHERE REPORTE = '{0}'", SqlLiteral(ReportInfo.Name))
            ' The duplicate check compares REPORTE with the untrimmed name. Only a count of
            ' exactly one raises the "already exists" error.
            TotalFindSameName = SqlHelper.ExecuteScalar(SqlFindSameName, ConnectionString)
            If TotalFindSameName = 1 Then
                Throw New Exception(String.Format("El reporte con clave '{0}' ya existe, por favor elige otra", ReportInfo.Name.Trim))
            End If

            Return True
        End Function

        ''' <summary>
        ''' Realiza la limpieza de los preguntas
        ''' agregadas al reporte
        ''' </summary>
        ''' <param name="ReportInfo">Objeto con conotenido para identificar el reporte
        ''' </param>
        Public Function ClearQuestions(ReportInfo As CLS_ReportInfo) As Integer
            ' Removes every question row linked to the report's Id and passes on the helper's
            ' result.
            Try
                Dim SqlFind As String = String.Format("DELETE FROM CNF_PREGUNTAS_REPORTE WHERE Id_Reporte={0}", ReportInfo.Id)
                Return SqlHelper.ExecuteNonQuery(SqlFind, ConnectionString)
            Catch ex As Exception
                ' Any failure is rethrown as a plain Exception that carries only the original
                ' message, so the original exception type is not passed on.
                Throw New Exception(ex.Message)

            End Try
        End Function

        ''' <summary>
        ''' Validation runs first. Because ValidateInsert throws instead of returning False, a bad
        ''' name or a duplicate stops here and the base Insert is never reached. Otherwise the base
        ''' class's result is returned unchanged.
        ''' </summary>
        Public Overrides Function Insert(ReportInfo As CLS_ReportInfo) As Integer
            Dim result As Integer
            If ValidateInsert(ReportInfo) Then
                result = MyBase.Insert(ReportInfo)
            End If
            Return result
        End Function



        ''' <summary>
        ''' Builds one script from the report's question rows and its SQLStatement, then runs it. A
        ''' second command is run in the same transaction. Returns True only when both commands
        ''' finish without an exception.
        ''' </summary>
        Public Function UpdateBaseStoredProcedure(ReportInfo As CLS_ReportInfo) As Boolean
            Dim Result As Boolean
            Dim sbScript As StringBuilder
            Dim sbParams As StringBuilder
            Dim cnn As SqlConnection
            Dim SqlFind As String = String.Format("", ReportInfo.Id)
            Dim trn As SqlTransaction
            ' The question rows are read with a separate helper call before any connection or
            ' transaction is opened, so this read is not part of the transaction below.
            Dim dtQuestions As DataTable = SqlHelper.ExecuteDatatable(SqlFind, ConnectionString)
            sbParams = New StringBuilder
            Dim Total As Integer
            Dim TypeScript As String

            ' Only rows whose key column is non-blank add a parameter. The Select Case on the
            ' upper-cased value picks which format is applied.
            If Not dtQuestions Is Nothing AndAlso dtQuestions.Rows.Count > 0 Then
                For Each dr As DataRow In dtQuestions.Rows
                    If dr("").ToString.Trim <> String.Empty Then
                        Select Case dr("").ToString.Trim.ToUpper
                            Case ""
                                ' The IIf checks whether sbParams already holds text. This lets
                                ' the first parameter and the later ones get different leading
                                ' text.
                                sbParams.AppendFormat("", IIf(sbParams.ToString.Trim <> String.Empty, "", String.Empty), dr("").ToString.Trim)
                            Case ""
                                sbParams.AppendFormat("", IIf(sbParams.ToString.Trim <> String.Empty, "", String.Empty), dr("").ToString.Trim)
                            Case ""
                                sbParams.AppendFormat("", IIf(sbParams.ToString.Trim <> String.Empty, "", String.Empty), dr("").ToString.Trim)
                            Case ""
                                sbParams.AppendFormat("", IIf(sbParams.ToString.Trim <> String.Empty, "", String.Empty), dr("").ToString.Trim)
                        End Select
                    End If
                Next
            End If

            SqlFind = "" & ReportInfo.Name.Trim.ToUpper & ""
            ' The scalar count decides which of the two header formats below is used. A count of
            ' exactly one takes the first branch.
            Total = SqlHelper.ExecuteScalar(SqlFind, ConnectionString)
            TypeScript = String.Empty
            If Total = 1 Then
                TypeScript = String.Format("", SPBaseName, ReportInfo.Name.Trim.ToUpper)
            Else
                TypeScript = String.Format("", SPBaseName, ReportInfo.Name.Trim.ToUpper)
            End If

            ' The script is assembled in a fixed order: header lines, then the CREATE/ALTER text,
            ' then the parameters if any were built, then the report's own SQLStatement. Changing
            ' the order changes the script that is executed.
            sbScript = New StringBuilder("")
            sbScript.AppendLine()
            sbScript.AppendLine(String.Format("", Now))
            sbScript.AppendLine("")
            sbScript.AppendLine("")
            sbScript.AppendLine(TypeScript)
            If sbParams.ToString.Trim <> String.Empty Then
                sbScript.AppendLine(sbParams.ToString)
            End If
            sbScript.AppendLine("")
            sbScript.AppendLine("")
            sbScript.Append(ReportInfo.SQLStatement)
            sbScript.AppendLine()
            sbScript.AppendLine("")

            ' When SqlHelper holds shared CHK connections, the command joins that connection and
            ' transaction. Commit, rollback and close are then left to whoever owns them, and the
            ' Finally block skips them.
            If Not SqlHelper.CHKConnections Is Nothing Then
                Dim Connections As Tuple(Of SqlConnection, SqlTransaction) = SqlHelper.GetCHKConnections(ConnectionString)
                cnn = Connections.Item1
                trn = Connections.Item2
            Else
                cnn = New SqlConnection(ConnectionString)
                cnn.Open()
                ' The fallback path opens a private connection with a ReadCommitted transaction.
                ' This method is then responsible for committing or rolling it back and for
                ' closing the connection.
                trn = cnn.BeginTransaction(IsolationLevel.ReadCommitted)
            End If

            Try
                Using cmdScript As New SqlCommand(sbScript.ToString, cnn, trn)
                    cmdScript.ExecuteNonQuery()
                End Using
                ' The second command runs on the same connection and transaction, so with a
                ' private transaction both commands are committed together or both are rolled
                ' back.
                SqlFind = String.Format("", SPBaseName, ReportInfo.Name, ReportInfo.Id)
                Using cmdUpdate As New SqlCommand(SqlFind, cnn, trn)
                    ' The scalar is assigned to an Integer. A Nothing result becomes 0, which
                    ' still passes the Total >= 0 commit check.
                    Total = cmdUpdate.ExecuteScalar()
                End Using
                ' The caller's ReportInfo is updated only after both commands succeed. On the
                ' private path this happens just before the commit in Finally.
                ReportInfo.StoredProcedure = String.Format("", SPBaseName, ReportInfo.Name.Trim.ToUpper)
                Result = True
            Finally
                If SqlHelper.CHKConnections Is Nothing Then
                    ' If either command throws, Result stays False, so the private transaction is
                    ' rolled back and the exception still reaches the caller.
                    If Result AndAlso Total >= 0 Then
                        trn.Commit()
                    Else
                        trn.Rollback()
                    End If
                    If Not cnn Is Nothing Then
                        cnn.Close()
                    End If
                End If
            End Try
            Return Result
        End Function


        ''' <summary>
        ''' A non-null criteria object is compared field by field with a freshly constructed
        ''' CLS_ReportInfo. Only fields that differ from the defaults add a filter.
        ''' </summary>
        Public Overrides Function FindBy(ReportInfo As CLS_ReportInfo) As System.Collections.Generic.List(Of CLS_ReportInfo)
            Dim Result As List(Of CLS_ReportInfo) = Nothing
            If Not ReportInfo Is Nothing Then
                Dim SqlFind As String
                Dim ObjCLS_ReportInfoDefault As CLS_ReportInfo
                ' WHERE 1=1 lets every criterion append its clause with a leading AND, so no
                ' criterion needs to know whether it comes first.
                SqlFind = "SELECT * FROM CNF_REPORTES WITH (NOLOCK) WHERE 1=1 "

                ObjCLS_ReportInfoDefault = New CLS_ReportInfo

                If ReportInfo.Id <> ObjCLS_ReportInfoDefault.Id Then
                    SqlFind += " AND Id_Reporte = " & ReportInfo.Id
                End If
                If ReportInfo.Name <> ObjCLS_ReportInfoDefault.Name Then
                    SqlFind += " AND REPORTE = '" & SqlLiteral(ReportInfo.Name) & "'"
                End If
                ' Description is compared case-insensitively. A non-default value becomes a
                ' contains-match: for example, "venta" filters with LIKE '%venta%'.
                If String.Compare(ReportInfo.Description, ObjCLS_ReportInfoDefault.Description, True) <> 0 Then
                    SqlFind += " AND Descripcion like '%" & Funciones.sqlEscape(ReportInfo.Description) & "%'"
                End If

                If ReportInfo.ReportType <> ObjCLS_ReportInfoDefault.ReportType Then
                    SqlFind += " AND Tipo = '" & Funciones.sqlEscape(CStr(ReportInfo.ReportType)) & "'"
                End If

                If ReportInfo.ReporteX <> ObjCLS_ReportInfoDefault.ReporteX Then
                    SqlFind += " AND Id_ReporteX = " & ReportInfo.ReporteX
                End If

                ' StoredProcedure counts as set only if it differs after trimming and
                ' upper-casing. The quoted value sent to SQL is the raw string with its quotes
                ' doubled.
                If ReportInfo.StoredProcedure.Trim.ToUpper <> ObjCLS_ReportInfoDefault.StoredProcedure.Trim.ToUpper Then
                    SqlFind += " AND StoredProcedure = '" & SqlLiteral(ReportInfo.StoredProcedure) & "'"
                End If

                ' The filtered query is wrapped as a derived table so that ORDER BY C.REPORTE can
                ' be added after all the optional clauses.
                SqlFind = String.Format("SELECT * FROM ({0}) AS C ORDER BY C.REPORTE", SqlFind)
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(SqlFind, ConnectionString)

                ' Unlike the other finders here, an empty result returns an empty list rather than
                ' Nothing. Nothing is returned only if the criteria object is Nothing, and that
                ' case throws instead.
                Result = New List(Of CLS_ReportInfo)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each dr As DataRow In dt.Rows
                        Result.Add(GetReport(dr))
                    Next
                End If
            Else
                Throw New Exception("Find: No identifico el usuario, registro o dato a buscar")
            End If
            Return Result
        End Function

        ''' <summary>
        ''' Returns only Id and Name for each match. The result is Nothing when the criteria are
        ''' Nothing, when no row matches, or when an exception occurs; all three are reported only
        ''' on the console.
        ''' </summary>
        Public Function SimpleHelp_findBy(Report As CLS_ReportInfo) As CLS_ReportInfo()
            Dim strSQL As String = String.Empty
            Dim arrCLS_ReportInfo() As CLS_ReportInfo = Nothing
            Try
                If (Not IsNothing(Report)) Then
                    'Construimos WHERES
                    Dim ReportInfoDefataul As New CLS_ReportInfo


                    If Report.Id <> ReportInfoDefataul.Id Then
                        If strSQL = String.Empty Then
                            ' The first criterion added uses the A alias and LIKE. Later criteria
                            ' are added without the alias.
                            strSQL = strSQL & " AND A.Id_Reporte LIKE " & Report.Id
                        Else
                            strSQL = strSQL & " AND Id_Reporte = " & Report.Id
                        End If
                    End If

                    If Report.Name <> ReportInfoDefataul.Name Then
                        If strSQL = String.Empty Then
                            strSQL = strSQL & " AND A.REPORTE LIKE '" & SqlLiteral(Report.Name) & "'"
                        Else
                            strSQL = strSQL & " AND REPORTE = '" & SqlLiteral(Report.Name) & "'"
                        End If
                    End If

                    If String.Compare(Report.Description, ReportInfoDefataul.Description, True) <> 0 Then
                        ' Description and ReportType are always appended without the alias,
                        ' whether or not a clause already exists.
                        strSQL += " AND Descripcion like '%" & Funciones.sqlEscape(Report.Description) & "%'"
                    End If

                    If Report.ReportType <> ReportInfoDefataul.ReportType Then
                        strSQL += " AND Tipo = '" & Funciones.sqlEscape(CStr(Report.ReportType)) & "'"
                    End If

                    If Report.ReporteX <> ReportInfoDefataul.ReporteX Then
                        If String.IsNullOrEmpty(strSQL) Then
                            strSQL += " AND A.Id_ReporteX = " & Report.ReporteX
                        Else
                            strSQL += " AND Id_ReporteX = " & Report.ReporteX

                        End If
                    End If

                    If Report.StoredProcedure <> ReportInfoDefataul.StoredProcedure Then
                        If String.IsNullOrEmpty(strSQL) Then
                            strSQL += " AND A.StoredProcedure = '" & SqlLiteral(Report.StoredProcedure) & "'"
                        Else
                            strSQL += " AND StoredProcedure = '" & SqlLiteral(Report.StoredProcedure) & "'"

                        End If
                    End If

                    ' With criteria, the clauses are grouped inside AND ( 1 = 1 ... ) and no ORDER
                    ' BY is added. With no criteria, the query is ordered by A.REPORTE. So only
                    ' the unfiltered call returns sorted rows.
                    If strSQL <> String.Empty Then
                        strSQL = " AND ( 1 = 1 " & strSQL & " ) "
                    Else
                        strSQL = " ORDER BY A.REPORTE "
                    End If

                    Dim CHK_SQL As String = " SELECT *
                                              FROM CNF_REPORTES A WITH (NOLOCK)
                                              WHERE 1 = 1 
                                              " & strSQL

                    Dim dtCLS_ReportInfo As DataTable = SqlHelper.ExecuteDatatable(CHK_SQL, ConnectionString)

                    If Not dtCLS_ReportInfo Is Nothing AndAlso dtCLS_ReportInfo.Rows.Count > 0 Then
                        ' The array starts empty and ReDim Preserve grows it by one slot per row,
                        ' copying the array each time. For example, three rows give lengths 1, 2
                        ' and 3. Each new element is filled through index Length - 1.
                        arrCLS_ReportInfo = {}

                        For Each dr As DataRow In dtCLS_ReportInfo.Rows

                            ReDim Preserve arrCLS_ReportInfo(arrCLS_ReportInfo.Length)
                            arrCLS_ReportInfo(arrCLS_ReportInfo.Length - 1) = New CLS_ReportInfo

                            'Variables [Paso 1]

                            arrCLS_ReportInfo(arrCLS_ReportInfo.Length - 1).Id = CType(dr("Id_Reporte"), Int32)
                            arrCLS_ReportInfo(arrCLS_ReportInfo.Length - 1).Name = dr("REPORTE").ToString.Trim

                        Next
                        Return arrCLS_ReportInfo
                    End If
                Else
                    Console.WriteLine("Find: No identifico el usuario, registro o dato a buscar")
                End If


            Catch ex As Exception
                ' Any failure is swallowed after logging, so the method ends and returns Nothing.
                Console.WriteLine("<Find>" & ex.TargetSite.Name & " : " & ex.Message)
            End Try


        End Function


        ''' <summary>
        ''' Crea el el procedimiento almacendo (vista)
        ''' </summary>
        ''' <param name="ReportName">Nombre del reporte</param>
        ''' <param name="ReportQuery">Consulta que se ejecutara en el reporte</param>
        ''' <returns>Nombre del procedimiento almacendo (vista)</returns>
        Public Function CreateStoredProcedure(ReportName As String, ReportQuery As String) As String
            ' The returned name is the only success signal. On failure an error box is shown and
            ' an empty string is returned, so callers must check for it.
            Dim Result As String = String.Empty
            Try
                ' 1. Determinar el nombre del procedimiento almacendo
                Dim SPName As String = SPBaseName & ReportName.Trim.ToUpper & "_" & [GLOBAL].gUsuario.Iniciales

                'ver si existe el procedimiento almacendo,
                'de lo contrario se cre, ver si existe
                ' si se debe ejecutar el create o el alert
                Dim SPNameCheck As String = String.Format("SELECT 1 FROM sys.objects WHERE type in (N'P') AND name='{0}'", SqlLiteral(SPName))
                ' sys.objects is queried with type P for the procedure name. Any returned row
                ' means it exists, and ALTER is chosen instead of CREATE.
                Dim SPNameExists As DataTable = SqlHelper.ExecuteDatatable(SPNameCheck, ConnectionString)

                Dim TypeScript As String
                If Not SPNameExists Is Nothing AndAlso SPNameExists.Rows.Count > 0 Then
                    ' For example, report " ventas " for a user with initials AB gives
                    ' usp_RPT_VENTAS_AB. That name, with its brackets escaped, goes into the ALTER
                    ' or CREATE header.
                    TypeScript = String.Format("ALTER PROCEDURE {0} ", SqlIdentifier(SPName))
                Else
                    TypeScript = String.Format("CREATE PROCEDURE {0} ", SqlIdentifier(SPName))
                End If

                ' los separadores hacen que funcione la esecuccion de codigo atraves del DBA
                Dim tmpResult As String = String.Empty
                ' The script is laid out as a comment banner with the current time, GO, the
                ' CREATE/ALTER header, then AS BEGIN, the caller's query, END and GO. It is all
                ' sent in one ExecuteNonQuery call.
                tmpResult = "/******************************************************************************************" & vbCrLf
                tmpResult += "**  Date:      " & Now & vbCrLf
                tmpResult += "*******************************************************************************************/" & vbCrLf
                tmpResult += "GO" & vbCrLf
                tmpResult += ""
                tmpResult += TypeScript
                tmpResult += vbCrLf & "AS" & vbCrLf
                tmpResult += "BEGIN" & vbCrLf
                tmpResult += ReportQuery & vbCrLf
                tmpResult += vbCrLf
                tmpResult += "END" & vbCrLf & "GO" & vbCrLf
                SqlHelper.ExecuteNonQuery(tmpResult, ConnectionString)
                Result = SPName

            Catch ex As Exception
                ' MessageBox needs a Windows Forms context. Here the error is shown to the user
                ' instead of being rethrown.
                MessageBox.Show("Create SP:" & ex.TargetSite.Name & " : " & ex.Message, "Informacion del sistema", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return Result
        End Function

        ''' <summary>
        ''' Obtiene la tabla de ayuda sencilla que es usada como ayuda virtual
        ''' Se devuelne el ID, el Nombre, la lista de ReporteS que se pueden asignar y
        ''' </summary>
        ''' <returns>Tabla de ayuda simple</returns>
        ''' <remarks>Tablas que involucra:
        '''  -) CNf_REPORTES
        ''' </remarks>
        Public Function GetSimpleHelpTable() As DataTable
            ' Runs a fixed stored procedure with no parameters and returns the helper's table as
            ' is.
            Dim SQLFind As String = "EXEC usp_RPT_CNF_REPORTES_GET_SIMPLE_HELP"

            Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQLFind, ConnectionString)
            Return dt
        End Function


        ''' <summary>
        ''' Removes every attachment row for the given report Id. Failures are rethrown as a plain
        ''' Exception that carries only the message.
        ''' </summary>
        Public Function CleanReportFileAttach(IdReport As Integer) As Integer
            Try
                Dim SqlFind As String = String.Format("DELETE FROM CNF_REPORTES_FILE_ATTACH WHERE Id_Reporte={0}", IdReport)
                Return SqlHelper.ExecuteNonQuery(SqlFind, ConnectionString)
            Catch ex As Exception
                Throw New Exception(ex.Message)

            End Try
        End Function
        ''' <summary>
        ''' Carga las relaciones de las tablas de Estructuras
        ''' </summary>
        ''' <param name="dsTabEst"></param>
        ''' <param name="dtTabEstNum"></param>
        ''' <param name="dtTabEstDat"></param>
        ''' <param name="dtTabEstCve"></param>
        Public Function LoadRelationships(dsTabEst As DataSet, dtTabEstNum As DataTable, dtTabEstDat As DataTable, dtTabEstCve As DataTable) As DataSet
            ' The four parameters are ByVal, so the new objects assigned here are not seen by the
            ' caller. The tables are reachable only through the returned DataSet.
            Try
                Dim strSQL As String = String.Empty

                dsTabEst = New DataSet("TablasEstructura")
                dtTabEstNum = New DataTable("TablasEstructuraNum")
                dtTabEstDat = New DataTable("TablasEstructuraDat")
                dtTabEstCve = New DataTable("TablasEstructuraCve")


                ' The CTE joins collection rows to their structure, optionally to a project, and
                ' to the referenced structure's description. TOP 100 is applied inside the CTE,
                ' before any filter.
                strSQL = "WITH COL_CTE (Id_ESTRUCTURA, CLAVE, DESCRIPCION_ESTRUCTURA, TABLA_COLUMNA, NOMBRE_COLUMNA, 
			            TABLA_COLUMNA_REL, NOMBRE_COLUMNA_REL, Proyecto, REF_ESTRUCTURA, RELACIONADA_CON_TABLA)" & vbCrLf
                strSQL += "		                                             AS (SELECT TOP 100
				                                                                            A.Id_ESTRUCTURA, B.CLAVE, B.DESCRIPCION, A.TABLA_COLUMNA, A.NOMBRE_COLUMNA,
				                                                                            A.TABLA_COLUMNA_REL, A.NOMBRE_COLUMNA_REL,
				                                                                            C.Proyecto, C.REF_ESTRUCTURA, D.DESCRIPCION
			                                                                            FROM CNF_estructuras_COLECCION A
			                                                                            INNER JOIN CNF_ESTRUCTURAS B ON A.Id_ESTRUCTURA = B.Id_ESTRUCTURA
			                                                                            LEFT JOIN PRO_PROYECTOS C ON B.Id_ESTRUCTURA = C.Id_ESTRUCTURA
		
		                                                                            LEFT JOIN CNF_ESTRUCTURAS D ON C.REF_ESTRUCTURA = D.Id_ESTRUCTURA
			                                                                            )" & vbCrLf

                ' Las tablas de Estructuras numericas
                strSQL += " SELECT	A.CLAVE, Proyecto, A.REF_ESTRUCTURA, A.RELACIONADA_CON_TABLA AS [RELATEDTABLE] , A.CLAVE AS [Key]
                           FROM	COL_CTE A
                            WHERE TABLA_COLUMNA_REL LIKE '%VALOR%'"
                ' The returned table replaces the one created above. The TablasEstructuraNum name
                ' given earlier no longer applies, and the set holds whatever table the helper
                ' returns.
                dtTabEstNum = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                dsTabEst.Tables.Add(dtTabEstNum)

                ' Las tablas de Estructuras DATETIME
                strSQL = "WITH COL_CTE (Id_ESTRUCTURA, CLAVE, DESCRIPCION_ESTRUCTURA, TABLA_COLUMNA, NOMBRE_COLUMNA, 
			            TABLA_COLUMNA_REL, NOMBRE_COLUMNA_REL, Proyecto, REF_ESTRUCTURA, RELACIONADA_CON_TABLA)" & vbCrLf
                ' Same CTE as the first query. Only the final LIKE filter changes, so each result
                ' is a subset of the same limited set of at most 100 rows.
                strSQL += "		                                             AS (SELECT TOP 100
				                                                                            A.Id_ESTRUCTURA, B.CLAVE, B.DESCRIPCION, A.TABLA_COLUMNA, A.NOMBRE_COLUMNA,
				                                                                            A.TABLA_COLUMNA_REL, A.NOMBRE_COLUMNA_REL,
				                                                                            C.Proyecto, C.REF_ESTRUCTURA, D.DESCRIPCION
			                                                                            FROM CNF_estructuras_COLECCION A
			                                                                            INNER JOIN CNF_ESTRUCTURAS B ON A.Id_ESTRUCTURA = B.Id_ESTRUCTURA
			                                                                            LEFT JOIN PRO_PROYECTOS C ON B.Id_ESTRUCTURA = C.Id_ESTRUCTURA
		
		                                                                            LEFT JOIN CNF_ESTRUCTURAS D ON C.REF_ESTRUCTURA = D.Id_ESTRUCTURA
			                                                                            )" & vbCrLf
                strSQL += " SELECT	A.CLAVE, Proyecto, A.REF_ESTRUCTURA, A.RELACIONADA_CON_TABLA AS [RELATEDTABLE] , A.CLAVE AS [Key]
                           FROM	COL_CTE A
                            WHERE TABLA_COLUMNA_REL LIKE '%FECHA%'"
                ' This second table in the set holds rows whose related column name contains
                ' FECHA.
                dtTabEstDat = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                dsTabEst.Tables.Add(dtTabEstDat)

                ' Las tablas de Estructuras MASTER
                strSQL = "WITH COL_CTE (Id_ESTRUCTURA, CLAVE, DESCRIPCION_ESTRUCTURA, TABLA_COLUMNA, NOMBRE_COLUMNA, 
			            TABLA_COLUMNA_REL, NOMBRE_COLUMNA_REL, Proyecto, REF_ESTRUCTURA, RELACIONADA_CON_TABLA)" & vbCrLf
                strSQL += "		                                             AS (SELECT TOP 100
				                                                                            A.Id_ESTRUCTURA, B.CLAVE, B.DESCRIPCION, A.TABLA_COLUMNA, A.NOMBRE_COLUMNA,
				                                                                            A.TABLA_COLUMNA_REL, A.NOMBRE_COLUMNA_REL,
				                                                                            C.Proyecto, C.REF_ESTRUCTURA, D.DESCRIPCION
			                                                                            FROM CNF_estructuras_COLECCION A
			                                                                            INNER JOIN CNF_ESTRUCTURAS B ON A.Id_ESTRUCTURA = B.Id_ESTRUCTURA
			                                                                            LEFT JOIN PRO_PROYECTOS C ON B.Id_ESTRUCTURA = C.Id_ESTRUCTURA
		
		                                                                            LEFT JOIN CNF_ESTRUCTURAS D ON C.REF_ESTRUCTURA = D.Id_ESTRUCTURA
			                                                                            )" & vbCrLf
                strSQL += " SELECT	A.CLAVE, Proyecto, A.REF_ESTRUCTURA, A.RELACIONADA_CON_TABLA AS [RELATEDTABLE] , A.CLAVE AS [Key]
                           FROM	COL_CTE A
                            WHERE TABLA_COLUMNA_REL LIKE '%MASTER%'"
                ' This third table holds the MASTER matches. The set's table order is always
                ' numeric, then date, then MASTER.
                dtTabEstCve = SqlHelper.ExecuteDatatable(strSQL, ConnectionString)
                dsTabEst.Tables.Add(dtTabEstCve)

                Return dsTabEst
            Catch ex As Exception
                ' Any failure in the three queries is rethrown, so the caller gets either the full
                ' three-table set or an exception.
                Throw ex
            End Try

        End Function

    End Class

End Namespace
