Imports System.Text
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL

Namespace eBOOK.DataLayer
    Partial Public Class CLS_Report
        Inherits CLS_CONF_REPORTES
        Public Const SPBaseName As String = "usp_RPT_"
        ''' <summary>
        ''' Revisa si existe el nombre. Es llamado por el procedimiento insert.
        ''' </summary>
        ''' <remarks>Insert</remarks>
        Private Function checarexiste() As Boolean
            ' Returns True or throws and never returns False. A name that is blank after Trim is
            ' rejected. Otherwise the name is counted in CONF_REPORTES with each quote doubled, so
            ' O'Neil is sent as 'O''Neil'. Only a count of exactly 1 counts as a clash, so a count
            ' of 0 passes.
            Try
                ' If Nombre is Nothing, Trim raises a NullReferenceException, which the Catch
                ' below wraps like any other error.
                If Me.Nombre.Trim = String.Empty Then
                    Throw New Exception("Low Value for Name.")
                Else
                    Dim sql As String = String.Format("SELECT COUNT(Id) FROM CONF_REPORTES WHERE Nombre = '{0}'", Replace(Nombre, "'", "''"))
                    Dim resultado As Integer = CInt(SQLDisconectedSchema.ExecuteScalar(sql, CONFIG.SystemConnectionString))
                    If resultado = 1 Then
                        Throw New Exception("Error already exist name of Report in DB.")
                    End If
                End If
                Return True
            Catch ex As Exception
                ' Every failure, including the two raised above, is written to the console and
                ' thrown again as a plain Exception with this prefix. A blank name therefore
                ' reaches the caller as "Error en CLS_Report.checarexiste Low Value for Name.".
                Dim errorM = "Error en CLS_Report.checarexiste " & ex.Message
                Console.WriteLine(errorM)
                Throw New Exception(errorM)
            End Try
        End Function

        ''' <summary>
        ''' Override del insert para verificar que nombre que se inserto no viola la unicidad del esquema
        ''' </summary>
        ''' <returns>Identity Insertado</returns>
        ''' <remarks></remarks>
        Public Overrides Function Insert() As Integer
            ' Stays 0 unless the base insert runs. Because checarexiste throws rather than
            ' returning False, the result is either the base class's identity or an exception.
            Dim resultado As Integer
            Dim Continuar = checarexiste()
            If Continuar Then
                resultado = MyBase.Insert()
            End If
            Return resultado
        End Function

        ''' <summary>
        ''' Updates the base stored procedure of the report.
        ''' </summary>
        Public Sub UpdateBaseStoredProcedure()

            ' Builds a SQL batch from this report's field rows, the optional Aplicacion filter and
            ' SentenciaSql, then runs it on one connection inside a transaction.
            Dim sentencia As New StringBuilder
            Dim dr As DataRow
            Dim sql As String
            Dim dt As DataTable
            Dim donde As New StringBuilder
            Dim Param As String
            Dim Exists As Boolean
            Dim Cuenta As Integer
            Dim FromT As String
            Dim trans As SqlTransaction
            Try
                ' Loads every CONF_REPORTES_CAMPOS row for this report's Id. Rows with a blank
                ' Param add nothing to the filter.
                sql = String.Format("SELECT * FROM CONF_REPORTES_CAMPOS WHERE IdReporte = {0}", Id)
                dt = SQLDisconectedSchema.ExecuteDatatable(sql, CONFIG.SystemConnectionString)
                Dim Valid = (dt IsNot Nothing AndAlso dt.Rows.Count > 0)
                If Valid Then
                    For Each dr In dt.Rows
                        If dr("Param").ToString.Trim <> String.Empty Then
                            ' Param is trimmed and upper-cased before it is compared, so "
                            ' param1a" selects the PARAM1A branch. Values other than the four
                            ' listed are skipped without effect.
                            Param = dr("Param").ToString.Trim.ToUpper()
                            If Param = "PARAM0" Then
                                ' The first condition gets an empty joiner and later ones get AND.
                                ' For rows PARAM0 "x=1" then PARAM1B "y", donde becomes "  x=1 AND
                                ' y IS NOT NULL".
                                donde.AppendFormat(" {0} {1}", IIf(donde.ToString.Trim <> String.Empty, "AND", String.Empty), dr("Condicion").ToString.Trim)
                            ElseIf Param = "PARAM1A" Then
                                ' PARAM1A puts its Condicion text in parentheses, so an OR inside
                                ' it stays grouped when it is joined with AND.
                                donde.AppendFormat(" {0} ({1})", IIf(donde.ToString.Trim <> String.Empty, "AND", String.Empty), dr("Condicion").ToString.Trim)
                            ElseIf Param = "PARAM1B" Then
                                ' PARAM1B treats Condicion as an expression and keeps only rows
                                ' where it is not null.
                                donde.AppendFormat(" {0} {1} IS NOT NULL", IIf(donde.ToString.Trim <> String.Empty, "AND", String.Empty), dr("Condicion").ToString.Trim)
                            ElseIf Param = "PARAM3" Then
                                ' PARAM3 writes "Condicion LIKE '%'", which matches any non-null
                                ' value.
                                donde.AppendFormat(" {0} {1} LIKE '%'", IIf(donde.ToString.Trim <> String.Empty, "AND", String.Empty), dr("Condicion").ToString.Trim)
                            End If
                        End If
                    Next

                End If
                ' Counts columns of CONF_REPORTES whose upper-cased name equals the upper-cased
                ' report name. The quotes are doubled because the name goes into a string literal.
                sql = String.Concat("select count(OBJECT_NAME(c.object_id)) from sys.columns c, sys.objects o where o.name='CONF_REPORTES' and o.object_id = c.object_id  and UPPER(c.name) = '", Replace(Nombre.Trim.ToUpper(), "'", "''"), "'")
                Cuenta = CInt(SQLDisconectedSchema.ExecuteScalar(sql, CONFIG.SystemConnectionString))
                ' Only a count of exactly 1 turns on the Aplicacion filter. In every other case
                ' only rows with Common = 1 are selected.
                Exists = Cuenta = 1
                If Exists Then
                    ' Only placeholder {1}, the upper-cased name, appears in the format.
                    ' SPBaseName is passed but not used. A report named "ventas" therefore filters
                    ' on Aplicacion = 'VENTAS' OR Common = 1.
                    FromT = String.Format(" WHERE (Aplicacion = '{1}' OR Common = 1) ", SPBaseName, Replace(Nombre.Trim.ToUpper, "'", "''"))
                Else
                    FromT = String.Format(" WHERE (Common = 1) ", SPBaseName, Nombre.Trim.ToUpper)
                End If
                sentencia.AppendLine("Select ")
                ' Now is turned into text when the batch is built. Every row carries that moment
                ' as a literal in the 'Where' column, next to the server's GETDATE().
                sentencia.AppendLine(String.Format("GETDATE() as 'Report Date','{0}' as 'Where',*", Now))
                sentencia.AppendLine("FROM ")
                sentencia.AppendLine("dbo.CONF_REPORTES_PRODUCTPROCESS")
                sentencia.AppendLine(FromT)

                ' The collected conditions are added only when some exist, after the
                ' Common/Aplicacion clause that always opens the WHERE.
                If donde.ToString.Trim <> String.Empty Then
                    sentencia.AppendLine("AND " & donde.ToString)
                End If
                ' An ordinal ORDER BY sorts on the 26th item of the select list. The two computed
                ' columns come first, so that is the 24th column of CONF_REPORTES_PRODUCTPROCESS.
                sentencia.AppendLine("order by 26 desc")
                sentencia.AppendLine("/* SENTENCIA DEL REPORTE */")
                ' SentenciaSql is appended between the two marker comments after the select, so it
                ' runs in the same batch and transaction.
                sentencia.Append(SentenciaSql)
                sentencia.AppendLine()
                sentencia.AppendLine("/* FIN DEL REPORTE */")
                Using cn As New SqlConnection(CONFIG.SystemConnectionString)
                    cn.Open()
                    ' The batch and the follow-up count share this transaction, so they are
                    ' committed or rolled back together.
                    trans = cn.BeginTransaction(IsolationLevel.ReadCommitted)
                    ' -1 marks failure. Both commands must finish for Cuenta to hold a count of 0
                    ' or more. If either command throws, Cuenta stays -1, the Finally rolls back,
                    ' and the exception then reaches the outer Catch.
                    Cuenta = -1
                    Try
                        Using cmd As New SqlCommand(sentencia.ToString, cn, trans)
                            cmd.ExecuteNonQuery()
                        End Using
                        ' Counts columns named COMMON_ on the object named SPBaseName plus Nombre.
                        ' Unlike the lookup above, Nombre is not upper-cased here, and the Id
                        ' argument has no placeholder. The count only decides the commit, so any
                        ' value from 0 up commits.
                        sql = String.Format("select count(OBJECT_NAME(c.object_id)) from sys.columns c, sys.objects o where o.name='{0}{1}' and o.object_id = c.object_id  and UPPER(c.name) = 'COMMON_'", SPBaseName, Replace(Nombre, "'", "''"), Id)
                        Using cmdCuenta As New SqlCommand(sql, cn, trans)
                            Cuenta = CInt(cmdCuenta.ExecuteScalar())
                        End Using
                    Finally
                        If Cuenta >= 0 Then
                            trans.Commit()
                        Else
                            trans.Rollback()
                        End If
                        ' Using also disposes the connection when the block ends. Close here only
                        ' releases it before that.
                        If cn IsNot Nothing Then
                            cn.Close()
                        End If
                    End Try
                End Using
            Catch ex As Exception
                ' Wraps any failure, including one that has already been rolled back, with the
                ' method name and rethrows it to the caller.
                Dim errorM = "Error en CLS_Report.UpdateBaseStoredProcedure " & ex.Message
                Console.WriteLine(errorM)
                Throw New Exception(errorM)
            End Try

        End Sub

        ''' <summary>
        ''' Devuelve un arreglo de CLS_Report con las propiedades que se filtraron
        ''' en el objeto CLS_Report que es enviado. Trabaja con base a AND en SQL.
        ''' </summary>
        ''' <param name="Reporte">Objeto con los filtros</param>
        ''' <returns>Arreglo de CLS_Report</returns>
        ''' <remarks>FindBy</remarks>
        Public Shared Function FindBy(Reporte As CLS_Report) As CLS_Report()
            ' Stays Nothing when no rows match, so callers get Nothing and not an empty array.
            Dim resultados As CLS_Report() = Nothing
            Dim Incondicionales As String = String.Empty
            Dim dt As DataTable
            Dim res As CLS_Report()
            Try
                If Reporte IsNot Nothing Then
                    ' A fresh instance provides the default value of each property. A property is
                    ' used as a filter only when the argument's value differs from that default.
                    Dim predeterminado As New CLS_Report
                    If Reporte.Basico <> predeterminado.Basico Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "BASICO = " & IIf(Reporte.Basico = True, 1, 0)
                        Else
                            Incondicionales = Incondicionales & "AND BASICO = " & IIf(Reporte.Basico = True, 1, 0)
                        End If
                    End If
                    If Reporte.Common_Template <> predeterminado.Common_Template Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "COMMON_TEMPLATE = " & CStr(Reporte.Common_Template)
                        Else
                            Incondicionales = Incondicionales & "AND COMMON_TEMPLATE = " & CStr(Reporte.Common_Template)
                        End If
                    End If
                    If Incondicionales.Trim = String.Empty Then
                        ' Estatus is added to the filter even when it still has its default value.
                        ' A filter that only sets Estatus to 'A' gives "SELECT * FROM
                        ' CONF_REPORTES  WHERE ESTATUS = 'A' ".
                        Incondicionales = Incondicionales & "ESTATUS = '" & Replace(Reporte.Estatus, "'", "''") & "'"
                    Else
                        Incondicionales = Incondicionales & "AND ESTATUS = '" & Replace(Reporte.Estatus, "'", "''") & "'"
                    End If

                    If Reporte.Id <> predeterminado.Id Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "ID = " & Reporte.Id
                        Else
                            Incondicionales = Incondicionales & "AND ID = " & Reporte.Id
                        End If
                    End If

                    ' The comparison ignores case and surrounding spaces, but the condition uses
                    ' Nombre exactly as given, with its quotes doubled.
                    If (Reporte.Nombre.Trim.ToUpper <> predeterminado.Nombre.Trim.ToUpper) Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "NOMBRE = '" & Replace(Reporte.Nombre, "'", "''") & "'"
                        Else
                            Incondicionales = Incondicionales & "AND NOMBRE = '" & Replace(Reporte.Nombre, "'", "''") & "'"
                        End If
                    End If

                    If Reporte.ReporteX <> predeterminado.ReporteX Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "REPORTEX = " & CStr(Reporte.ReporteX)
                        Else
                            Incondicionales = Incondicionales & "AND REPORTEX = " & CStr(Reporte.ReporteX)
                        End If
                    End If

                    If (Reporte.StoredProc.Trim.ToUpper <> predeterminado.StoredProc.Trim.ToUpper) Then
                        If Incondicionales.Trim = String.Empty Then
                            Incondicionales = Incondicionales & "STOREDPROC = '" & Replace(Reporte.StoredProc, "'", "''") & "'"
                        Else
                            Incondicionales = Incondicionales & "AND STOREDPROC = '" & Replace(Reporte.StoredProc, "'", "''") & "'"
                        End If
                    End If

                    If (Incondicionales.Trim <> String.Empty) Then
                        Incondicionales = " WHERE " & Incondicionales & " "
                    Else
                        Incondicionales = " "
                    End If
                    ' CONF_REPORTES is read in full for the matching rows, but only the ID column
                    ' is used below.
                    Dim strQuery As String = String.Format("SELECT * FROM CONF_REPORTES {0}", Incondicionales)
                    dt = SQLDisconectedSchema.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Starts as a zero-length array. Each row grows it by one with ReDim
                        ' Preserve, and the new last slot is filled.
                        ReDim res(-1)
                        For Each dr As DataRow In dt.Rows
                            ReDim Preserve res(res.Length)

                            ' Each result comes from the constructor that takes the row's ID, not
                            ' from the columns already read.
                            res(res.Length - 1) = New CLS_Report(CInt(dr("ID")))
                        Next
                        resultados = res
                    End If
                Else
                    ' A Nothing argument counts as an error. It is thrown here and comes back
                    ' wrapped by the Catch below.
                    Throw New Exception("No se envio reporte con las propiedades para el Filtrado por enviado...")
                End If
            Catch ex As Exception
                ' Any failure comes back with the prefix "Error en CLS_Report.findBy", after it is
                ' written to the console.
                Dim errorM As String = String.Format("Error en CLS_Report.findBy {0}", ex.Message)
                Console.WriteLine(errorM)
                Throw New Exception(errorM)
            End Try
            Return resultados
        End Function

        ''' <summary>
        ''' Builds the same filters as FindBy in the same order, but reads only ID and NOMBRE and
        ''' fills default instances with them. Unlike FindBy, it does not throw: a Nothing argument
        ''' or any exception is logged to the console and the result is Nothing.
        ''' </summary>
        Public Shared Function SimpleHelp_findBy(Report As CLS_Report) As CLS_Report()
            Dim res As CLS_Report()
            Dim IncondicionalesWhere As String = String.Empty
            Dim dt As DataTable
            Dim ls() As CLS_Report = Nothing
            Try
                If (Report IsNot Nothing) Then
                    ' A default instance used as the baseline, in the same way as FindBy. Each
                    ' property equal to its default is left out of the filter.
                    Dim SenderR As New CLS_Report
                    If Report.Basico <> SenderR.Basico Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "BASICO = " & IIf(Report.Basico = True, 1, 0)
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND BASICO = " & IIf(Report.Basico = True, 1, 0)
                        End If
                    End If
                    If Report.Common_Template <> SenderR.Common_Template Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "COMMON_TEMPLATE = " & CStr(Report.Common_Template)
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND COMMON_TEMPLATE = " & CStr(Report.Common_Template)
                        End If
                    End If
                    ' ESTATUS is always added, as in FindBy.
                    If IncondicionalesWhere.Trim = String.Empty Then
                        IncondicionalesWhere = IncondicionalesWhere & "ESTATUS = '" & Replace(Report.Estatus, "'", "''") & "'"
                    Else
                        IncondicionalesWhere = IncondicionalesWhere & "AND ESTATUS = '" & Replace(Report.Estatus, "'", "''") & "'"
                    End If

                    If Report.Id <> SenderR.Id Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "ID = " & Report.Id
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND ID = " & Report.Id
                        End If
                    End If

                    If (Report.Nombre.Trim.ToUpper <> SenderR.Nombre.Trim.ToUpper) Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "NOMBRE = '" & Replace(Report.Nombre, "'", "''") & "'"
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND NOMBRE = '" & Replace(Report.Nombre, "'", "''") & "'"
                        End If
                    End If

                    If Report.ReporteX <> SenderR.ReporteX Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "REPORTEX = " & CStr(Report.ReporteX)
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND REPORTEX = " & CStr(Report.ReporteX)
                        End If
                    End If

                    If (Report.StoredProc.Trim.ToUpper <> SenderR.StoredProc.Trim.ToUpper) Then
                        If IncondicionalesWhere.Trim = String.Empty Then
                            IncondicionalesWhere = IncondicionalesWhere & "STOREDPROC = '" & Replace(Report.StoredProc, "'", "''") & "'"
                        Else
                            IncondicionalesWhere = IncondicionalesWhere & "AND STOREDPROC = '" & Replace(Report.StoredProc, "'", "''") & "'"
                        End If
                    End If

                    If (IncondicionalesWhere.Trim <> String.Empty) Then
                        IncondicionalesWhere = " WHERE " & IncondicionalesWhere & " "
                    Else
                        IncondicionalesWhere = " "
                    End If
                    ' Only the two columns needed to fill each result's Id and Nombre are
                    ' selected.
                    Dim strQuery As String = "SELECT ID, NOMBRE FROM CONF_REPORTES " & IncondicionalesWhere

                    dt = SqlHelper.ExecuteDatatable(strQuery, CONFIG.SystemConnectionString)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ReDim res(-1)
                        For Each dr As DataRow In dt.Rows
                            ReDim Preserve res(res.Length)

                            ' The parameterless constructor is used, and only Id and the trimmed
                            ' Nombre are set. Other properties keep their defaults.
                            res(res.Length - 1) = New CLS_Report()
                            res(res.Length - 1).Id = CInt(dr("ID"))
                            res(res.Length - 1).Nombre = dr("NOMBRE").ToString.Trim
                        Next
                        ls = res
                    End If
                Else
                    ' A Nothing filter is only logged. The method then returns Nothing, the same
                    ' as when nothing matches.
                    Console.WriteLine("No se envio reporte con las propiedades para el Filtrado por enviado...")
                End If
            Catch ex As Exception
                ' Errors are swallowed after logging, so a failed query looks the same to the
                ' caller as an empty result.
                Console.WriteLine("Error en CLS_Report.simpleHelp_findBy " & ex.TargetSite.Name & " : " & ex.Message)
            End Try
            Return ls
        End Function

