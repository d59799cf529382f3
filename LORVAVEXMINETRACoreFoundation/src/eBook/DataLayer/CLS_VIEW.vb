Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess

Namespace eBOOK.DataLayer
    Partial Public Class CLS_VIEW
        Inherits CLS_CONF_DOC

        Public Property ConnectionString As String

        ''' <summary>
        ''' Obtiene una lista de Proyectos que coincidan con los criterios indicados
        ''' </summary>
        ''' <param name="View">CLS_VIEW. Vista con los criterios de busqueda</param>
        ''' <returns>CLS_VIEW(). Lista de proyectos</returns>
        Public Function FindBy(ByVal View As CLS_VIEW) As CLS_VIEW()
            ' Results stays Nothing when View is Nothing, when the query returns no rows, or when
            ' any exception is caught, so callers get Nothing rather than an empty array in all
            ' three cases.
            Dim Results As CLS_VIEW() = Nothing
            Try
                If View IsNot Nothing Then
                    ' v is a freshly constructed CLS_VIEW used as the baseline: a criterion joins
                    ' the filter only when the matching property of View differs from its default
                    ' in v, so any property left at its default adds no condition.
                    Dim v As New CLS_VIEW
                    ' txtWhere gathers the conditions; each block tests whether it is still blank
                    ' to decide whether its condition needs a leading AND.
                    Dim txtWhere As String = String.Empty
                    'Por Bloq
                    If View.Alto_Pnlenc <> v.Alto_Pnlenc Then
                        ' Alto_Pnlenc filters the CVE_PADRE column and, like the other numeric
                        ' criteria, is written into the SQL unquoted.
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += "CVE_PADRE = " & "" & View.Alto_Pnlenc
                        Else
                            txtWhere += " AND CVE_PADRE = " & "" & View.Alto_Pnlenc
                        End If
                    End If
                    'Por Common_Template
                    If View.Common_Template <> v.Common_Template Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " COMMON_TEMPLATE = " & View.Common_Template
                        Else
                            txtWhere += " AND COMMON_TEMPLATE = " & View.Common_Template
                        End If
                    End If
                    'Por Cve_Bloq
                    If View.Cve_Bloq <> v.Cve_Bloq Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " CVE_BLOQ =  " & "" & View.Cve_Bloq
                        Else
                            txtWhere += " AND CVE_BLOQ =  " & "" & View.Cve_Bloq
                        End If
                    End If


                    'Por Cve_Doc
                    If View.Cve_Doc <> v.Cve_Doc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Cve_Doc =  " & "" & View.Cve_Doc
                        Else
                            txtWhere += " AND Cve_Doc =  " & "" & View.Cve_Doc
                        End If
                    End If
                    'Por Desc_Doc
                    If View.Desc_Doc.Trim.ToUpper <> v.Desc_Doc.Trim.ToUpper Then
                        ' Text criteria compare trimmed, upper-cased values with the default, so a
                        ' value that differs only by case or surrounding spaces adds nothing; when
                        ' it does differ, the untrimmed value goes into a LIKE '%...%' match with
                        ' single quotes doubled, so a'b becomes LIKE '%a''b%'. A Nothing Desc_Doc
                        ' makes Trim throw, and the Catch below turns that into a Nothing result.
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Desc_Doc LIKE '%" + View.Desc_Doc.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Desc_Doc LIKE '%" + View.Desc_Doc.Replace("'", "''") + "%'"
                        End If
                    End If

                    'Por Estatus
                    If txtWhere.Trim = String.Empty Then
                        ' Estatus is appended with no comparison to the default, so every search
                        ' is restricted to the exact View.Estatus value and callers must set it to
                        ' the status they want.
                        txtWhere += " Estatus = '" & View.Estatus & "'"
                    Else
                        txtWhere += " And Estatus = '" & View.Estatus & "'"
                    End If


                    'Por Pla Padre
                    If View.PlantillaPadre <> v.PlantillaPadre Then
                        ' PlantillaPadre and Tipo_Doc follow the same default test as the key
                        ' criteria above and are written unquoted.
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " PlantillaPadre =  " & "" & View.PlantillaPadre
                        Else
                            txtWhere += " And PlantillaPadre =  " & "" & View.PlantillaPadre
                        End If
                    End If
                    'Por Reporte
                    If View.Reporte.Trim.ToUpper <> v.Reporte.Trim.ToUpper Then
                        ' Reporte and Ult_Pasw use the same trimmed, case-insensitive default test
                        ' and quote-doubled LIKE match as Desc_Doc.
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Reporte LIKE '%" + View.Reporte.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Reporte LIKE '%" + View.Reporte.Replace("'", "''") + "%'"
                        End If
                    End If
                    'Por Tipo_Doc
                    If View.Tipo_Doc <> v.Tipo_Doc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Tipo_Doc =  " & "" & View.Tipo_Doc
                        Else
                            txtWhere += " And Tipo_Doc =  " & "" & View.Tipo_Doc
                        End If
                    End If
                    'Por Ult_Acc
                    If View.Ult_Acc <> v.Ult_Acc Then
                        ' Ult_Acc requires an exact match and is placed inside quotes using its
                        ' default string conversion.
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Ult_Acc = '" & View.Ult_Acc & "'"
                        Else
                            txtWhere += " And Ult_Acc = '" & View.Ult_Acc & "'"
                        End If
                    End If

                    'Por Ult_Pasw
                    If View.Ult_Pasw.Trim.ToUpper <> v.Ult_Pasw.Trim.ToUpper Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Ult_Pasw LIKE '%" + View.Ult_Pasw.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Ult_Pasw LIKE '%" + View.Ult_Pasw.Replace("'", "''") + "%'"
                        End If
                    End If
                    ' The key condition is always appended, so rows whose Cve_doc is null or not
                    ' positive never appear. Example: with Cve_Bloq 5 and Estatus X, the clause
                    ' reads WHERE  CVE_BLOQ =  5 And Estatus = 'X' AND ISNULL(Cve_doc, 0) >0.
                    If txtWhere.Trim <> String.Empty Then
                        txtWhere = " WHERE " + txtWhere + " AND ISNULL(Cve_doc, 0) >0"
                    Else
                        txtWhere = "WHERE ISNULL(Cve_doc, 0) >0"
                    End If

                    ' Every column of VW_PROCNASA is selected, but only Cve_Doc is read from each
                    ' row.
                    Dim txtSelect As String = "SELECT * " & _
                    "FROM VW_PROCNASA " & _
                    txtWhere

                    ' Runs against CONFIG.SystemConnectionString; a null table or zero rows leaves
                    ' Results as Nothing.
                    Dim dtRecursos = SqlHelper.ExecuteDatatable(txtSelect, CONFIG.SystemConnectionString)
                    If dtRecursos IsNot Nothing AndAlso dtRecursos.Rows.Count > 0 Then
                        Dim VIEWs As CLS_VIEW() = New CLS_VIEW() {}
                        For Each Rowq As DataRow In dtRecursos.Rows
                            ' The array grows by one slot per row, and the new last slot receives
                            ' the object built from that row's key; the positive-key clause above
                            ' keeps Cve_Doc from being DBNull, so CInt does not fail on it.
                            ReDim Preserve VIEWs(VIEWs.Length)
                            VIEWs(VIEWs.Length - 1) = New CLS_VIEW(CInt(Rowq("Cve_Doc")))
                        Next
                        Results = VIEWs

                    End If

                Else
                    ' A Nothing argument is reported only on the console, and the method returns
                    ' Nothing.
                    Console.WriteLine("No puede buscar sin la referencia")
                End If
            Catch ex As Exception
                ' Every exception is swallowed after printing the failing method's name and
                ' message, so the caller only sees a Nothing result.
                Console.WriteLine("Error el ejecutar " & ex.TargetSite.Name & ": " & ex.Message)
            End Try
            Return Results
        End Function
        ''' <summary>
        ''' Builds the same filter as FindBy but is Shared, selects only Cve_Doc and Desc_Doc, and
        ''' fills lightweight objects through the parameterless constructor and property setters; a
        ''' change to the criteria must be made in both methods to keep their results alike.
        ''' </summary>
        Public Shared Function SimpleHelp_FindBy(ByVal View As CLS_VIEW) As CLS_VIEW()
            Dim simpleList As CLS_VIEW() = Nothing
            Try
                If View IsNot Nothing Then

                    ' As in FindBy, the defaults of this instance decide which criteria are
                    ' skipped.
                    Dim v As New CLS_VIEW
                    Dim txtWhere As String = String.Empty
                    'Por Bloq
                    If View.Alto_Pnlenc <> v.Alto_Pnlenc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += "CVE_PADRE = " & "" & View.Alto_Pnlenc
                        Else
                            txtWhere += " AND CVE_PADRE = " & "" & View.Alto_Pnlenc
                        End If
                    End If
                    'Por Common_Template
                    If View.Common_Template <> v.Common_Template Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " COMMON_TEMPLATE = " & View.Common_Template
                        Else
                            txtWhere += " AND COMMON_TEMPLATE = " & View.Common_Template
                        End If
                    End If
                    'Por Cve_Bloq
                    If View.Cve_Bloq <> v.Cve_Bloq Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " CVE_BLOQ =  " & "" & View.Cve_Bloq
                        Else
                            txtWhere += " AND CVE_BLOQ =  " & "" & View.Cve_Bloq
                        End If
                    End If


                    'Por Cve_Doc
                    If View.Cve_Doc <> v.Cve_Doc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Cve_Doc =  " & "" & View.Cve_Doc
                        Else
                            txtWhere += " AND Cve_Doc =  " & "" & View.Cve_Doc
                        End If
                    End If
                    'Por Desc_Doc
                    If View.Desc_Doc.Trim.ToUpper <> v.Desc_Doc.Trim.ToUpper Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Desc_Doc LIKE '%" + View.Desc_Doc.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Desc_Doc LIKE '%" + View.Desc_Doc.Replace("'", "''") + "%'"
                        End If
                    End If

                    'Por Estatus
                    If txtWhere.Trim = String.Empty Then
                        ' Estatus is again unconditional, matching FindBy.
                        txtWhere += " Estatus = '" & View.Estatus & "'"
                    Else
                        txtWhere += " And Estatus = '" & View.Estatus & "'"
                    End If


                    'Por Pla Padre
                    If View.PlantillaPadre <> v.PlantillaPadre Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " PlantillaPadre =  " & "" & View.PlantillaPadre
                        Else
                            txtWhere += " And PlantillaPadre =  " & "" & View.PlantillaPadre
                        End If
                    End If
                    'Por Reporte
                    If View.Reporte.Trim.ToUpper <> v.Reporte.Trim.ToUpper Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Reporte LIKE '%" + View.Reporte.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Reporte LIKE '%" + View.Reporte.Replace("'", "''") + "%'"
                        End If
                    End If
                    'Por Tipo_Doc
                    If View.Tipo_Doc <> v.Tipo_Doc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Tipo_Doc =  " & "" & View.Tipo_Doc
                        Else
                            txtWhere += " And Tipo_Doc =  " & "" & View.Tipo_Doc
                        End If
                    End If
                    'Por Ult_Acc
                    If View.Ult_Acc <> v.Ult_Acc Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Ult_Acc = '" & View.Ult_Acc & "'"
                        Else
                            txtWhere += " And Ult_Acc = '" & View.Ult_Acc & "'"
                        End If
                    End If

                    'Por Ult_Pasw
                    If View.Ult_Pasw.Trim.ToUpper <> v.Ult_Pasw.Trim.ToUpper Then
                        If txtWhere.Trim = String.Empty Then
                            txtWhere += " Ult_Pasw LIKE '%" + View.Ult_Pasw.Replace("'", "''") + "%'"
                        Else
                            txtWhere += " And Ult_Pasw LIKE '%" + View.Ult_Pasw.Replace("'", "''") + "%'"
                        End If
                    End If
                    ' This is the same always-present key clause as in FindBy, so both methods
                    ' return the same set of keys for the same View.
                    If txtWhere.Trim <> String.Empty Then
                        txtWhere = " WHERE " + txtWhere + " AND ISNULL(Cve_doc, 0) >0"
                    Else
                        txtWhere = "WHERE ISNULL(Cve_doc, 0) >0"
                    End If

                    Dim txtSelect As String = "SELECT Cve_Doc, Desc_Doc " & _
                    "FROM VW_PROCNASA " & _
                    txtWhere

                    Dim dtRecursos = SqlHelper.ExecuteDatatable(txtSelect, CONFIG.SystemConnectionString)
                    If dtRecursos IsNot Nothing AndAlso dtRecursos.Rows.Count > 0 Then
                        Dim views As CLS_VIEW() = New CLS_VIEW() {}
                        For Each Rowq As DataRow In dtRecursos.Rows
                            ReDim Preserve views(views.Length)
                            ' Each element gets only Cve_Doc and the trimmed Desc_Doc; every other
                            ' property keeps the default of a new instance.
                            views(views.Length - 1) = New CLS_VIEW
                            views(views.Length - 1).Cve_Doc = CInt(Rowq("Cve_Doc"))
                            views(views.Length - 1).Desc_Doc = Rowq("Desc_Doc").ToString.Trim
                        Next
                        simpleList = views
                    End If
                Else
                    ' A Nothing input and, in the Catch below, any exception both end in a Nothing
                    ' return with a console message.
                    Console.WriteLine("No puede buscar sin la referencia")
                End If
            Catch ex As Exception
                Console.WriteLine("Error el ejecutar " & ex.TargetSite.Name & ": " & ex.Message)
            End Try
            Return simpleList

        End Function
        ''' <summary>
        ''' Lists every row of VW_PROCNASA ordered by Desc_Doc, with no status or key filter and no
        ''' Try, so exceptions reach the caller; it uses SQL.SQLDisconectedSchema rather than
        ''' SqlHelper.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Dim dt As DataTable = Nothing
            dt = SQL.SQLDisconectedSchema.ExecuteDatatable("SELECT Cve_Doc, Desc_Doc FROM VW_PROCNASA ORDER BY Desc_Doc", CONFIG.SystemConnectionString)

            Return dt
        End Function

        Public Shared Function GetSimpleHelpTable(BookId As Integer) As DataTable
            Dim dt As DataTable = Nothing

            Try
                ' BookId is an Integer, so formatting it straight into the query yields a plain
                ' number; only rows of that book are listed, ordered by Desc_Doc.
                Dim query As String = String.Format("SELECT Cve_Doc, Desc_Doc FROM VW_PROCNASA WHERE Bookid = {0} ORDER BY Desc_Doc", BookId)
                dt = SQL.SQLDisconectedSchema.ExecuteDatatable(query, CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' The exception is logged and rethrown as a new Exception carrying only its
                ' message text, so the original type and stack trace do not reach the caller.
                Dim msg As String = String.Format("{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return dt
        End Function

        Public Shared Function GetViewId(ViewName As String) As Integer
            Dim view_Id As Integer

            Try
                ' Matches Desc_Doc exactly against the trimmed name, with single quotes doubled; a
                ' Nothing name fails in Trim and, like any error, is rethrown by the Catch as a
                ' plain Exception with the message.
                Dim query As String = "SELECT Cve_Doc FROM VW_PROCNASA WHERE Desc_Doc = '" & ViewName.Trim.Replace("'", "''") & "'"
                ' The ExecuteScalar result is converted implicitly to Integer when it is assigned
                ' to view_Id.
                view_Id = SqlHelper.ExecuteScalar(query, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Dim msg As String = String.Format("{0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try

            Return view_Id
        End Function

        ''' <summary>
        ''' Trae el combobox (Cod Doc, Desc Doc "Columna de Procesos.TITULO" )
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Sirve para llenar los combos de Vistas, titulos y datos para llenar Tab Lote</remarks>
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Dim dt As DataTable = Nothing
            ' Reads CPROJECT7 joined to BLP005 on Bookid = Cve_Titul rather than VW_PROCNASA. It
            ' exposes Cve_Doc as IdProject, Titulo as Project, a ProjectDescription built from
            ' both with SQL +, and all columns of both tables, ordered by Cve_Doc; there is no
            ' Try, so errors reach the caller.
            Dim query As String = "select CPROJECT7.Cve_Doc as IdProject,"
            query += " (CPROJECT7.Cve_Doc + ' ' + BLP005.Titulo) as ProjectDescription,CPROJECT7.*,"
            query += " BLP005.*, BLP005.Titulo as Project from CPROJECT7"
            query += " inner join BLP005 on BLP005.Cve_Titul = CPROJECT7.Bookid order by CPROJECT7.Cve_Doc"
            dt = SQL.SQLDisconectedSchema.ExecuteDatatable(query, CONFIG.SystemConnectionString)

            Return dt
        End Function

    End Class
End Namespace