#Region "CLS_Creacion"
        ''' <summary>
        ''' Crea o actualiza un procedimiento en la base de datos con el query enviado por parametro
        ''' </summary>
        ''' <param name="ReportName">Nombre a concatenar para nombrar al procedimiento </param>
        ''' <param name="ReportQuery">Query que se va agregar al cuerpo del Stored Procedure</param>
        ''' <returns>String con el nombre completo del procedimiento</returns>
        Public Shared Function CreateStoredProcedure(ReportName As String, ReportQuery As String) As String
            ' Stays empty if anything fails, so an empty return means no procedure was created or
            ' altered.
            Dim StoredProcName As String = String.Empty
            Dim sqlexists As String
            Try
                ' The full name is the prefix, the trimmed and upper-cased report name, "_" and
                ' the current user's Iniciales. For "ventas" that gives "usp_RPT_VENTAS_" followed
                ' by the initials.
                Dim TableNameP As String = CLS_Report.SPBaseName & ReportName.Trim.ToUpper & "_" & gUsuario.Iniciales
                ' Looks in sysobjects for a stored procedure (xtype 'P') with this name to decide
                ' between ALTER and CREATE. Only the name is compared, not the schema.
                sqlexists = "SELECT name FROM sysobjects WHERE name = '" & Replace(TableNameP, "'", "''") & "'"
                sqlexists = sqlexists & " AND xtype = 'P'"
                Dim dt As DataTable = SqlHelper.ExecuteDatatable(sqlexists, CONFIG.SystemConnectionString)
                Dim existeReporte As String
                ' Brackets the name and doubles any closing bracket inside it, so "A]B" becomes
                ' "[A]]B]".
                Dim NombreDelimitado As String = "[" & Replace(TableNameP, "]", "]]") & "]"
                ' A matching row means the procedure is rewritten in place with ALTER in the eBook
                ' schema. Otherwise it is created there.
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    existeReporte = "ALTER PROCEDURE [eBook]." & NombreDelimitado
                Else
                    existeReporte = "CREATE PROCEDURE [eBook]." & NombreDelimitado
                End If

                ' The script opens with a block comment that holds the current time and this
                ' method's name, followed by the CREATE or ALTER header, AS, and ReportQuery as
                ' the body.
                Dim nuevoreporte As String = "/* "
                nuevoreporte = nuevoreporte & "CALIDAD_DI: " & Now & vbCrLf
                nuevoreporte &= "   ORIGEN: CLS_Report.CreateStoredProcedure"
                nuevoreporte &= "  */"
                nuevoreporte &= vbCrLf
                nuevoreporte &= existeReporte
                nuevoreporte &= vbCrLf
                nuevoreporte &= "AS "
                nuevoreporte = nuevoreporte & ReportQuery & vbCrLf
                nuevoreporte &= vbCrLf

                ' The whole script is sent as one batch, so ReportQuery must be valid as the body
                ' of a procedure.
                SqlHelper.ExecuteNonQuery(nuevoreporte, CONFIG.SystemConnectionString)

                StoredProcName = TableNameP
            Catch ex As Exception
                ' Failures are shown to the user in a MessageBox and not thrown, so callers must
                ' check for the empty return.
                MessageBox.Show("Failure in: " & ex.TargetSite.Name & " : " & ex.Message, "CreateStoredProcedure", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return StoredProcName
        End Function
#End Region

        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim resultado As DataTable = Nothing
            Try
                ' Runs eBook.usp_Rep_SearchReporte through SqlHelper and returns the resulting
                ' table unchanged.
                Dim TheRows As DataTable = SqlHelper.ExecuteDatatable("eBook.usp_Rep_SearchReporte", CONFIG.SystemConnectionString)
                resultado = TheRows

            Catch ex2 As Exception
                Dim exm = ex2
                Console.WriteLine("Error en GetSimpleHelpTable:" & exm.Message)
                ' The exception is written to the console and then thrown again to the caller.
                Throw exm
            End Try
            Return resultado
        End Function
    End Class
End Namespace
